Imports System.Runtime.InteropServices

<Guid(GUID_INETAssemblyInfo)> _
<ComVisible(True)> _
Public Interface INETAssemblyInfo

    ReadOnly Property CLRVersion() As String
    ReadOnly Property Culture() As String
    ReadOnly Property Filename() As String
    ReadOnly Property Name() As String
    ReadOnly Property PublicKeyToken() As String
    ReadOnly Property Version() As String

    ReadOnly Property Enums() As INETEnum()
    ReadOnly Property Modules() As INETModule()

    Sub Dispose()
    Function Read(ByVal Internals As Boolean, Optional ByVal Doc As Boolean = False) As Boolean
End Interface
