' Describes one non-enum type. The constructor records the inherited base, the implemented
' interfaces and the MustInherit and NotInheritable flags once. Members are read lazily the first
' time Procedures, Fields, NestedModules or Enums is used. A MemberAnalyzer then walks the
' declared members and raises events, and this class turns them into procedure, field, nested-type
' and enum entries. Scope filtering follows the owning NETAssemblyInfo settings as they stand at
' that first read.
Imports System.Reflection

''' <summary>
''' Represents a type.
''' </summary>
''' <remarks>Contains members and nested types in an enumerated format.</remarks>
Friend Class NETModule
    Inherits NETTypeBase
    Implements INETModule

    'Reflection
    Private InheritsList As String = ""
    ''' <summary>
    ''' Stays Nothing for interfaces; otherwise holds the text built by TypeUtilities.GetInterfaces.
    ''' </summary>
    Private ImplementsList As String = ""
    ''' <summary>
    ''' Bit flags combined with Or; it starts at zero, meaning no flags.
    ''' </summary>
    Private ModuleInfo As ENETModuleInfo
    ''' <summary>
    ''' Set in a Finally block, so a failure partway through keeps whatever entries were added and
    ''' is never retried.
    ''' </summary>
    Private MembersRead As Boolean = False
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive analyzer events. It holds a value only
    ''' while ReadMembers runs.
    ''' </summary>
    Private WithEvents MA As MemberAnalyzer

    'Child objects
    Private ProcedureList As New List(Of INETProcedure)
    ''' <summary>
    ''' Filled only by the analyzer event handlers below.
    ''' </summary>
    Private FieldList As New List(Of INETField)
    Private ModuleList As New List(Of INETModule)
    Private EnumList As New List(Of INETEnum)

    Friend Sub New(ByVal Type As Type, ByVal Info As NETAssemblyInfo)
        MyBase.New(Type, Info)
        Init()
    End Sub

    Private Sub Init()
        ' Type here is this class's own property. Interfaces skip the interface list and the
        ' abstract check because reflection reports every interface as abstract.
        If Type = ENETModuleType.Interface Then
            ImplementsList = Nothing
        Else
            ImplementsList = TypeUtilities.GetInterfaces(ThisType)
            With ThisType
                If .IsAbstract Then ModuleInfo = ModuleInfo Or ENETModuleInfo.MustInherit
            End With
        End If

        InheritsList = UtilityFunc2.GetInherits(ThisType)

        ' Modules are compiled as sealed classes, so they are not marked NotInheritable.
        If Type <> ENETModuleType.Module Then
            With ThisType
                If .IsSealed Then ModuleInfo = ModuleInfo Or ENETModuleInfo.NotInheritable
            End With
        End If
    End Sub

    ''' <summary>
    ''' Shadows re-exposes the protected base member as public on this class.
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

    Public ReadOnly Property [Implements]() As String Implements INETModule.Implements
        Get
            Return ImplementsList
        End Get
    End Property

    Public ReadOnly Property Info() As ENETModuleInfo Implements INETModule.Info
        Get
            Return ModuleInfo
        End Get
    End Property

    Public ReadOnly Property [Inherits]() As String Implements INETModule.Inherits
        Get
            Return InheritsList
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

    Public ReadOnly Property Type() As ENETModuleType Implements INETModule.Type
        Get
            With ThisType
                If .IsClass Then
                    If UtilityFunc2.ClassIsModule(ThisType) Then
                        Return ENETModuleType.Module
                    Else
                        Return ENETModuleType.Class
                    End If
                ElseIf .IsEnum Then
                    ' Returns the zero value of ENETModuleType. Enums are normally wrapped by
                    ' NETEnum instead.
                    Return Nothing
                ElseIf .IsValueType Then
                    Return ENETModuleType.Structure
                ElseIf .IsInterface Then
                    Return ENETModuleType.Interface
                ElseIf ThisType Is GetType(System.Enum) Then
                    Return ENETModuleType.Class
                End If
            End With
        End Get
    End Property

    Public ReadOnly Property TypeParameters As String Implements INETModule.TypeParameters
        Get
            ' The same type is passed as both arguments.
            If ThisType.IsGenericType Then
                Return TypeUtilities.GetDetailedGenericTypeParameters(ThisType, ThisType)
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Procedures() As INETProcedure() Implements INETModule.Procedures
        Get
            ' Each of the four list accessors triggers the one-time member read first.
            ReadMembers()
            Return ProcedureList.ToArray
        End Get
    End Property

    Public ReadOnly Property Fields() As INETField() Implements INETModule.Fields
        Get
            ReadMembers()
            Return FieldList.ToArray
        End Get
    End Property

    Public ReadOnly Property NestedModules() As INETModule() Implements INETModule.NestedModules
        Get
            ReadMembers()
            Return ModuleList.ToArray
        End Get
    End Property

    Public ReadOnly Property Enums() As INETEnum() Implements INETModule.Enums
        Get
            ReadMembers()
            Return EnumList.ToArray
        End Get
    End Property

    Private Sub ReadMembers()
        If MembersRead = True Then Exit Sub
        Try
            ' Snapshots ExposedOnly and AcceptMinScope, so a later change to them does not affect
            ' this type's members.
            MA = New MemberAnalyzer(AssemblyInfo.XMLDoc, AssemblyInfo.ExposedOnly, AssemblyInfo.AcceptMinScope)

            Dim Member As MemberInfo

            ' DeclaredOnly excludes inherited members, while the other flags take every instance
            ' and static member of any access. Scope filtering is left to the analyzer and to
            ' AcceptType.
            For Each Member In ThisType.GetMembers(BindingFlags.Public Or BindingFlags.DeclaredOnly Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
                Me.MA.AnalyzeMember(Member)
            Next

            ' Clearing the WithEvents field detaches the handlers.
            MA = Nothing


        Finally
            MembersRead = True
        End Try

    End Sub

    Private Sub MA_OnConstant(ByVal Scope As ENETScope, ByVal Name As String, ByVal DataType As String, ByVal Value As String) Handles MA.OnConstant
        ' NETField is a structure, so it starts zeroed and Add stores a copy.
        Dim Field As NETField
        Field.Scope = Scope
        Field.Name = Name
        Field.DataType = DataType
        Field.Value = Value
        ' Info stays at its default for constants.
        Field.IsConst = True

        FieldList.Add(Field)
    End Sub

    Private Sub MA_OnType(ByVal Type As System.Type) Handles MA.OnType
        ' Nested types pass the same scope test as top-level ones, and nested delegates are
        ' rejected here.
        If Not AssemblyInfo.AcceptType(Type) Then Exit Sub

        If Type.IsEnum Then
            EnumList.Add(New NETEnum(Type, AssemblyInfo))
        Else
            ' The nested type reads its own members lazily in the same way.
            ModuleList.Add(New NETModule(Type, AssemblyInfo))
        End If
    End Sub

    Private Sub MA_OnProcedure(ByVal Scope As ENETScope, ByVal Name As String, ByVal ReturnType As String, ByVal ProcType As ENETProcType, ByVal TypeParameters As String, ByVal ParamDeclaration As String, ByVal MethodInfo As ENETMethodInfo, ByVal ImplementsList As String, ByVal Doc As String) Handles MA.OnProcedure
        Dim Procedure As NETProcedure
        Procedure.Scope = Scope
        Procedure.Name = Name
        Procedure.ReturnType = ReturnType
        Procedure.Type = ProcType
        Procedure.TypeParameters = TypeParameters
        Procedure.ParamDeclaration = ParamDeclaration
        Procedure.Info = MethodInfo
        Procedure.ImplementsList = ImplementsList
        Procedure.Doc = Doc

        ProcedureList.Add(Procedure)
    End Sub

    Private Sub MA_OnVariable(ByVal Scope As ENETScope, ByVal Name As String, ByVal DataType As String, ByVal Info As ENETVariableInfo) Handles MA.OnVariable
        Dim Field As NETField

        Field.Scope = Scope
        Field.Name = Name
        Field.DataType = DataType
        Field.Info = Info
        ' Value stays Nothing for variables; only constants carry one.
        Field.IsConst = False

        FieldList.Add(Field)
    End Sub
End Class
