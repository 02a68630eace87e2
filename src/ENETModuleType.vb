' Kind of a declared type, valued from 0 in declared order.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<Guid(GUID_ENETModuleType)> _
Public Enum ENETModuleType
    [Module]
    [Class]
    [Structure]
    [Interface]
End Enum
