' COM-visible description of one field or constant, giving its type, scope, value and modifiers as
' text and enum flags.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<Guid(GUID_INETField)> _
Public Interface INETField
    ReadOnly Property DataType() As String
    ReadOnly Property Info() As ENETVariableInfo
    ReadOnly Property IsConst() As Boolean
    ReadOnly Property Name() As String
    ReadOnly Property Scope() As ENETScope
    ReadOnly Property Value() As String
End Interface
