' Looks up XML documentation comments by building documentation IDs from reflection objects. The
' constructor loads the file once. If loading fails the document is Nothing and every public
' lookup returns Nothing, which is why each checks it before the private XPath lookup. A lookup
' returns the inner XML of the matching member element, or Nothing when none matches.
Imports System.Xml

Class XMLDoc
    Private xmld As XmlDocument

    Public Sub New(ByVal Filename As String)
        xmld = New XmlDocument
        ' With no resolver, loading does not fetch external DTDs or entities named in the file.
        xmld.XmlResolver = Nothing
        Try
            xmld.Load(Filename)
        Catch
            xmld = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The name goes directly into a quoted XPath predicate; this overload does not check xmld, so
    ''' only the public overloads that check it first call it.
    ''' </summary>
    Private Function GetComment(ByVal Name As String) As String
        Dim x As String = "/doc/members/member[@name='" & Name & "']"
        Dim n As XmlNode = xmld.SelectSingleNode(x)
        If Not n Is Nothing Then Return n.InnerXml
    End Function

    Public Function GetComment(ByVal Type As Type) As String
        If xmld Is Nothing Then Return Nothing
        Dim s As String = ""
        If Type.Namespace <> "" Then s = Type.Namespace & "."
        s &= Type.Name
        Return GetComment("T:" & s)
    End Function

    Public Function GetComment(ByVal Member As System.Reflection.MemberInfo) As String
        If xmld Is Nothing Then Return Nothing
        ' DeclaringType can't be nothing or we wouln't have got
        ' this far!
        Dim s As String = ""
        If Member.DeclaringType.Namespace <> "" Then
            s = Member.DeclaringType.Namespace & "."
        End If
        If TypeOf Member Is System.Reflection.ConstructorInfo Then
            ' Documentation IDs name constructors "#ctor" and Shared constructors "#cctor".
            s &= Member.DeclaringType.Name & If(CType(Member, System.Reflection.MethodBase).IsStatic, ".#cctor", ".#ctor")
        Else
            s &= Member.DeclaringType.Name & "." & Member.Name
        End If

        If TypeOf Member Is System.Reflection.MethodBase Then
            Dim d As System.Reflection.MethodBase = CType(Member, System.Reflection.MethodBase)
            ' For Foo(ByVal x As Integer, ByRef s As String) in N.C the ID is
            ' M:N.C.Foo(System.Int32,System.String@); a parameterless method gets no parentheses.
            Return GetComment("M:" & s & GetParams(d.GetParameters))
        ElseIf TypeOf Member Is System.Reflection.PropertyInfo Then
            Dim d As System.Reflection.PropertyInfo = CType(Member, System.Reflection.PropertyInfo)
            Return GetComment("P:" & s & GetParams(d.GetIndexParameters))
        End If

    End Function


    Public Function GetEventComment(ByVal Type As Type, ByVal EventName As String) As String
        If xmld Is Nothing Then Return Nothing
        Return GetComment("E:" & Type.FullName & "." & EventName)
    End Function

    Private Function GetParams(ByVal ParamList As System.Reflection.ParameterInfo()) As String
        If ParamList.Length > 0 Then
            Dim s As String = "("
            For paramindex As Integer = 0 To ParamList.GetUpperBound(0)
                If paramindex > 0 Then s &= ","
                Dim p As Type = ParamList(paramindex).ParameterType
                If Len(p.Namespace) > 0 Then s &= p.Namespace & "."
                ' Documentation IDs mark a ByRef parameter with @ where reflection uses &.
                s &= Replace(p.Name, "&", "@")
                p = Nothing
            Next
            s &= ")"
            Return s
        Else
            Return Nothing
        End If
    End Function

End Class
