Imports System.Reflection

''' <summary>
''' Represents the base of a .NET item.
''' </summary>
''' <remarks>Includes stuff like scope and GUID.</remarks>
Friend MustInherit Class NETTypeBase
    Implements IDisposable

    ''' <summary>
    ''' The raw System.Type.
    ''' </summary>
    Protected ThisType As Type

    ''' <summary>
    ''' Info about the owning assembly.
    ''' </summary>
    ''' <remarks>Contains XML documentation.</remarks>
    Protected AssemblyInfo As NETAssemblyInfo

    Friend Sub New(ByVal Type As Type, ByVal Info As NETAssemblyInfo)
        ThisType = Type
        AssemblyInfo = Info
    End Sub

    Protected ReadOnly Property Scope() As ENETScope
        Get
            With ThisType
                ' IsPublic is false for every nested type, so nested types need the IsNested*
                ' flags to get their real scope.
                If .DeclaringType Is Nothing Then
                    Return UtilityFunc2.ResolveScope(.IsPublic, .IsNotPublic, False, False, False, False)
                Else
                    Return UtilityFunc2.ResolveScope(.IsNestedPublic, .IsNestedAssembly, .IsNestedFamily, .IsNestedPrivate, .IsNestedFamORAssem, .IsNestedFamANDAssem)
                End If
            End With
        End Get
    End Property

    Protected ReadOnly Property GUID() As String
        Get
            ' This gives the upper-case GUID wrapped in braces, in the form
            ' "{XXXXXXXX-XXXX-XXXX-XXXX-XXXXXXXXXXXX}".
            Return "{" & ThisType.GUID.ToString.ToUpper & "}"
        End Get
    End Property

    Protected ReadOnly Property Name() As String
        Get
            Dim NS As String

            ' Nested types get no namespace prefix. Only top-level names are qualified.
            If ThisType.DeclaringType Is Nothing Then
                NS = ThisType.Namespace
            Else
                NS = Nothing
            End If

            Dim Ret As String

            If ThisType.IsGenericType Then
                ' Generic names carry an arity suffix. For example, "List`1" becomes "List", and
                ' then "System.Collections.Generic.List".
                If ThisType.Name.Contains("`") Then
                    Ret = ThisType.Name.Substring(0, ThisType.Name.IndexOf("`"))
                Else
                    Ret = ThisType.Name
                End If
            Else
                Ret = ThisType.Name
            End If

            ' Len(Nothing) is 0, so types in the global namespace get no leading dot.
            If Len(NS) > 0 Then
                Ret = NS & "." & Ret
            End If

            Return Ret
        End Get
    End Property

    Protected ReadOnly Property Doc() As String
        Get
            ' This needs AssemblyInfo, so it must not be read after Dispose has cleared it.
            Return AssemblyInfo.XMLDoc.GetComment(ThisType)
        End Get
    End Property

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Dispose only drops references and releases nothing unmanaged.
        If Not Me.disposedValue Then
            If disposing Then
                ThisType = Nothing
                AssemblyInfo = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
