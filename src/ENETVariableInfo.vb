' Marks a variable as ReadOnly, value 1, or None, value 0.
Imports System.Runtime.InteropServices

<Guid(GUID_ENETVariableInfo)> _
<ComVisible(True)> _
Public Enum ENETVariableInfo
    None
    [ReadOnly]
End Enum
