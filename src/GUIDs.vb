Imports System.Runtime.InteropServices

''' <summary>
''' These strings are the COM identities of the loader's class and interfaces. Registered clients
''' bind to them, so changing one breaks existing clients.
''' </summary>
Friend Module GUIDs
    'v Objects that occurs in Interface def's in this file
    '      IProASMNETAssemblyLoader: FD7CECDB-911A-48c1-A36B-2192BF21244F
    '      IProASMNETAssemblyInfo: F0A88510-62CC-4f2c-BDBF-FD4D661AE1A6
    '              IProASMNETModule: FF30A6FE-7A33-460e-B535-4ED7F683E482
    '                  IProASMNETEnumConstant: F348801F-7CA0-4086-8146-9139031AE960
    '                  IProASMNETEnum: F3F72132-093C-483d-9D21-D4FFB84125AC
    '                  IProASMNETProcedure: F33B92FA-F2F8-46d6-8448-660051EE99D0
    '                  IProASMNETField: FDC97AE5-8216-4134-809B-263196229722
             
    Public Const GUID_NETAssemblyLoader_ClassId As String = "C4D76B79-4176-4815-B9E7-99F07D68CABD"
    ''' <summary>
    ''' Each interface constant must equal the GUID listed for it above. Keep both in step when
    ''' editing.
    ''' </summary>
    Friend Const GUID_INETAssemblyLoader As String = "FD7CECDB-911A-48c1-A36B-2192BF21244F"
    Friend Const GUID_INETAssemblyInfo As String = "F0A88510-62CC-4f2c-BDBF-FD4D661AE1A6"
    Friend Const GUID_INETModule As String = "FF30A6FE-7A33-460e-B535-4ED7F683E482"
    Friend Const GUID_INETEnumConstant As String = "F348801F-7CA0-4086-8146-9139031AE960"
    Friend Const GUID_INETEnum As String = "F3F72132-093C-483d-9D21-D4FFB84125AC"
    Friend Const GUID_INETProcedure As String = "F33B92FA-F2F8-46d6-8448-660051EE99D0"
    Friend Const GUID_INETField As String = "FDC97AE5-8216-4134-809B-263196229722"
End Module


''' <summary>
''' Enumeration GUIDs follow the same rule. Each must stay unique and unchanged once clients use it.
''' </summary>
Friend Module Enums
    'v The objects that occurs in Enumerations are expose(True\False):
    '     PASMType: EE3ADBB7-AE6D-490c-9B50-AD581FFE0B9C                                                   ENUM
    '     PASMScope: E2FDEC51-8FDC-425a-A334-C5C5D1632283                                                  ENUM
    '     PASMMethodInfo: EF357219-56EF-44fb-A76D-394224B2680A                                             FLAGS
    '     PASMModuleType: E58CFC18-40B2-48EA-ABAE-25A79FEBDD52                                             ENUM
    '     PASMModuleInfo: E42E7195-B4D3-4540-B2F5-F9D8FB3CA56B                                             FLAGS
    '     PASMVariableInfo: E45A67EB-D6CB-4005-BDE6-6E98530C1A84                                           FLAGS

    Friend Const GUID_ENETScope As String = "E2FDEC51-8FDC-425a-A334-C5C5D1632283" 'ProASM Scope <ComVisible(True)>
    Friend Const GUID_ENETProcType As String = "EE3ADBB7-AE6D-490c-9B50-AD581FFE0B9C" 'ProASM ProcType <ComVisible(True)>
    Friend Const GUID_ENETMethodInfo As String = "EF357219-56EF-44fb-A76D-394224B2680A" 'ProASM FunctionType <ComVisible(True)>
    Friend Const GUID_ENETModuleType As String = "E58CFC18-40B2-48EA-ABAE-25A79FEBDD52" 'ProASM ModuleType <ComVisible(True)>
    Friend Const GUID_ENETModuleInfo As String = "E42E7195-B4D3-4540-B2F5-F9D8FB3CA56B" 'ProASM ModuleInfo <ComVisible(True)>
    Friend Const GUID_ENETVariableInfo As String = "E45A67EB-D6CB-4005-BDE6-6E98530C1A84" 'ProASM VariableInfo <ComVisible(True)>

    ''' <summary>
    ''' As a Const, this value can appear in attribute arguments. One edit here changes every
    ''' argument that names it.
    ''' </summary>
    Friend Const Expose As Boolean = True
End Module
