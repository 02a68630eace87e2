' COM-visible description of one procedure: its kind, scope and modifier flags, and its signature,
' implemented members and documentation as text.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<Guid(GUID_INETProcedure)> _
Public Interface INETProcedure

    ReadOnly Property Doc() As String
    ReadOnly Property Info() As ENETMethodInfo
    ReadOnly Property [Implements]() As String
    ReadOnly Property Name() As String
    ReadOnly Property Parameters() As String
    ReadOnly Property ReturnType() As String
    ReadOnly Property Scope() As ENETScope
    ReadOnly Property Type() As ENETProcType
    ReadOnly Property TypeParameters() As String
End Interface
