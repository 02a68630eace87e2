Imports System.Runtime.InteropServices

''' <summary>
''' COM-visible with fixed values 0 to 5. Unknown (0) is what ResolveScope returns when no flag is
''' set.
''' </summary>
<Guid("EE3ADBB7-AE6D-490c-9B50-AD581FFE0B9C")> _
<ComVisible(True)> _
Public Enum ENETScope
    Unknown
    [Private]
    [Protected]
    [Friend]
    ProtectedFriend
    [Public]
End Enum
