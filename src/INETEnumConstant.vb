Imports System.Runtime.InteropServices

''' <summary>
''' COM interface with a fixed GUID, so members must keep their order.
''' </summary>
<ComVisible(True)> _
<Guid("F348801F-7CA0-4086-8146-9139031AE960")> _
Public Interface INETEnumConstant
    ReadOnly Property Name() As String
    ReadOnly Property Value() As String
End Interface
