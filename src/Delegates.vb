''' <summary>
''' Declares the callback signatures for reporting a procedure, a variable or a constant, each given
''' its scope, its name and its type as text.
''' </summary>
Public Module Delegates
    Public Delegate Sub OnProcedure(ByVal Scope As ENETScope, ByVal Name As String, ByVal ReturnType As String, ByVal ProcType As ENETProcType, ByVal TypeParameters As String, ByVal ParamDeclaration As String, ByVal MethodInfo As ENETMethodInfo, ByVal ImplementsList As String, ByVal Doc As String)
    Public Delegate Sub OnVariable(ByVal Scope As ENETScope, ByVal Name As String, ByVal DataType As String, ByVal Info As ENETVariableInfo)
    Public Delegate Sub OnConstant(ByVal Scope As ENETScope, ByVal Name As String, ByVal DataType As String, ByVal Value As String)
End Module
