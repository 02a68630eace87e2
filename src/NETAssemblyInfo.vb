Imports System.Reflection
Imports System.Runtime
Imports System.Runtime.InteropServices

Public NotInheritable Class NETAssemblyInfo
    Implements INETAssemblyInfo
    Implements IDisposable

    Private CurAssembly As Assembly

    Friend AcceptMinScope As ENETScope = ENETScope.Private

    Private mExposedOnly As Boolean = True

    Friend Sub New(ByVal Assembly As Assembly)
        CurAssembly = Assembly
        instance = AppDomain.CurrentDomain
        AddHandler instance.ReflectionOnlyAssemblyResolve, AddressOf Resolve
        Me.XMLDoc = New XMLDoc("")
    End Sub

    Public Property ExposedOnly() As Boolean
        Get
            Return mExposedOnly
        End Get
        Set(ByVal Value As Boolean)
            mExposedOnly = Value

            If Value Then
                AcceptMinScope = ENETScope.Protected
            Else
                AcceptMinScope = ENETScope.Private
            End If
        End Set
    End Property

    Friend XMLDoc As XMLDoc
    Public Shared Function GAC() As String
        Dim asm As System.Reflection.Assembly
        Dim fi As System.IO.FileInfo
        Dim di As System.IO.FileInfo
        asm = System.Reflection.Assembly.GetAssembly(GetType(Integer))
        fi = New System.IO.FileInfo(asm.Location)
        di = New System.IO.FileInfo(fi.DirectoryName & "\..")
        Return di.DirectoryName
    End Function
    Public Function IsGAC() As Boolean
        If Not CurAssembly Is Nothing Then
            Return CurAssembly.GlobalAssemblyCache
        End If
    End Function
    Public ReadOnly Property CLRVersion() As String Implements INETAssemblyInfo.CLRVersion
        Get
            If Not CurAssembly Is Nothing Then
                With CurAssembly
                    If .ImageRuntimeVersion Like "v*" Then
                        Return Mid$(.ImageRuntimeVersion, 2)
                    Else
                        Return .ImageRuntimeVersion
                    End If
                End With
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Filename() As String Implements INETAssemblyInfo.Filename
        Get
            If Not CurAssembly Is Nothing Then
                Return CurAssembly.Location
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements INETAssemblyInfo.Name
        Get
            If CurAssembly IsNot Nothing Then
                Return CurAssembly.GetName.Name
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Version() As String Implements INETAssemblyInfo.Version
        Get
            If Not CurAssembly Is Nothing Then
                Return CurAssembly.GetName.Version.ToString
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Culture() As String Implements INETAssemblyInfo.Culture
        Get
            If Not CurAssembly Is Nothing Then
                Return CurAssembly.GetName.CultureInfo.ToString
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property PublicKeyToken() As String Implements INETAssemblyInfo.PublicKeyToken
        Get
            If Not CurAssembly Is Nothing Then
                Dim Ret As String = ""
                Dim b As Byte

                For Each b In CurAssembly.GetName.GetPublicKeyToken
                    Ret += Right("0" + Hex(b), 2)
                Next

                Return Ret.ToLower
            Else
                Return ""
            End If
        End Get
    End Property

    Private Function GetTypeList() As List(Of Type)
        Dim Types As Type()
        Dim Ret As List(Of Type)

        If ExposedOnly Then
            Types = CurAssembly.GetExportedTypes
        Else
            Types = CurAssembly.GetTypes
        End If

        Ret = New List(Of Type)

        For Each Type As Type In Types
            If Type.DeclaringType Is Nothing _
            AndAlso AcceptType(Type) Then
                Ret.Add(Type)
            End If
        Next

        'Sort loaded types
        Ret.Sort(AddressOf TypeUtilities.CompareTypes)

        Return Ret
    End Function

    Friend Function Read(ByVal Internals As Boolean, Optional ByVal Docs As Boolean = False) As Boolean Implements INETAssemblyInfo.Read
        If Internals Then
            ExposedOnly = False
        Else
            ExposedOnly = True
        End If

        If Not CurAssembly Is Nothing Then
            If Docs Then
                InitXML()
            Else
                If XMLDoc Is Nothing Then XMLDoc = New XMLDoc("")
            End If

            EnumList.Clear()
            ModuleList.Clear()
            On Error Resume Next
            Dim Type As Type
            For Each Type In Me.GetTypeList
                If Type.IsEnum Then
                    EnumList.Add(New NETEnum(Type, Me))
                Else
                    ModuleList.Add(New NETModule(Type, Me))
                End If
            Next

            Read = True
        End If
    End Function

    Private Sub InitXML()
        Dim XMLFile As String
        If IsGAC() Then
            Dim Path As String = RuntimeEnvironment.GetRuntimeDirectory
            XMLFile = IO.Path.Combine(Path, System.IO.Path.ChangeExtension(System.IO.Path.GetFileName(Filename), ".xml"))
            XMLDoc = New XMLDoc(XMLFile)
        Else
            XMLFile = IO.Path.ChangeExtension(Filename, ".xml")
            Me.XMLDoc = New XMLDoc(XMLFile)
        End If
    End Sub

    Friend Function Resolve(ByVal Sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly
        Try
            Return System.Reflection.Assembly.ReflectionOnlyLoad(args.Name)
        Catch
            Return Nothing
        End Try
    End Function

    Private EnumList As New List(Of INETEnum)
    Private ModuleList As New List(Of INETModule)

    Public ReadOnly Property Enums() As INETEnum() Implements INETAssemblyInfo.Enums
        Get
            Return EnumList.ToArray
        End Get
    End Property

    Public ReadOnly Property Modules() As INETModule() Implements INETAssemblyInfo.Modules
        Get
            Return ModuleList.ToArray
        End Get
    End Property

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls
    Private instance As AppDomain

    ' IDisposable
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                CurAssembly = Nothing
                XMLDoc = Nothing

                For Each Enm As NETEnum In EnumList
                    Enm.Dispose()
                Next

                For Each Mdl As NETModule In ModuleList
                    Mdl.Dispose()
                Next

                EnumList = Nothing
                ModuleList = Nothing

                RemoveHandler instance.ReflectionOnlyAssemblyResolve, AddressOf Resolve
                instance = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose()
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Private Sub IDisposable_Dispose() Implements System.IDisposable.Dispose
        Me.Dispose()
    End Sub

    Private Sub INETAssemblyInfo_Dispose() Implements INETAssemblyInfo.Dispose
        Me.Dispose()
    End Sub
#End Region

#End Region

    Friend Function AcceptType(ByVal Type As System.Type) As Boolean
        Dim Ret As Boolean = AcceptScope(GetScope(Type))

        If Ret AndAlso (Not Type.BaseType Is Nothing) AndAlso Type.BaseType.Equals(GetType(MulticastDelegate)) AndAlso (Not Type.DeclaringType Is Nothing) Then
            Ret = False
        End If

        Return Ret
    End Function

    Private Function GetScope(ByVal Type As System.Type) As ENETScope
        If Type.DeclaringType Is Nothing Then
            Return UtilityFunc2.ResolveScope(Type.IsPublic, Type.IsNotPublic, False, False, False, False)
        Else
            Return UtilityFunc2.ResolveScope(Type.IsNestedPublic, Type.IsNestedAssembly, Type.IsNestedFamily, Type.IsNestedPrivate, Type.IsNestedFamORAssem, Type.IsNestedFamANDAssem)
        End If
    End Function

    Private Function AcceptScope(ByVal Scope As ENETScope) As Boolean
        If ExposedOnly Then
            Select Case Scope
                Case ENETScope.Protected, ENETScope.ProtectedFriend, ENETScope.Public
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return Scope >= AcceptMinScope
        End If
    End Function

    Private Function AcceptScope(ByVal Method As MethodBase) As Boolean
        Return AcceptScope(UtilityFunc2.ResolveScope(Method.IsPublic, Method.IsAssembly, Method.IsFamily, Method.IsPrivate, Method.IsFamilyOrAssembly, Method.IsFamilyAndAssembly))
    End Function

End Class
