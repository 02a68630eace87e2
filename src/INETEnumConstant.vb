' COM-visible name and value text of one enum constant.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<Guid(GUID_INETEnumConstant)> _
Public Interface INETEnumConstant
    ReadOnly Property Name() As String
    ReadOnly Property Value() As String
End Interface
