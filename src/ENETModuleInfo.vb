Imports System.Runtime.InteropServices

''' <summary>
''' Bit flags that combine with Or; 3 means MustInherit and NotInheritable together.
''' </summary>
<Guid("E42E7195-B4D3-4540-B2F5-F9D8FB3CA56B")> _
<ComVisible(True)> _
<Flags()> _
Public Enum ENETModuleInfo
    None = 0
    [MustInherit] = 1
    [NotInheritable] = 2
End Enum
