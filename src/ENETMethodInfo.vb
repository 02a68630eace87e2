' Method modifier flags, each its own bit, so they combine with Or; Overrides Or Overloads gives
' 17.
Imports System.Runtime.InteropServices

<Guid(GUID_ENETMethodInfo)> _
<ComVisible(True)> _
<Flags()> _
Public Enum ENETMethodInfo
    None = 0
    [Overrides] = 1
    [Overridable] = 2
    [NotOverridable] = 4
    [MustOverride] = 8
    [Overloads] = 16
    [Shadows] = 32
    [Shared] = 64
    [Default] = 128
    [ReadOnly] = 256
    [WriteOnly] = 512
    Extension = 1024
End Enum
