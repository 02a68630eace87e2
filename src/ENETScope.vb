' Access level of a member; Unknown, value 0, means none was resolved.
Imports System.Runtime.InteropServices

<Guid(GUID_ENETScope)> _
<ComVisible(True)> _
Public Enum ENETScope
    Unknown
    [Private]
    [Protected]
    [Friend]
    ProtectedFriend
    [Public]
End Enum
