Imports System.Runtime.InteropServices

''' <summary>
''' COM-visible with a fixed GUID. Member order sets the values 0 to 7 that clients see, so only
''' append.
''' </summary>
<Guid("E2FDEC51-8FDC-425a-A334-C5C5D1632283")> _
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
