Imports System.Reflection

''' <summary>
''' Wraps one enum type for the assembly reader, which creates it for each accepted enum in Read;
''' name, doc, GUID and scope come from NETTypeBase.
''' </summary>
Friend Class NETEnum
    Inherits NETTypeBase
    Implements INETEnum

    Friend Sub New(ByVal Type As Type, ByVal Info As NETAssemblyInfo)
        MyBase.New(Type, Info)
    End Sub

    Public ReadOnly Property DataType() As String Implements INETEnum.DataType
        Get
            Return TypeUtilities.GetEnumDatatype(ThisType)
        End Get
    End Property

    ''' <summary>
    ''' These Shadows properties hide the base members of the same name and return the base values
    ''' unchanged, so a caller holding a NETEnum reads them directly.
    ''' </summary>
    Public Shadows ReadOnly Property Doc() As String
        Get
            Return MyBase.Doc
        End Get
    End Property

    Public Shadows ReadOnly Property GUID() As String
        Get
            Return MyBase.GUID
        End Get
    End Property

    Public Shadows ReadOnly Property Name() As String
        Get
            Return MyBase.Name
        End Get
    End Property

    Public Shadows ReadOnly Property Scope() As ENETScope
        Get
            Return MyBase.Scope
        End Get
    End Property

    ''' <summary>
    ''' The list is rebuilt on every call and is not cached.
    ''' </summary>
    Public ReadOnly Property Constants() As INETEnumConstant() Implements INETEnum.Constants
        Get
            Dim Ret As New List(Of INETEnumConstant)

            ' Public and NonPublic with Instance and Static gather every field declared on the
            ' enum itself, so the instance value field appears here too.
            For Each Member As MemberInfo In ThisType.GetMembers(BindingFlags.Public Or BindingFlags.DeclaredOnly Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
                If Member.MemberType = MemberTypes.Field Then
                    ' The MemberType check ensures this member is a FieldInfo before the implicit
                    ' cast.
                    Dim Field As FieldInfo = Member

                    ' An enum also has a non-literal instance field that holds its underlying
                    ' value. IsLiteral keeps only the declared constants.
                    If Field.IsLiteral Then
                        Ret.Add(New NETEnumConstant(Field))
                    End If
                End If
            Next

            ' An enum with no declared constants yields an empty array.
            Return Ret.ToArray

        End Get
    End Property
End Class
