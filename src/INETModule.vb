' COM-visible description of one declared type: its kind, modifiers, base and implemented types
' and type parameters, plus arrays of its members and nested types, so modules form a tree.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<Guid(GUID_INETModule)> _
Public Interface INETModule

    ReadOnly Property [Implements]() As String
    ReadOnly Property Info() As ENETModuleInfo
    ReadOnly Property [Inherits]() As String
    ReadOnly Property Type() As ENETModuleType
    ReadOnly Property TypeParameters() As String
    ReadOnly Property Enums() As INETEnum()
    ReadOnly Property Fields() As INETField()
    ReadOnly Property NestedModules() As INETModule()
    ReadOnly Property Procedures() As INETProcedure()
End Interface
