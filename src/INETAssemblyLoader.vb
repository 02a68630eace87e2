' COM-visible contract for loading an assembly by short name, full name, explicit version, culture
' and key token, or file path; each returns assembly info, alongside an ErrorMessage property.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<Guid(GUID_INETAssemblyLoader)> _
Public Interface INETAssemblyLoader
    ReadOnly Property ErrorMessage() As String

    Function LoadAssembly(ByVal AssemblyName As String) As INETAssemblyInfo
    Function LoadAssemblyFullName(ByVal AssemblyName As String) As INETAssemblyInfo
    Function LoadAssemblySpecific(ByVal AssemblyName As String, ByVal Version As String, ByVal Culture As String, ByVal PublicKeyToken As String) As INETAssemblyInfo
    Function LoadFile(ByVal Filename As String) As INETAssemblyInfo
End Interface
