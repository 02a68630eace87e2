' Converts reflection Type objects into Visual Basic type name text. GetTypeName is the entry
' point: GetTypeName_Work names the bare or generic type and qualifies it, GetRelativeTypename
' drops the context's namespace prefix, and GetArrayDimensions appends array brackets. Generic
' arguments use (Of ...) through GetGenericTypeParameters, while GetDetailedGenericTypeParameters
' writes parameter declarations with variance and As constraints. It tracks its nesting in the
' module-level GenericParametersDepth counter. Interface lists, enum data types and base types all
' reuse GetTypeName, passing the declaring type as context.
Imports System.Reflection

Module TypeUtilities
    ''' <summary>
    ''' Integer is the default underlying enum type, so GetEnumDatatype reports nothing for an enum
    ''' whose value field has this type.
    ''' </summary>
    Private DefaultEnumType As Type = GetType(Integer)
    ''' <summary>
    ''' These six are the only types mapped to Visual Basic keywords; other non-generic types keep
    ''' their reflection Name, such as DateTime.
    ''' </summary>
    Private Type_Short As Type = GetType(Short)
    Private Type_Integer As Type = GetType(Integer)
    Private Type_Long As Type = GetType(Long)
    Private Type_UShort As Type = GetType(UShort)
    Private Type_UInteger As Type = GetType(UInteger)
    Private Type_ULong As Type = GetType(ULong)

#Region "Generic Parameters"

    ''' <summary>
    ''' Returns the keywords for a generic parameter's special constraints, in the order Class,
    ''' Structure, New; a parameter with no special constraint gives an empty Collection.
    ''' </summary>
    Friend Function ListGenericParameterAttributes(ByVal t As Type) As Collection
        Dim ret As Collection = New Collection
        Dim sp_attr As System.Reflection.GenericParameterAttributes = t.GenericParameterAttributes And Reflection.GenericParameterAttributes.SpecialConstraintMask
        If sp_attr <> GenericParameterAttributes.None Then
            If (sp_attr And Reflection.GenericParameterAttributes.ReferenceTypeConstraint) <> 0 Then ret.Add("Class")
            If (sp_attr And Reflection.GenericParameterAttributes.NotNullableValueTypeConstraint) <> 0 Then ret.Add("Structure")
            ' Structure already implies New, and Visual Basic does not allow both.
            If (sp_attr And Reflection.GenericParameterAttributes.DefaultConstructorConstraint) <> 0 _
            AndAlso (sp_attr And Reflection.GenericParameterAttributes.NotNullableValueTypeConstraint) = 0 Then ret.Add("New")
        End If
        Return ret
    End Function

#End Region

