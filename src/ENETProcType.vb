' Kind of a procedure or accessor, valued from 0 in declared order.
Imports System.Runtime.InteropServices

<Guid(GUID_ENETProcType)> _
<ComVisible(True)> _
Public Enum ENETProcType
    [Sub]
    [Function]
    [Property]
    [Get]
    [Set]
    [Event]
    Constructor
    [Operator]
End Enum
