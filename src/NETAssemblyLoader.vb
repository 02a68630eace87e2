' Wraps reflection-only loading of assemblies for callers that work through INETAssemblyLoader.
' Each Load method either returns a NETAssemblyInfo over the loaded metadata or returns Nothing
' and stores the exception message in ErrorMessage. LoadAssemblySpecific turns separate name parts
' into a full display name and goes through LoadAssemblyFullName. Code in the loaded assemblies is
' not run.
Imports System.Reflection
Imports System.Runtime.InteropServices

<ComVisible(True), Guid(GUID_NETAssemblyLoader_ClassId)> _
Public Class NETAssemblyLoader
    Implements INETAssemblyLoader

    ''' <summary>
    ''' Holds the message of the most recent failed load. No method clears it, so after a later
    ''' successful load it can still hold an old failure.
    ''' </summary>
    Private mErrorMessage As String

    Public ReadOnly Property ErrorMessage() As String Implements INETAssemblyLoader.ErrorMessage
        Get
            Return mErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' A Nothing assembly gives Nothing back, so callers cannot tell it from a failed load except
    ''' by ErrorMessage.
    ''' </summary>
    Private Function GetInfo(ByVal Assembly As Assembly) As NETAssemblyInfo
        If Not Assembly Is Nothing Then
            Return New NETAssemblyInfo(Assembly)
        Else
            Return Nothing
        End If
    End Function

    Public Function LoadFile(ByVal Filename As String) As INETAssemblyInfo Implements INETAssemblyLoader.LoadFile
        Try
            ' Dependencies that are asked for later resolve through the
            ' ReflectionOnlyAssemblyResolve handler that NETAssemblyInfo registers in its
            ' constructor.
            Return GetInfo(Reflection.Assembly.ReflectionOnlyLoadFrom(Filename))
        Catch ex As Exception
            mErrorMessage = ex.Message
            Return Nothing
        End Try
    End Function

    Public Function LoadAssembly(ByVal AssemblyName As String) As INETAssemblyInfo Implements INETAssemblyLoader.LoadAssembly
        Try
            ' Same call as LoadAssemblyFullName; the two entry points behave identically.
            Return GetInfo(Reflection.Assembly.ReflectionOnlyLoad(AssemblyName))
        Catch ex As Exception
            mErrorMessage = ex.Message
            Return Nothing
        End Try
    End Function

    Public Function LoadAssemblyFullName(ByVal AssemblyName As String) As INETAssemblyInfo Implements INETAssemblyLoader.LoadAssemblyFullName
        Try
            Return GetInfo(Reflection.Assembly.ReflectionOnlyLoad(AssemblyName))
        Catch ex As Exception
            mErrorMessage = ex.Message
            Return Nothing
        End Try
    End Function

    Public Function LoadAssemblySpecific(ByVal AssemblyName As String, ByVal Version As String, ByVal Culture As String, ByVal PublicKeyToken As String) As INETAssemblyInfo Implements INETAssemblyLoader.LoadAssemblySpecific
        Dim Name As AssemblyName

        ' These three steps sit outside any Try, so a malformed name, version string or unknown
        ' culture throws to the caller instead of setting ErrorMessage.
        Name = New AssemblyName(AssemblyName)
        Name.Version = New Version(Version)
        Name.CultureInfo = Globalization.CultureInfo.GetCultureInfo(Culture)

        ' Only a token of exactly 16 hex characters (8 bytes) is applied; any other length,
        ' including empty, leaves the token unset.
        If Len(PublicKeyToken) = 16 Then
            Dim X As Integer = 0

            ' Upper bound is 16 \ 2 - 1 = 7, giving 8 bytes.
            Dim ByteArray(((Len(PublicKeyToken) \ 2) - 1)) As Byte

            For I = 1 To Len(PublicKeyToken) Step 2
                ' For "0123456789abcdef", I=1 reads "01" into byte 0 and I=3 reads "23" into byte
                ' 1. Val stops at the first non-hex character rather than failing, so bad input
                ' gives 0 or a partial byte.
                ByteArray(X) = Val("&h" & Mid(PublicKeyToken, I, 2))
                X += 1
            Next
            Name.SetPublicKeyToken(ByteArray)
        End If

        Return LoadAssemblyFullName(Name.FullName)
    End Function
End Class
