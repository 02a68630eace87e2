' Wraps one field of an enumeration type and exposes its name and its stored constant value as a
' string for INETEnumConstant consumers.
Imports System.Reflection

''' <summary>
''' Represents an enumeration value.
''' </summary>
Class NETEnumConstant
    Implements INETEnumConstant

    Private Field As FieldInfo

    Friend Sub New(ByVal Fld As FieldInfo)
        Field = Fld
    End Sub

    Public ReadOnly Property Name() As String Implements INETEnumConstant.Name
        Get
            Return Field.Name
        End Get
    End Property

    Public ReadOnly Property Value() As String Implements INETEnumConstant.Value
        Get
            Return CStr(Field.GetRawConstantValue)
        End Get
    End Property
End Class
