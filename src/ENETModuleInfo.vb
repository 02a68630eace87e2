' Type inheritance flags; None is 0 and each modifier is one bit.
Imports System.Runtime.InteropServices

<Guid(GUID_ENETModuleInfo)> _
<ComVisible(True)> _
<Flags()> _
Public Enum ENETModuleInfo
    None = 0
    [MustInherit] = 1
    [NotInheritable] = 2
End Enum
