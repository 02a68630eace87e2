' Reads reflection metadata and answers Visual Basic questions about it: access level, Overrides,
' whether a class is a Module or a method a Function, whether an event exists, and the Inherits
' clause. GetInherits and HasInherits agree. Interfaces list their inherited interfaces through
' GetInterfaces, and other types report a base type only when it is neither Object nor ValueType.
Imports System.Reflection

Module UtilityFunc2

    ''' <summary>
    ''' Selects every member declared on the type itself, instance or Shared, of any access level;
    ''' inherited members are excluded.
    ''' </summary>
    Friend Const GMFlags As BindingFlags = BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>
    ''' Checks the flags in a fixed order and returns the first match, so Public wins over the rest;
    ''' FamilyAndAssembly and Assembly both map to Friend, and with no flag set the result is
    ''' Unknown.
    ''' </summary>
    Friend Function ResolveScope(ByVal IsPublic As Boolean, _
                                 ByVal IsAssembly As Boolean, _
                                 ByVal IsFamily As Boolean, _
                                 ByVal IsPrivate As Boolean, _
                                 ByVal IsFamilyOrAssembly As Boolean, _
                                 ByVal IsFamilyAndAssembly As Boolean) As ENETScope
        If IsPublic Then
            Return ENETScope.Public
        ElseIf IsPrivate Then
            Return ENETScope.Private
        ElseIf IsFamilyOrAssembly Then
            Return ENETScope.ProtectedFriend
        ElseIf IsFamilyAndAssembly Then
            Return ENETScope.Friend
        ElseIf IsAssembly Then
            Return ENETScope.Friend
        ElseIf IsFamily Then
            Return ENETScope.Protected
        Else
            Return ENETScope.Unknown
        End If
    End Function

#Region "Flags"

    ''' <summary>
    ''' True only when the method's base definition is a different method; constructors and methods
    ''' that begin an override chain return the default False.
    ''' </summary>
    Friend Function IsOverrides(ByVal Method As System.Reflection.MethodBase) As Boolean
        If TypeOf Method Is System.Reflection.MethodInfo Then
            Dim m As MethodInfo = CType(Method, MethodInfo)
            If Not m.GetBaseDefinition() Is Nothing AndAlso _
               Not m.GetBaseDefinition().Equals(Method) Then
                IsOverrides = True
            End If
            m = Nothing
        End If
    End Function

#End Region

#Region "HasEvent"

    ''' <summary>
    ''' Only sealed classes are checked for the standard module attribute; anything else returns the
    ''' default False.
    ''' </summary>
    Friend Function ClassIsModule(ByVal Type As System.Type) As Boolean
        With Type
            If .IsClass AndAlso .IsSealed Then
                Return Attrib.HasAttribute(Type, "Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute")
            End If
        End With
    End Function

    Friend Function MethodIsFunction(ByVal Method As System.Reflection.MethodInfo) As Boolean
        If Not Method.ReturnType Is Nothing AndAlso Method.ReturnType.ToString <> "System.Void" Then Return True
    End Function

    Friend Function HasEvent(ByVal Type As Type, ByVal EventName As String) As Boolean
        Dim EventInfo As MemberInfo() = Type.GetMember(EventName, MemberTypes.Event, GMFlags Or BindingFlags.DeclaredOnly)
        If EventInfo.Length > 0 Then
            Return True
        End If
    End Function

#End Region

#Region "HasInherits"

    Friend Function HasInherits(ByVal Type As Type) As Boolean
        If Type.IsInterface Then
            Return GetInherits(Type) <> ""
        ElseIf IsNothing(Type.BaseType) Then
            Return False
        ElseIf Type.BaseType.Equals(GetType(Object)) Then
            Return False
        ElseIf Type.BaseType.Equals(GetType(ValueType)) Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "GetInherits"

    Friend Function GetInherits(ByVal Type As Type) As String
        If Type.IsInterface Then
            Return GetInterfaces(Type)
        ElseIf Not IsNothing(Type.BaseType) Then
            If Type.BaseType.Equals(GetType(Object)) Then
                Return Nothing
            ElseIf Type.BaseType.Equals(GetType(ValueType)) Then
                Return Nothing
            Else
                Return GetTypeName(Type.BaseType, Type)
            End If
        Else
            Return Nothing
        End If
    End Function

#End Region

End Module
