Imports System.Reflection

Module Attrib

    ''' <summary>
    ''' Gets a value indicating whether a MemberInfo, ParameterInfo or Type instance has the specified attribute.
    ''' <paramref name="Member">MemberInfo instance. </paramref>
    ''' <paramref name="AttributeName">Name of the attribute to search for.</paramref>
    ''' True if Member has AttributeName; otherwise, False.
    ''' </summary>
    ''' <remarks>Attrib method, homemade </remarks>
    Friend Function HasAttribute(Member As MemberInfo, AttributeName As String) As Boolean
        ' CustomAttributeData reads attribute metadata without constructing the attributes, so no
        ' attribute code runs. A null Member throws here.
        For Each X As CustomAttributeData In Reflection.CustomAttributeData.GetCustomAttributes(Member)
            ' The match is on the full type name, so callers pass "System.ObsoleteAttribute", not
            ' "Obsolete". The type comes from the constructor, which .NET Framework 4.0 provides.
            If X.Constructor.DeclaringType.FullName = AttributeName Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Gets a value indicating whether a MemberInfo, ParameterInfo or Type instance has the specified attribute.
    ''' <paramref name="Param">ParameterInfo instance. </paramref>
    ''' <paramref name="AttributeName">Name of the attribute to search for.</paramref>
    ''' True if Param has AttributeName; otherwise, False.
    ''' </summary>
    ''' <remarks>Attrib method, homemade </remarks>
    Friend Function HasAttribute(Param As ParameterInfo, AttributeName As String) As Boolean
        For Each X As CustomAttributeData In Reflection.CustomAttributeData.GetCustomAttributes(Param)
            If X.Constructor.DeclaringType.FullName = AttributeName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' <paramref name="Type">Type instance. </paramref>
    ''' <paramref name="AttributeName">Name of the attribute to search for.</paramref>
    ''' True if Type has AttributeName; otherwise, False.
    ''' </summary>
    ''' <remarks>Attrib method, homemade </remarks>
    Friend Function HasAttribute(Type As Type, AttributeName As String) As Boolean
        For Each X As CustomAttributeData In Reflection.CustomAttributeData.GetCustomAttributes(Type)
            If X.Constructor.DeclaringType.FullName = AttributeName Then Return True
        Next
        Return False
    End Function
End Module
