Imports System.Runtime.InteropServices

''' <summary>
''' COM-visible. None is 0 and ReadOnly is 1, set by member order.
''' </summary>
<Guid("E45A67EB-D6CB-4005-BDE6-6E98530C1A84")> _
<ComVisible(True)> _
Public Enum ENETVariableInfo
    None
    [ReadOnly]
End Enum
