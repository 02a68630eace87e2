' Turns reflected members of a type into Visual Basic-style declarations, reported through events
' rather than returned. AnalyzeMember dispatches on the member kind. Methods and constructors are
' screened against property and event accessors, and operators are renamed. Properties collapse to
' one Property or a lone Get or Set, depending on which accessors pass the scope filter. Fields
' become constants or variables, nested types are handed back through OnType, and events borrow
' their delegate's Invoke signature. Every procedure flows through AnalyzeMethod, which applies
' the constructor-supplied scope filter, and then AnalyzeMethod2, which assembles parameters,
' modifiers, return type, implements clause and XML comment before raising OnProcedure.
Imports System.Reflection

Friend Class MemberAnalyzer

    ''' <summary>
    ''' Listeners receive the results here. Each AnalyzeMember call raises at most one of these
    ''' events, because every branch below ends in a single raise or in none.
    ''' </summary>
    Event OnConstant As Delegates.OnConstant
    Event OnVariable As Delegates.OnVariable
    Event OnProcedure As Delegates.OnProcedure
    Event OnType(ByVal Type As System.Type)

    ''' <summary>
    ''' Supplies the documentation comment text attached to each OnProcedure.
    ''' </summary>
    Private XMLDoc As XMLDoc
    ''' <summary>
    ''' When True, AcceptScope ignores AcceptMinScope and lets through only Protected,
    ''' ProtectedFriend and Public.
    ''' </summary>
    Private ExposedOnly As Boolean
    Private AcceptMinScope As ENETScope

    Friend Sub New(ByVal XMLDoc_ As XMLDoc, ByVal ExposedOnly_ As Boolean, ByVal MinScope As ENETScope)
        XMLDoc = XMLDoc_
        ExposedOnly = ExposedOnly_
        AcceptMinScope = MinScope
    End Sub

    ''' <summary>
    ''' Overwritten at the start of every AnalyzeMember call. It is read only by AnalyzeMethod2 to
    ''' look up event comments, whose Member there is the delegate's Invoke method rather than the
    ''' event itself.
    ''' </summary>
    Private CurType As Type

    ''' <summary>
    ''' Entry point for one member, called once per member by the owner. Its output appears only as
    ''' raised events, and unsupported member kinds produce nothing.
    ''' </summary>
    Public Sub AnalyzeMember(ByVal Member As MemberInfo)

        ' A runtime error on any statement is skipped and execution carries on with the next one,
        ' so one unreadable member cannot stop the caller's loop over members.
        On Error Resume Next

        Dim Membername As String = Member.Name
        Dim ProcType As ENETProcType
        ' Only the field branch assigns Scope here; procedures resolve theirs later inside
        ' AnalyzeMethod.
        Dim Scope As ENETScope = ENETScope.Unknown

        CurType = Member.DeclaringType

        Select Case Member.MemberType
            Case MemberTypes.Method, MemberTypes.Constructor
                ' Getters and setters are dropped here because the Property case reports them
                ' together with their property.
                If IsPropertyAccessor(CType(Member, MethodBase)) Then
                    Exit Sub
                Else
                    Dim Accept As Boolean = True
                    If Member.MemberType = MemberTypes.Constructor Then
                        ProcType = ENETProcType.Constructor
                        ' Constructors are always reported as New, whatever name reflection gives
                        ' them, for example .ctor.
                        Membername = "New"
                    Else
                        If MethodIsFunction(CType(Member, MethodInfo)) Then
                            ProcType = ENETProcType.Function
                        Else
                            ProcType = ENETProcType.Sub
                        End If
                        'If method is a member of an interface then it could be something like "add_Created" 
                        '    there's no way to tell that this is an event, (or attempt to resolve reverse-engineered 
                        '    name mangling) so just assume that interface members don't have SpecialName attribute.
                        If CType(Member, MethodInfo).Attributes And (MethodAttributes.SpecialName) Then
                            ' Special-name add_/remove_ methods are dropped only when the
                            ' declaring type really has an event of that name. Mid(Membername, 5)
                            ' strips the four characters of "add_", turning "add_Created" into
                            ' "Created"; Mid(Membername, 8) strips the seven of "remove_".
                            If Membername Like "add_*" Then
                                'this method could be an event add accessor
                                Accept = Not HasEvent(Member.DeclaringType, Mid(Membername, 5))
                            ElseIf Membername Like "remove_*" Then
                                'this method could be an event remove accessor
                                Accept = Not HasEvent(Member.DeclaringType, Mid(Membername, 8))
                            ElseIf Membername Like "op_*" And ProcType = ENETProcType.Function Then
                                'operator overload
                                Dim Symbol As String
                                ' The resource name is the reflection name itself, for example
                                ' op_Addition. When no entry exists, Len of the result is 0 and
                                ' the reflection name is kept.
                                Symbol = My.Resources.ResourceManager.GetString(Membername)
                                If Len(Symbol) > 0 Then
                                    Membername = Symbol
                                End If
                                ' Operator also tells ResolveMethodInfo to skip the Shadows test
                                ' for this method.
                                ProcType = ENETProcType.Operator
                            End If
                        End If
                    End If
                    ' Accept is False only for confirmed event accessors.
                    If Accept Then
                        AnalyzeMethod(CType(Member, MethodBase), ProcType, Membername, False)
                    End If
                End If
            Case MemberTypes.Property
                Dim Props As PropertyInfo = CType(Member, PropertyInfo)
                ' nonPublic:=True makes private accessors visible too, so they can be filtered
                ' individually below rather than missed.
                Dim GetMethod As MethodInfo = Props.GetGetMethod(nonPublic:=True)
                Dim SetMethod As MethodInfo = Props.GetSetMethod(nonPublic:=True)

                ' Each accessor, public or not, is filtered separately. A property with a public
                ' getter and a private setter therefore comes out as a ReadOnly Get alone unless
                ' private members are accepted.
                If GetMethod IsNot Nothing Then
                    If Not AcceptScope(GetMethod) Then GetMethod = Nothing
                End If
                If SetMethod IsNot Nothing Then
                    If Not AcceptScope(SetMethod) Then SetMethod = Nothing
                End If

                ' Neither accessor survived the scope filter, so the property is not reported at
                ' all.
                If GetMethod Is Nothing AndAlso SetMethod Is Nothing Then
                    'Nothing to do
                ElseIf GetMethod IsNot Nothing AndAlso SetMethod IsNot Nothing Then
                    ' The getter stands for the whole property, so the declaration's scope,
                    ' parameters and return type come from the getter.
                    AnalyzeMethod(GetMethod, ENETProcType.Property, Props.Name, IsDefaultMember(Member))
                Else
                    'Output as separate get and set
                    If GetMethod IsNot Nothing Then
                        ' Only one accessor is left in this branch, so at most one of the two
                        ' raises below happens. Get and Set make ResolveMethodInfo2 add ReadOnly
                        ' or WriteOnly.
                        AnalyzeMethod(GetMethod, ENETProcType.Get, Props.Name, IsDefaultMember(Member))
                    End If
                    If SetMethod IsNot Nothing Then
                        AnalyzeMethod(SetMethod, ENETProcType.Set, Props.Name, IsDefaultMember(Member))
                    End If
                End If
            ' Nested types are not analyzed here; the listener decides whether to recurse into
            ' them.
            Case MemberTypes.NestedType
                RaiseEvent OnType(CType(Member, Type))
            Case MemberTypes.TypeInfo
                RaiseEvent OnType(CType(Member, Type))
            Case MemberTypes.Event
                AnalyzeEventHandler(CType(Member, System.Reflection.EventInfo), Membername)
            Case MemberTypes.Field
                Dim F As FieldInfo = CType(Member, FieldInfo)
                ' Every field of an enum type falls into this empty branch, its named values as
                ' well as value__.
                If F.DeclaringType.IsEnum Then
                    'Don't output the enum's value__ field (even though it looks like "public 
                    '  value__" in the docs).
                Else
                    ' ResolveScope maps the six runtime accessibility flags to one ENETScope
                    ' value.
                    Scope = ResolveScope(F.IsPublic, F.IsAssembly, F.IsFamily, F.IsPrivate, F.IsFamilyOrAssembly, F.IsFamilyAndAssembly)
                    If AcceptScope(Scope) Then
                        If F.IsLiteral Then
                            ' GetRawConstantValue reads the literal stored in metadata, which
                            ' ResolveValue then formats as source text.
                            Dim Value As String = ResolveValue(F.GetRawConstantValue)
                            RaiseEvent OnConstant(Scope, F.Name, _
                               GetTypeName(F.FieldType, Member.DeclaringType), Value)
                        Else
                            Dim Attributes As ENETVariableInfo = ENETVariableInfo.None
                            Dim TypeName As String = GetTypeName(F.FieldType, Member.DeclaringType)
                            ' InitOnly fields get the ReadOnly flag; all other variables are
                            ' reported with None.
                            If F.IsInitOnly Then
                                Attributes = Attributes Or ENETVariableInfo.ReadOnly
                            End If
                            RaiseEvent OnVariable(Scope, F.Name, TypeName, Attributes)
                        End If
                    End If
                End If
            Case MemberTypes.Custom
                'Not supported
            Case Else
                'Not supported
        End Select

    End Sub

    ''' <summary>
    ''' Describes an event by the signature of its delegate's Invoke method, reported with ProcType
    ''' Event under the event's own name.
    ''' </summary>
    Private Sub AnalyzeEventHandler(ByVal Evt As EventInfo, ByVal Membername As String)
        Dim EventHandlerClass As Type = Evt.EventHandlerType
        Dim ImplementsList As String = GetEventImplementsList(Evt)
        Dim Member As MemberInfo
        ' The event's scope is taken from its add method, since the delegate type may be declared
        ' anywhere.
        Dim AddMethod As MethodInfo = Evt.GetAddMethod(nonPublic:=True)
        Dim Scope As ENETScope = ResolveScope(AddMethod.IsPublic, AddMethod.IsAssembly, _
                                       AddMethod.IsFamily, AddMethod.IsPrivate, _
                                       AddMethod.IsFamilyOrAssembly, AddMethod.IsFamilyAndAssembly)
        ' Only the first Invoke that is a method is used, so at most one OnProcedure is raised.
        For Each Member In EventHandlerClass.GetMember("Invoke")
            If Member.MemberType = MemberTypes.Method Then
                ' Scope is passed explicitly so AnalyzeMethod does not recompute it from Invoke.
                ' The implements list passed here is the only one AnalyzeMethod2 keeps, because it
                ' recomputes the list for every other ProcType.
                AnalyzeMethod(CType(Member, MethodBase), ENETProcType.Event, Membername, False, Scope, ImplementsList)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Renders a parameter array as comma-separated VB parameters. For example, a ByRef Out
    ''' parameter named x becomes "&lt;Out()&gt; ByRef x As " plus GetTypeName's text. An empty
    ''' array yields "".
    ''' </summary>
    Private Function ResolveParams(ByVal Params() As ParameterInfo) As String
        Dim Result As String = ""
        Dim Param As ParameterInfo
        Dim TypeName As String

        Try
            ' GetUpperBound(0) is -1 for an empty array, so ParamCount is 0 and the loop never
            ' runs.
            Dim ParamCount As Integer = Params.GetUpperBound(0) + 1
            For Each Param In Params
                ' The separator goes before every parameter except the first, so no trailing comma
                ' appears.
                If Len(Result) > 0 Then Result &= ", "
                With Param
                    ' In and Out markers are written only for ByRef parameters; they are ignored
                    ' on ByVal ones.
                    If .ParameterType.IsByRef Then
                        If Param.IsIn Then
                            Result &= "<In()> "
                        ElseIf Param.IsOut Then
                            Result &= "<Out()> "
                        End If
                    End If
                    If .IsOptional Then Result &= "Optional "
                    ' Position is zero-based, so with three parameters only the one at Position 2
                    ' can be marked ParamArray, and only if it carries the attribute.
                    If Param.Position = ParamCount - 1 AndAlso _
                       HasAttribute(Param, "System.ParamArrayAttribute") Then
                        Result &= "ParamArray "
                    End If
                    With .ParameterType
                        If .IsByRef Then
                            Result &= "ByRef "
                        Else
                            Result &= "ByVal "
                        End If
                    End With
                    Result &= .Name
                    ' The type name is resolved relative to the declaring type of the method that
                    ' owns the parameter.
                    TypeName = GetTypeName(.ParameterType, Param.Member.DeclaringType)
                    Result &= " As " & TypeName
                    ' Reflection.Missing means the optional parameter has no recorded default, so
                    ' no "= value" is appended.
                    If .IsOptional AndAlso _
                       Not (TypeOf .RawDefaultValue Is Reflection.Missing) Then
                        Result &= " = " & ResolveValue(.RawDefaultValue)
                    End If
                End With
            Next
        Catch
            ' Any exception discards the partial text and the whole list becomes "...", so callers
            ' always get a string.
            Result = "..."
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Starts from ResolveMethodInfo2's flags, then adds Shared, Shadows and the overriding
    ''' modifiers from the method's runtime attributes.
    ''' </summary>
    Private Function ResolveMethodInfo(ByVal Method As MethodBase, ByVal ProcType As ENETProcType, ByVal IsDefaultMember As Boolean) As ENETMethodInfo
        Dim Result As ENETMethodInfo = ResolveMethodInfo2(Method, ProcType, IsDefaultMember)
        With Method
            If .IsStatic Then
                ' Static members of modules are left unmarked, because VB declares module members
                ' without Shared.
                If (.DeclaringType.IsClass Or .DeclaringType.IsValueType) AndAlso Not ClassIsModule(.DeclaringType) Then
                    Result = Result Or ENETMethodInfo.Shared
                End If
            End If

            Select Case ProcType
                ' Events, operators and constructors never receive Shadows.
                Case ENETProcType.Event, ENETProcType.Operator, ENETProcType.Constructor
                    'do nothing
                Case Else
                    ' IsHideBySig False means hide-by-name. Shadows is added only when HasInherits
                    ' reports a base for the declaring type.
                    If Not .IsHideBySig Then
                        'method hides a base class member of the same signature
                        If HasInherits(Method.DeclaringType) Then
                            Result = Result Or ENETMethodInfo.Shadows
                        End If
                    End If
            End Select

            ' Interface members receive none of the overriding modifiers.
            If Not .DeclaringType.IsInterface Then
                If IsOverrides(Method) Then
                    Result = Result Or ENETMethodInfo.Overrides
                    ' An override that is also final is reported as both Overrides and
                    ' NotOverridable.
                    If .IsFinal Then
                        Result = Result Or ENETMethodInfo.NotOverridable
                    End If
                Else
                    ' Events are excluded because their flags come from the delegate's Invoke
                    ' method, not from the event.
                    If .IsVirtual AndAlso Not .IsFinal AndAlso ProcType <> ENETProcType.Event Then
                        Result = Result Or ENETMethodInfo.Overridable
                    End If
                    If .IsAbstract Then
                        Result = Result Or ENETMethodInfo.MustOverride
                        ' Abstract methods are also virtual, so Overridable set just above is
                        ' cleared, leaving MustOverride alone.
                        Result = Result And Not ENETMethodInfo.Overridable
                    End If
                End If
            End If
        End With

        Return Result
    End Function

    ''' <summary>
    ''' Produces the flags that need no MethodBase: ReadOnly/WriteOnly from ProcType, plus Default
    ''' and Extension. ResolveMethodInfo builds on it, and it is used alone for properties.
    ''' </summary>
    Private Function ResolveMethodInfo2(ByVal Method As MemberInfo,
                                        ByVal ProcType As ENETProcType,
                                        ByVal IsDefaultMember As Boolean) As ENETMethodInfo
        Dim Result As ENETMethodInfo

        Select Case ProcType
            Case ENETProcType.Get
                Result = ENETMethodInfo.ReadOnly
            Case ENETProcType.Set
                Result = ENETMethodInfo.WriteOnly
            Case Else
                Result = ENETMethodInfo.None
        End Select

        If IsDefaultMember Then Result = Result Or ENETMethodInfo.Default
        ' The attribute is matched by its full name.
        If HasAttribute(Method, "System.Runtime.CompilerServices.ExtensionAttribute") Then
            Result = Result Or ENETMethodInfo.Extension
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Resolves a scope from the method when the caller gave none, and drops the method if
    ''' AcceptScope rejects it.
    ''' </summary>
    Private Sub AnalyzeMethod(ByVal Method As MethodBase, ByVal ProcType As ENETProcType, ByVal Membername As String, _
                       ByVal IsDefaultMember As Boolean, Optional ByVal Scope As ENETScope = ENETScope.Unknown, _
                       Optional ByVal ImplementsList As String = Nothing)

        If Method Is Nothing Then Exit Sub

        ' Unknown is the marker for "no scope supplied"; AnalyzeEventHandler passes the add
        ' method's scope instead.
        If Scope = ENETScope.Unknown Then
            With Method
                Scope = ResolveScope(.IsPublic, .IsAssembly, .IsFamily, .IsPrivate, _
                                                 .IsFamilyOrAssembly, .IsFamilyAndAssembly)
            End With
        End If

        If AcceptScope(Scope) Then
            AnalyzeMethod2(Method, ProcType, Membername, IsDefaultMember, Scope, ImplementsList)
        End If

    End Sub

    ''' <summary>
    ''' Gathers every piece of a procedure declaration and raises a single OnProcedure. Pieces that
    ''' cannot be resolved stay Nothing (TypeParams stays "").
    ''' </summary>
    Private Sub AnalyzeMethod2(ByVal Member As MemberInfo,
                               ByVal ProcType As ENETProcType,
                               ByVal Membername As String,
                               ByVal IsDefaultMember As Boolean,
                               ByVal Scope As ENETScope,
                               ByVal ImplementsList As String)
        Dim MethodInfo As ENETMethodInfo
        Dim Params As String = Nothing
        Dim RetType As String = Nothing
        Dim Comment As String = Nothing
        Dim TypeParams As String = ""

        If Member Is Nothing Then Exit Sub

        ' A failing lookup below leaves its variable at the initial value, and OnProcedure is
        ' still raised with the rest.
        On Error Resume Next
        Select Case Member.MemberType
            Case MemberTypes.Method
                Params = ResolveParams(CType(Member, MethodBase).GetParameters)
                MethodInfo = ResolveMethodInfo(Member, ProcType, IsDefaultMember)
                Dim M As MethodInfo = CType(Member, MethodInfo)
                ' Subs keep RetType as Nothing, which tells the listener there is no As clause.
                If MethodIsFunction(M) Then
                    If M.ReturnType IsNot Nothing Then
                        RetType = GetTypeName(M.ReturnType, Member.DeclaringType)
                    End If
                End If
                ' Non-generic methods keep TypeParams as "".
                If M.IsGenericMethod Then
                    TypeParams = GetDetailedGenericTypeParameters(CType(Member, MethodBase), Member.DeclaringType)
                End If
                M = Nothing
                ' For events, Member is the delegate's Invoke, so the comment is looked up by
                ' event name on CurType, the type passed to AnalyzeMember.
                If (ProcType = ENETProcType.Event) Then
                    Comment = XMLDoc.GetEventComment(CurType, Membername)
                Else
                    Comment = XMLDoc.GetComment(Member)
                End If
            Case MemberTypes.Constructor
                Membername = "New"
                Params = ResolveParams(CType(Member, MethodBase).GetParameters)
                MethodInfo = ResolveMethodInfo(Member, ProcType, IsDefaultMember)
                Comment = XMLDoc.GetComment(Member)
            Case MemberTypes.Property
                Params = ResolveParams(CType(Member, PropertyInfo).GetIndexParameters)
                MethodInfo = ResolveMethodInfo2(Member, ProcType, IsDefaultMember)
                Comment = XMLDoc.GetComment(Member)
                Dim aProp As PropertyInfo = CType(Member, PropertyInfo)
                If aProp.PropertyType IsNot Nothing Then
                    RetType = GetTypeName(aProp.PropertyType, aProp.DeclaringType)
                End If

                ' A property that cannot be read gains WriteOnly; one that cannot be written gains
                ' ReadOnly; one that allows both gains neither.
                If Not aProp.CanRead Then
                    MethodInfo = MethodInfo Or ENETMethodInfo.WriteOnly
                ElseIf Not aProp.CanWrite Then
                    MethodInfo = MethodInfo Or ENETMethodInfo.ReadOnly
                End If

                aProp = Nothing
            Case Else

        End Select

        ' For events the list from GetEventImplementsList is kept. Every other procedure's list is
        ' rebuilt here from interface maps, so a caller's value is replaced.
        If ProcType <> ENETProcType.Event Then
            If TypeOf Member Is MethodInfo Then
                ImplementsList = GetProcImplementsList(CType(Member, MethodInfo))
            Else
                ImplementsList = Nothing
            End If
        End If

        RaiseEvent OnProcedure(Scope, Membername, RetType, ProcType, TypeParams, Params, _
            MethodInfo, ImplementsList, Comment)
    End Sub

    ''' <summary>
    ''' True when the member is one of those GetDefaultMembers returns for its declaring type,
    ''' compared by reference with Is.
    ''' </summary>
    Private Function IsDefaultMember(ByVal MemberInfo As MemberInfo) As Boolean
        Dim MemberList() As MemberInfo = MemberInfo.DeclaringType.GetDefaultMembers()
        Dim DefaultMember As MemberInfo
        For Each DefaultMember In MemberList
            If DefaultMember Is MemberInfo Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns False for constructors, for methods that are not special-name, and when no match is
    ''' found, because the function result is never set in those paths.
    ''' </summary>
    Private Function IsPropertyAccessor(ByVal MethodBase As MethodBase) As Boolean
        'MethodBase.IsSpecialName doesn't work in a reflection-only load context.
        'Therefore we'll just have to do it the hard way and
        'search for a property with identical signature
        If MethodBase.MemberType = MemberTypes.Method Then
            Dim Mem As MemberInfo
            Dim MInfo As MethodInfo = CType(MethodBase, MethodInfo)
            ' The loop covers declared static and instance members of any accessibility.
            If MInfo.IsSpecialName Then
                Dim Prop As PropertyInfo
                For Each Mem In MInfo.DeclaringType.GetMembers _
                            (BindingFlags.DeclaredOnly Or _
                             BindingFlags.Instance Or BindingFlags.Static Or _
                             BindingFlags.Public Or BindingFlags.NonPublic Or _
                             BindingFlags.GetProperty)
                    If TypeOf Mem Is PropertyInfo Then
                        Prop = Mem
                        ' A direct match against either accessor is checked first, for any
                        ' accessibility.
                        If MInfo.Equals(Prop.GetGetMethod(nonPublic:=True)) Then
                            Return True
                        ElseIf MInfo.Equals(Prop.GetSetMethod(nonPublic:=True)) Then
                            Return True
                        ElseIf MInfo.Name = "get_" & Prop.Name AndAlso _
                               Prop.GetGetMethod Is Nothing AndAlso _
                               Prop.GetSetMethod Is Nothing AndAlso _
                               Prop.CanRead Then
                            If SignaturesEqual(Prop.GetIndexParameters, MInfo.GetParameters) Then
                                If Prop.PropertyType Is MInfo.ReturnType Then
                                    Return True
                                End If
                            End If
                        ElseIf MInfo.Name = "set_" & Prop.Name AndAlso _
                           Prop.GetGetMethod Is Nothing AndAlso _
                           Prop.GetSetMethod Is Nothing AndAlso _
                           Prop.CanWrite Then
                            ' A setter carries the index parameters plus a trailing value
                            ' parameter. That last parameter's type must equal PropertyType; for
                            ' example, set_Item(Integer, String) matches Item(Integer) As String.
                            If SignaturesEqual(Prop.GetIndexParameters, MInfo.GetParameters, True) Then
                                If Prop.PropertyType Is MInfo.GetParameters(MInfo.GetParameters.GetUpperBound(0)).ParameterType Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Compares parameter types pairwise with Is. With SetAccessor, the trailing value parameter of
    ''' Params2 is left out. Example: Params1 (Integer) against Params2 (Integer, String) gives
    ''' upper bounds 0 and 1, so 0 = 1 - 1 holds and only position 0 is compared. Unequal counts or
    ''' lower bounds fall through to False.
    ''' </summary>
    Private Function SignaturesEqual(ByVal Params1() As ParameterInfo, ByVal Params2() As ParameterInfo, Optional ByVal SetAccessor As Boolean = False) As Boolean
        If Not SetAccessor AndAlso Params1.Length = 0 AndAlso Params2.Length = 0 Then
            'get/set
            Return True
        ElseIf SetAccessor AndAlso Params1.Length = 0 AndAlso Params2.Length = 1 Then
            Return True
        ElseIf Params1.GetLowerBound(0) = Params2.GetLowerBound(0) Then
            Dim Pos As Integer = 0
            If SetAccessor Then
                Pos = 1
            End If
            If Params1.GetUpperBound(0) = Params2.GetUpperBound(0) - Pos Then
                Dim I As Integer
                For I = Params1.GetLowerBound(0) To Params1.GetUpperBound(0)
                    If Params1(I).ParameterType IsNot Params2(I).ParameterType Then
                        Return False
                    End If
                Next
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the property whose public getter or setter is this method, scanning public members
    ''' only. Returns Nothing for methods that are not special-name or when no match exists.
    ''' </summary>
    Private Function GetAccessorProperty(ByVal Method As MethodBase) As PropertyInfo
        Dim Result As PropertyInfo = Nothing
        If Method.IsSpecialName Then
            Dim Prop As PropertyInfo
            Dim Mem As MemberInfo
            'Don't use GetProperty - it produces unexpected results
            For Each Mem In Method.DeclaringType.GetMembers
                If TypeOf Mem Is PropertyInfo Then
                    Prop = CType(Mem, PropertyInfo)
                    If Method.Equals(Prop.GetGetMethod) Then
                        Result = Prop
                        Exit For
                    ElseIf Method.Equals(Prop.GetSetMethod) Then
                        Result = Prop
                        Exit For
                    End If
                End If
            Next
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Collects the interface methods this method implements, one per interface whose map lists it.
    ''' Returns Nothing when there are none or when the declaring type is itself an interface.
    ''' </summary>
    Private Function GetProcImplements(ByVal Method As MethodBase) As MethodBase()

        Dim ImplementsList() As MethodInfo = Nothing

        Dim T As Type = Method.DeclaringType
        If Not T.IsInterface Then
            Dim InterfaceType As Type
            For Each InterfaceType In T.GetInterfaces
                Dim Map As InterfaceMapping = T.GetInterfaceMap(InterfaceType)
                ' IndexOf returns -1 when the method does not implement anything from this
                ' interface.
                Dim ProcIndex As Integer = Array.IndexOf(Map.TargetMethods, Method)
                If ProcIndex >= 0 Then
                    If ImplementsList Is Nothing Then
                        ReDim ImplementsList(0)
                    Else
                        ' The array grows by one slot per hit, and the new interface method goes
                        ' in the last slot.
                        ReDim Preserve ImplementsList(ImplementsList.GetUpperBound(0) + 1)
                    End If
                    ImplementsList(ImplementsList.GetUpperBound(0)) = _
                        Map.InterfaceMethods(ProcIndex)
                End If
            Next
        End If
        Return ImplementsList
    End Function

    ''' <summary>
    ''' Builds the text of an Implements clause, such as "IFoo.Bar, IBaz.Qux" with each type name
    ''' from GetTypeName. Returns Nothing when the method implements nothing.
    ''' </summary>
    Private Function GetProcImplementsList(ByVal Method As MethodBase) As String
        Dim Result As String = Nothing
        Dim Member As MemberInfo
        Dim ImplementsList() As MethodBase = GetProcImplements(Method)
        If ImplementsList IsNot Nothing Then
            For Each MInfo As MethodBase In ImplementsList
                Member = GetAccessorProperty(MInfo)
                ' Accessors are named by their property, so an implemented get_Bar is written as
                ' Bar.
                If Member Is Nothing Then Member = MInfo
                If Len(Result) > 0 Then Result &= ", "
                Result = Result & GetTypeName(MInfo.DeclaringType, Member.DeclaringType) & "." & Member.Name
            Next
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Returns Nothing when the delegate type is nested in the event's own class. Otherwise it
    ''' looks for an event of the same delegate type in the type that declares the delegate, and
    ''' names it as Type.Event.
    ''' </summary>
    Private Function GetEventImplementsList(ByVal Evt As EventInfo) As String
        Dim EvtOfDelegate As EventInfo
        Dim OuterClass As Type = Evt.DeclaringType
        If Evt.EventHandlerType.DeclaringType Is OuterClass Then
            Return Nothing
        Else
            EvtOfDelegate = GetEventHandlersEventInfo(Evt.EventHandlerType)
            If EvtOfDelegate Is Nothing Then
                Return Nothing
            Else
                Return GetTypeName(EvtOfDelegate.DeclaringType, Evt.DeclaringType) & "." & EvtOfDelegate.Name
            End If
        End If
    End Function

    ''' <summary>
    ''' Top-level delegates have no DeclaringType, so the result is Nothing. Otherwise the first
    ''' public event of the enclosing type whose handler is exactly this delegate is returned.
    ''' </summary>
    Private Function GetEventHandlersEventInfo(ByVal EventHandlerClass As Type) As EventInfo
        Dim Result As EventInfo = Nothing
        If EventHandlerClass.DeclaringType IsNot Nothing Then
            Dim Mem As MemberInfo
            Dim Evt As EventInfo
            For Each Mem In EventHandlerClass.DeclaringType.GetMembers
                If TypeOf Mem Is EventInfo Then
                    Evt = CType(Mem, EventInfo)
                    If Evt.EventHandlerType Is EventHandlerClass Then
                        Result = Evt
                        Exit For
                    End If
                End If
            Next
        End If
        Return Result
    End Function

    ''' <summary>
    ''' With ExposedOnly, every scope not listed below returns False by default. Without it, any
    ''' scope whose ENETScope value is at least AcceptMinScope passes.
    ''' </summary>
    Private Function AcceptScope(ByVal Scope As ENETScope) As Boolean
        If ExposedOnly Then
            Select Case Scope
                Case ENETScope.Protected, ENETScope.ProtectedFriend, ENETScope.Public
                    Return True
            End Select
        Else
            Return Scope >= AcceptMinScope
        End If
    End Function

    ''' <summary>
    ''' Resolves the method's scope from its six accessibility flags, then applies the same filter
    ''' as the overload above.
    ''' </summary>
    Private Function AcceptScope(ByVal Method As MethodBase) As Boolean
        Return AcceptScope(ResolveScope(Method.IsPublic, Method.IsAssembly, Method.IsFamily, Method.IsPrivate, _
                                        Method.IsFamilyOrAssembly, Method.IsFamilyAndAssembly))
    End Function

End Class