#Region "Array Dimensions"

    ''' <summary>
    ''' Builds array brackets by walking element types: a rank-n array adds n-1 commas, and
    ''' Integer()(,), a rank-1 array of Integer(,), gives "()(,)". ByRef types add nothing
    ''' themselves but still recurse.
    ''' </summary>
    Friend Function GetArrayDimensions(ByVal Type As System.Type) As String
        Dim i As Integer
        Dim Ret As String = ""
        If Type.IsArray Then
            ' Special case
            Ret = "("
            For i = 2 To Type.GetArrayRank
                Ret &= ","
            Next
            Ret &= ")"
        End If
        If Not Type.GetElementType Is Nothing Then
            Ret &= GetArrayDimensions(Type.GetElementType)
        End If
        Return Ret
    End Function

#End Region

#Region "GetTypeName"

    ''' <summary>
    ''' Orders two types by StrComp of their namespace joined to their full name, returning -1, 0 or
    ''' 1.
    ''' </summary>
    Friend Function CompareTypes(ByVal x As System.Type, ByVal y As System.Type) As Integer
        Dim strx As String = x.Namespace & "." & x.FullName
        Dim stry As String = y.Namespace & "." & y.FullName
        Return StrComp(strx, stry)
    End Function

    ''' <summary>
    ''' Constants are literal fields and are skipped; the one non-literal field of an enum holds its
    ''' stored value, so its type is the underlying type. Returns Nothing when that type is Integer.
    ''' </summary>
    Friend Function GetEnumDatatype(ByVal EnumType As Type) As String
        Dim Ret As String = Nothing
        For Each m As System.Reflection.MemberInfo In EnumType.GetMembers
            If m.MemberType = Reflection.MemberTypes.Field Then
                Dim f As Reflection.FieldInfo = CType(m, Reflection.FieldInfo)
                If Not f.IsLiteral Then
                    If f.FieldType IsNot DefaultEnumType Then
                        Ret = GetTypeName(f.FieldType, EnumType)
                    End If
                End If
                f = Nothing
            End If
        Next
        Return Ret
    End Function

#Region "GetTypeName_Work"

    ''' <summary>
    ''' True when Type is the context or encloses it along the DeclaringType chain; such a type can
    ''' be named without qualification.
    ''' </summary>
    Private Function IsInContext(ByVal Type As Type, ByVal Context As Type) As Boolean
        If Context Is Nothing Then Return False
        If Type Is Context Then Return True
        If Context.IsNested Then Return IsInContext(Type, Context.DeclaringType)
        Return False
    End Function

    ''' <summary>
    ''' Names the type without array brackets. The name is bare when IsInContext holds, and
    ''' namespace-qualified when the type is top-level or declared directly in the context.
    ''' Otherwise it is prefixed by its declaring type, giving for example NS.Outer.Inner.
    ''' </summary>
    Private Function GetTypeName_Work(ByVal Type As Type, ByVal Context As Type) As String
        Dim Ret As String
        ' Arrays and ByRef types take their element type's name; GetTypeName appends any brackets
        ' afterwards.
        If Type.GetElementType Is Nothing Then
            ' not array
            Dim Thistype As String
            If Type.IsGenericType Then
                ' If we have a name like IEnumerable`1 we need to strip off everything from ` onwards
                If Type.Name.Contains("`") Then
                    Thistype = Type.Name.Substring(0, Type.Name.IndexOf("`"))
                Else
                    Thistype = Type.Name
                End If
                ' Nullable(Of T) becomes T followed by ? and skips the qualification below;
                ' Nullable(Of Integer) gives System.Int32?, since the argument text comes from its
                ' ToString.
                If Type.Name = "Nullable`1" AndAlso Type.Namespace = "System" Then
                    Return GetGenericTypeParameters_Work(Type) & "?"
                End If
                If Type.IsGenericType Then
                    Thistype &= GetGenericTypeParameters(Type)
                End If
            ElseIf Type Is Type_Short Then
                Thistype = "Short"
            ElseIf Type Is Type_Integer Then
                Thistype = "Integer"
            ElseIf Type Is Type_Long Then
                Thistype = "Long"
            ElseIf Type Is Type_UShort Then
                Thistype = "UShort"
            ElseIf Type Is Type_UInteger Then
                Thistype = "UInteger"
            ElseIf Type Is Type_ULong Then
                Thistype = "ULong"
            Else
                Thistype = Type.Name
            End If
            If IsInContext(Type, Context) Then
                Ret = Thistype
            ElseIf Type.DeclaringType Is Nothing OrElse Type.DeclaringType Is Context Then
                If Len(Type.Namespace) > 0 Then
                    Ret = Type.Namespace & "." & Thistype
                Else
                    Ret = Thistype
                End If
            Else
                Ret = GetTypeName(Type.DeclaringType, Nothing) & "." & Thistype
            End If
        Else
            ' type is array
            Ret = GetTypeName_Work(Type.GetElementType, Context)
        End If
        Return Ret
    End Function

#End Region

    ''' <summary>
    ''' Names Type relative to Context, which may be Nothing. On any exception it shows a message
    ''' box and returns the reflection FullName.
    ''' </summary>
    Friend Function GetTypeName(ByVal Type As Type, ByVal Context As Type) As String
        Dim Ret As String
        Try
            Ret = GetTypeName_Work(Type, Context)
            Ret = GetRelativeTypename(Ret, Type, Context)
            Ret &= GetArrayDimensions(Type)
        Catch ex As Exception
            MsgBox("GetTypename failed " & ex.ToString())
            Ret = Type.FullName
        End Try
        Return Ret
    End Function

