' COM-visible view of one enum: its data type text and its constants.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<Guid(GUID_INETEnum)> _
Public Interface INETEnum
    ReadOnly Property DataType() As String
    ReadOnly Property Constants() As INETEnumConstant()
End Interface
