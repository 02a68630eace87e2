' Reads the sample types of this test assembly back through NETAssemblyLoader, as a caller does.
Public Class ProASMTests

    ''' <summary>
    ''' The tests read the assembly they run from, so every expectation below refers to the types in
    ''' Samples.
    ''' </summary>
    Private Shared ReadOnly SampleFile As String = GetType(Samples.Shape).Assembly.Location

    ''' <summary>
    ''' Internals selects non-public members, and Doc, True by default, fills Doc from the .xml
    ''' file. Read must return True for the loaded file.
    ''' </summary>
    Private Shared Function Load(ByVal Internals As Boolean, Optional ByVal Doc As Boolean = True) As INETAssemblyInfo
        Dim Info As INETAssemblyInfo = New NETAssemblyLoader().LoadFile(SampleFile)
        Assert.True(Info.Read(Internals, Doc))
        Return Info
    End Function

    ' Name is a public member beyond INETModule and INETEnum, so it is read late-bound.
    Private Shared Function Names(ByVal Items As IEnumerable(Of Object)) As String()
        Return Items.Select(Function(Item) CStr(Item.Name)).ToArray
    End Function

    Private Shared Function FindModule(ByVal Info As INETAssemblyInfo, ByVal Name As String) As INETModule
        ' Top-level modules carry their full namespace, so only the short name is passed here.
        ' Single fails the test when the name is absent or repeated.
        Return Info.Modules.Single(Function(Mdl) CObj(Mdl).Name = "ProASM.Tests.Samples." & Name)
    End Function

    Private Shared Function Describe(ByVal Mdl As INETModule) As String()
        ' Each procedure becomes one line. An empty ReturnType leaves "As  [" with two spaces, and
        ' Trim drops the trailing space when Implements is empty, so Shape's Area reads "Public
        ' Function Area() As System.Double [MustOverride] IShape.Area".
        Return Mdl.Procedures.Select(Function(P) String.Format("{0} {1} {2}{3}({4}) As {5} [{6}] {7}", P.Scope, P.Type, P.Name, P.TypeParameters, P.Parameters, P.ReturnType, P.Info, P.Implements).Trim).ToArray
    End Function

    Private Shared Function Field(ByVal Mdl As INETModule, ByVal Name As String) As INETField
        ' Returns Nothing when the field is not listed, which is how the scope filter is checked.
        Return Mdl.Fields.SingleOrDefault(Function(F) F.Name = Name)
    End Function

    <Fact>
    Public Sub LoadFileGivesTheAssemblyAndABadPathGivesNothingWithTheError()
        Dim Loader As New NETAssemblyLoader
        Assert.Equal("ProASM.Tests", Loader.LoadFile(SampleFile).Name)
        ' A fresh loader has no message, and a successful load leaves it Nothing.
        Assert.Null(Loader.ErrorMessage)

        Assert.Null(Loader.LoadFile(IO.Path.Combine(IO.Path.GetTempPath, "no-such-assembly.dll")))
        ' A missing file gives Nothing and a non-empty message rather than an exception.
        Assert.NotEmpty(Loader.ErrorMessage)
    End Sub

    <Fact>
    Public Sub LoadByNameFindsTheAssemblyBesideTheCaller()
        Dim Loader As New NETAssemblyLoader
        Assert.Equal(SampleFile, Loader.LoadAssembly("ProASM.Tests").Filename)
        Assert.Equal("ProASM.Tests", Loader.LoadAssemblyFullName(GetType(Samples.Shape).Assembly.FullName).Name)
        ' The empty token is ignored, as only a 16-character token is applied.
        Assert.Equal("1.0.0.0", Loader.LoadAssemblySpecific("ProASM.Tests", "1.0.0.0", "", "").Version)
        Assert.Null(Loader.ErrorMessage)
    End Sub

    <Fact>
    Public Sub LoadAssemblySpecificAppliesASixteenDigitKeyToken()
        Dim Loader As New NETAssemblyLoader
        Dim VB As INETAssemblyInfo = Loader.LoadAssemblySpecific("Microsoft.VisualBasic", "10.0.0.0", "", "b03f5f7f11d50a3a")
        ' The sixteen hex digits become eight bytes, and the token read back matches the one
        ' given.
        Assert.Equal("b03f5f7f11d50a3a", VB.PublicKeyToken)
        ' A well-formed token that no assembly carries makes the load fail, giving Nothing and a
        ' message.
        Assert.Null(Loader.LoadAssemblySpecific("Microsoft.VisualBasic", "10.0.0.0", "", "0123456789abcdef"))
        Assert.NotNull(Loader.ErrorMessage)
    End Sub

    <Fact>
    Public Sub IdentityDescribesTheLoadedFile()
        Dim Info As INETAssemblyInfo = New NETAssemblyLoader().LoadFile(SampleFile)
        ' The test assembly reports empty strings, not Nothing, for culture and key token.
        Assert.Equal(New String() {"ProASM.Tests", "1.0.0.0", "4.0.30319", "", "", SampleFile},
                     New String() {Info.Name, Info.Version, Info.CLRVersion, Info.Culture, Info.PublicKeyToken, Info.Filename})
        ' IsGAC lies beyond INETAssemblyInfo and is called late-bound.
        Assert.False(CObj(Info).IsGAC())
    End Sub

    <Fact>
    Public Sub ReadListsExposedTypesSortedAndInternalsOnRequest()
        Dim Exposed As INETAssemblyInfo = Load(False)
        ' Enums and modules are kept apart and each is sorted by full name. The test class itself
        ' is listed because it is public, while Friend Hidden and nested Part are absent.
        Assert.Equal({"ProASM.Tests.Samples.Colour", "ProASM.Tests.Samples.Small"}, Names(Exposed.Enums))
        Assert.Equal({"ProASM.Tests.ProASMTests", "ProASM.Tests.Samples.Accessors", "ProASM.Tests.Samples.Box", "ProASM.Tests.Samples.Circle",
                      "ProASM.Tests.Samples.Helpers", "ProASM.Tests.Samples.IShape", "ProASM.Tests.Samples.Point", "ProASM.Tests.Samples.Shape"},
                     Names(Exposed.Modules))

        Dim All As INETAssemblyInfo = Load(True)
        ' With internals, Hidden appears and reports Friend scope.
        Assert.Contains("ProASM.Tests.Samples.Hidden", Names(All.Modules))
        Assert.Equal(ENETScope.Friend, CObj(FindModule(All, "Hidden")).Scope)
    End Sub

    <Fact>
    Public Sub ModuleDescribesKindModifiersBaseAndInterfaces()
        Dim Info As INETAssemblyInfo = Load(False)
        Dim Shape As INETModule = FindModule(Info, "Shape")
        Assert.Equal(ENETModuleType.Class, Shape.Type)
        Assert.Equal(ENETModuleInfo.MustInherit, Shape.Info)
        ' Shape declares no base, and its Inherits is Nothing. Names in Implements and Inherits
        ' are short, as "IShape" and "Shape".
        Assert.Equal("IShape", Shape.Implements)
        Assert.Null(Shape.Inherits)
        ' Nested types are named without their namespace or outer type.
        Assert.Equal({"Part"}, Names(Shape.NestedModules))

        Dim Circle As INETModule = FindModule(Info, "Circle")
        Assert.Equal(ENETModuleInfo.NotInheritable, Circle.Info)
        Assert.Equal("Shape", Circle.Inherits)

        Assert.Equal(ENETModuleType.Structure, FindModule(Info, "Point").Type)
        Assert.Equal(ENETModuleType.Module, FindModule(Info, "Helpers").Type)
        ' A Module reports no inheritance flag, and an interface reports neither flags nor
        ' interfaces.
        Assert.Equal(ENETModuleInfo.None, FindModule(Info, "Helpers").Info)
        Dim IShape As INETModule = FindModule(Info, "IShape")
        Assert.Equal(ENETModuleType.Interface, IShape.Type)
        Assert.Equal(ENETModuleInfo.None, IShape.Info)
        Assert.Null(IShape.Implements)
    End Sub

    <Fact>
    Public Sub GenericParametersCarryTheirConstraints()
        Dim Box As INETModule = FindModule(Load(False), "Box")
        ' Constraints are listed in braces: interface types with their namespace, then Class, then
        ' New.
        Assert.Equal("T As {System.IComparable, Class, New}", Box.TypeParameters)
        ' The method type parameter follows the name with no space because Describe joins Name and
        ' TypeParameters directly.
        Assert.Contains("Public Function PickU As Structure(ByVal Value As U) As T [None]", Describe(Box))
    End Sub

    <Fact>
    Public Sub ProceduresAreDeclaredInVisualBasic()
        Dim ShapeModule As INETModule = FindModule(Load(False), "Shape")
        Dim Shape As String() = Describe(ShapeModule)
        ' Optional parameters keep ByRef and their default, and Overridable shows as a flag.
        Assert.Contains("Public Sub Move(ByVal Dx As System.Integer, Optional ByRef Dy As System.Integer = 2) As  [Overridable]", Shape)
        ' A Date default is written as a Visual Basic date literal between # signs.
        Assert.Contains("Public Sub Meet(Optional ByVal At As System.DateTime = #1/2/2000 3:04:05 PM#) As  [None]", Shape)
        Assert.Contains("Public Sub Log(ParamArray ByVal Items As System.String()) As  [None]", Shape)
        Assert.Contains("Public Function Make() As Shape [Shared]", Shape)
        ' Shape declares no New, yet a Protected parameterless constructor is listed.
        Assert.Contains("Protected Constructor New() As  [None]", Shape)
        ' A Default ReadOnly property appears as Get with both flags.
        Assert.Contains("Public Get Item(ByVal Index As System.Integer) As System.Integer [Default, ReadOnly]", Shape)
        Assert.Contains("Public Event Moved(ByVal Distance As System.Integer) As  [None]", Shape)
        Assert.Contains("Public Function Area() As System.Double [MustOverride] IShape.Area", Shape)
        ' Changed takes the parameters of EventHandler, whose types print without their namespace.
        Assert.Contains("Public Event Changed(ByVal sender As Object, ByVal e As EventArgs) As  [None]", Shape)
        ' Event accessors and the event's delegate are not listed of their own; a method only named like one is.
        Assert.DoesNotContain(Shape, Function(P) P.Contains("_Moved") OrElse P.Contains("_Changed"))
        ' add_Ghost is kept because no Ghost event exists. The implicit MovedEventHandler delegate
        ' is not listed as a nested module.
        Assert.Contains("Public Sub add_Ghost() As  [None]", Shape)
        Assert.Empty(Names(ShapeModule.NestedModules).Where(Function(N) N.Contains("EventHandler")))
    End Sub

    <Fact>
    Public Sub MethodFlagsFollowOverridingHidingAndExtension()
        Dim Info As INETAssemblyInfo = Load(False)
        Dim Circle As String() = Describe(FindModule(Info, "Circle"))
        ' An override carries Overrides and still reports the interface member it implements.
        Assert.Contains("Public Function Area() As System.Double [Overrides] IShape.Area", Circle)
        ' A Shadows Sub with a different signature is flagged Shadows.
        Assert.Contains("Public Sub Log() As  [Shadows]", Circle)
        Assert.Contains("Public Constructor New(ByVal Radius As System.Double) As  [None]", Circle)
        ' Members of a module are Shared without saying so.
        Assert.Contains("Public Function Twice(ByVal Text As System.String) As System.String [Extension]", Describe(FindModule(Info, "Helpers")))
        ' Interface members carry no flags.
        Assert.Contains("Public Function Area() As System.Double [None]", Describe(FindModule(Info, "IShape")))
    End Sub

    <Fact>
    Public Sub OperatorsAreNamedByTheirVisualBasicToken()
        Dim Operators = FindModule(Load(False), "Circle").Procedures.Where(Function(P) P.Type = ENETProcType.Operator)
        ' Operators are listed in declaration order and named by their Visual Basic token, with
        ' the conversion named CType.
        Assert.Equal({"+", "=", "<>", "CType"}, Operators.Select(Function(P) P.Name).ToArray)
    End Sub

    <Fact>
    Public Sub PropertiesKeepTheirNonPublicAccessors()
        ' Without internals, Friend Secret is hidden and Half loses its Private setter, so it
        ' reads as a ReadOnly Get. The filter drops the constructor.
        Assert.Equal({"Protected Property Guarded() As System.Integer [None]", "Public Get Half() As System.Integer [ReadOnly]"},
                     Describe(FindModule(Load(False), "Accessors")).Where(Function(P) Not P.Contains("New")).ToArray)
        ' With internals, all three are full properties with no flags.
        Assert.Equal({"Protected Property Guarded() As System.Integer [None]", "Friend Property Secret() As System.Integer [None]", "Public Property Half() As System.Integer [None]"},
                     Describe(FindModule(Load(True), "Accessors")).Where(Function(P) Not P.Contains("New")).ToArray)
    End Sub

    <Fact>
    Public Sub ScopeFilterKeepsExposedMembersUnlessInternalsAreRead()
        Dim Exposed As INETModule = FindModule(Load(False), "Shape")
        ' Protected members count as exposed. Friend and Private ones, here Inside, Count and
        ' Quiet, appear only with internals.
        Assert.Contains("Protected Sub Guard() As  [None]", Describe(Exposed))
        Assert.DoesNotContain(Describe(Exposed), Function(P) P.Contains("Inside"))
        Assert.Null(Field(Exposed, "Count"))
        Assert.DoesNotContain(Describe(Exposed), Function(P) P.Contains("Quiet"))

        Dim All As INETModule = FindModule(Load(True), "Shape")
        Assert.Contains("Friend Sub Inside() As  [None]", Describe(All))
        Assert.Equal(ENETScope.Friend, Field(All, "Count").Scope)
        Assert.Contains("Private Event Quiet(ByVal sender As Object, ByVal e As EventArgs) As  [None]", Describe(All))

        ' COM clients bind to the scope and procedure type enumerations by these identities.
        Assert.Equal({New Guid("E2FDEC51-8FDC-425a-A334-C5C5D1632283"), New Guid("EE3ADBB7-AE6D-490c-9B50-AD581FFE0B9C")},
                     {GetType(ENETScope).GUID, GetType(ENETProcType).GUID})
    End Sub

    <Fact>
    Public Sub FieldsGiveConstantsAsLiteralsAndVariablesWithReadOnly()
        Dim Info As INETAssemblyInfo = Load(False)
        Dim Shape As INETModule = FindModule(Info, "Shape")
        ' Constants come back as Visual Basic literals: a string with its quotes doubled, and a
        ' tab as ChrW(9).
        Assert.Equal({"10", """Say """"hi""""""", "ChrW(9)", "1.5"},
                     {"Limit", "Title", "Tab", "Ratio"}.Select(Function(N) Field(Shape, N).Value).ToArray)
        Assert.True(Field(Shape, "Limit").IsConst)
        Assert.Equal("System.Integer", Field(Shape, "Limit").DataType)

        Dim Origin As INETField = Field(Shape, "Origin")
        Assert.False(Origin.IsConst)
        Assert.Equal(ENETVariableInfo.ReadOnly, Origin.Info)
        ' A ReadOnly field is not a constant and has no Value. A plain field has no flags.
        Assert.Null(Origin.Value)
        Assert.Equal(ENETVariableInfo.None, Field(FindModule(Info, "Point"), "X").Info)
    End Sub

    <Fact>
    Public Sub EnumsGiveTheirTypeAndConstants()
        Dim Enums As INETEnum() = Load(False).Enums
        ' By sort order, Enums(0) is Colour and Enums(1) is Small. An enum left at the default
        ' Integer type gives DataType Nothing.
        Assert.Null(Enums(0).DataType)
        Assert.Equal({"Red=0", "Green=5"}, Enums(0).Constants.Select(Function(C) C.Name & "=" & C.Value).ToArray)
        Assert.Equal("System.Byte", Enums(1).DataType)
    End Sub

    <Fact>
    Public Sub DocumentationComesFromTheXmlBesideTheFile()
        Dim Info As INETAssemblyInfo = Load(False)
        Dim Shape As INETModule = FindModule(Info, "Shape")
        ' Doc holds the inner XML of the member's entry, tags included, and is trimmed before
        ' comparing.
        Assert.Equal("<summary>A shape on a plane.</summary>", CStr(CObj(Shape).Doc).Trim)
        Assert.Equal("<summary>Logs the items.</summary>", Shape.Procedures.Single(Function(P) P.Name = "Log").Doc.Trim)
        Assert.Equal("<summary>Moves the shape.</summary>", Shape.Procedures.Single(Function(P) P.Name = "Move").Doc.Trim)
        Assert.Equal("<summary>Raised when the shape moves.</summary>", Shape.Procedures.Single(Function(P) P.Name = "Moved").Doc.Trim)
        Assert.Equal("<summary>Colours of a shape.</summary>", CStr(CObj(Info.Enums(0)).Doc).Trim)

        ' With Doc False, the Doc property stays Nothing.
        Assert.Null(CObj(FindModule(Load(False, Doc:=False), "Shape")).Doc)
    End Sub

    <Fact>
    Public Sub DisposeReleasesTheDescription()
        Dim Info As INETAssemblyInfo = Load(False)
        Info.Dispose()
        ' After Dispose, Name is empty and Read refuses by returning False.
        Assert.Equal("", Info.Name)
        Assert.False(Info.Read(False))
    End Sub

End Class