#Region "GetRelativeTypename"

    ''' <summary>
    ''' Strips the context's namespace and dot only from the front: with context namespace
    ''' System.Collections, System.Collections.Generic.List(Of System.Int32) becomes Generic.List(Of
    ''' System.Int32).
    ''' </summary>
    Private Function GetRelativeTypename(ByVal Typename As String, ByVal Type As Type, ByVal Context As Type) As String
        If Not Context Is Nothing AndAlso Left(Typename, Len(Context.Namespace) + 1) = Context.Namespace & "." Then
            Return Mid(Typename, Len(Context.Namespace) + 2)
        Else
            Return Typename
        End If
    End Function

#End Region

#Region "GetDetailedGenericTypeParameters_Work"

    ''' <summary>
    ''' Counts active GetDetailedGenericTypeParameters_Work calls; it is raised on entry and lowered
    ''' before return, and at four or more, constraints are written with ToString.
    ''' </summary>
    Dim GenericParametersDepth As Integer = 0

    ''' <summary>
    ''' Writes each generic argument as a declaration: variance keyword, name, then As and its
    ''' constraints, braced if there are several. T constrained to IComparable and New gives T As
    ''' {System.IComparable, New} when the context namespace is not System; a Structure parameter
    ''' gives T As Structure.
    ''' </summary>
    Private Function GetDetailedGenericTypeParameters_Work(ByVal GenericArguments As Type(), Optional ByVal Context As Type = Nothing) As String
        Dim i, j As Integer
        Dim Ret As String = ""
        GenericParametersDepth += 1
        For Each GenArg As Type In GenericArguments
            If Ret.Length > 0 Then Ret &= ", "
            Dim paramAttr As System.Reflection.GenericParameterAttributes = GenArg.GenericParameterAttributes And _
                                Reflection.GenericParameterAttributes.VarianceMask
            If (paramAttr And System.Reflection.GenericParameterAttributes.Covariant) <> 0 Then
                Ret &= "Out "
            ElseIf (paramAttr And System.Reflection.GenericParameterAttributes.Contravariant) <> 0 Then
                Ret &= "In "
            End If
            Ret &= GenArg.ToString
            If GenArg.IsGenericParameter Then
                Dim AsName As String = ""
                ' j ends as the number of constraints actually written, which decides the braces
                ' and the As below.
                j = GenArg.GetGenericParameterConstraints.GetUpperBound(0) + 1
                If j > 0 Then
                    For i = 0 To j - 1
                        Dim p As Type = GenArg.GetGenericParameterConstraints()(i)
                        ' Metadata stores Structure with a System.ValueType constraint, which Visual
                        ' Basic does not write.
                        If p.FullName = "System.ValueType" AndAlso _
                           (GenArg.GenericParameterAttributes And Reflection.GenericParameterAttributes.NotNullableValueTypeConstraint) <> 0 Then
                            ' A For bound is evaluated once, so lowering j here does not shorten
                            ' the loop.
                            j -= 1
                            Continue For
                        End If
                        If Len(AsName) > 0 Then AsName &= ", "
                        If GenericParametersDepth >= 4 Then
                            AsName &= p.ToString()
                        ElseIf Context Is Nothing Then
                            AsName &= GetTypeName(p, GenArg)
                        Else
                            AsName &= GetTypeName(p, Context)
                        End If
                    Next
                End If
                Dim gpa As Collection = ListGenericParameterAttributes(GenArg)
                If gpa.Count > 0 Then
                    j += gpa.Count
                    For Each s As String In gpa
                        If Len(AsName) > 0 Then AsName &= ", "
                        AsName &= s
                    Next
                End If
                If j > 1 Then AsName = "{" & AsName & "}"
                If j > 0 Then AsName = " As " & AsName
                Ret &= AsName
            End If
        Next
        GenericParametersDepth -= 1
        Return Ret
    End Function

#End Region

    Friend Function GetDetailedGenericTypeParameters(ByVal Type As Type, ByVal Context As Type) As String
        If Type.IsGenericType Then
            Return GetDetailedGenericTypeParameters_Work(Type.GetGenericArguments, Context)
        Else
            Return ""
        End If
    End Function

    Friend Function GetDetailedGenericTypeParameters(ByVal Method As System.Reflection.MethodBase, ByVal Context As Type) As String
        If Method.IsGenericMethod Then
            Return GetDetailedGenericTypeParameters_Work(Method.GetGenericArguments, Context)
        Else
            Return ""
        End If
    End Function

#Region "GetGenericTypeParameters_Work"

    Private Function GetGenericTypeParameters_Work(ByVal Type As Type) As String
        Dim Ret As String = ""

        For Each GenArg As Type In Type.GetGenericArguments
            If Ret.Length > 0 Then Ret &= ", "
            ' An argument such as System.Collections.Generic.List`1[System.Int32] loses each
            ' backtick arity up to the next [, then becomes System.Collections.Generic.List(Of
            ' System.Int32).
            If GenArg.ToString.Contains("`") Then
                ' Get rid of [[ ... ]] sequence and replace [ ] with ( )
                Dim s As String = GenArg.ToString
                While s Like "*`#[[]*"
                    Dim i As Integer = s.IndexOf("`")
                    Dim j As Integer = s.Substring(i).IndexOf("[")
                    s = s.Substring(0, i) & s.Substring(i + j)
                End While
                s = s.Replace("[", "(Of ")
                s = s.Replace("]", ")")
                Ret &= s
            Else
                Ret &= GenArg.ToString
            End If
        Next
        Return Ret
    End Function

#End Region

    ''' <summary>
    ''' Wraps the arguments as (Of ...); non-generic types and empty argument lists give an empty
    ''' string.
    ''' </summary>
    Friend Function GetGenericTypeParameters(ByVal Type As Type) As String
        If Type.IsGenericType Then
            Dim Ret As String = GetGenericTypeParameters_Work(Type)
            If Ret <> "" Then Ret = "(Of " & Ret & ")"
            Return Ret
        Else
            Return ""
        End If
    End Function

#End Region

#Region "GetInterfaces"

    ''' <summary>
    ''' Joins every interface reported by GetInterfaces, each named relative to the type, with
    ''' commas and no spaces; no interfaces gives an empty string.
    ''' </summary>
    Friend Function GetInterfaces(ByVal Type As Type) As String
        Dim i As Long = 0
        Dim T As Type
        Dim s(Type.GetInterfaces.GetLength(0) - 1) As String
        For Each T In Type.GetInterfaces
            s.SetValue(GetTypeName(T, Type), i)
            i += 1
        Next
        Return Join(s, ",")
    End Function

#End Region

End Module
