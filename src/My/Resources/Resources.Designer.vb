Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ProASM.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property op_Addition() As String
            Get
                Return ResourceManager.GetString("op_Addition", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_BitwiseAnd() As String
            Get
                Return ResourceManager.GetString("op_BitwiseAnd", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_BitwiseOr() As String
            Get
                Return ResourceManager.GetString("op_BitwiseOr", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Concatenate() As String
            Get
                Return ResourceManager.GetString("op_Concatenate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Division() As String
            Get
                Return ResourceManager.GetString("op_Division", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Equality() As String
            Get
                Return ResourceManager.GetString("op_Equality", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_ExclusiveOr() As String
            Get
                Return ResourceManager.GetString("op_ExclusiveOr", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Explicit() As String
            Get
                Return ResourceManager.GetString("op_Explicit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Exponent() As String
            Get
                Return ResourceManager.GetString("op_Exponent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_False() As String
            Get
                Return ResourceManager.GetString("op_False", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_GreaterThan() As String
            Get
                Return ResourceManager.GetString("op_GreaterThan", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_GreaterThanOrEqual() As String
            Get
                Return ResourceManager.GetString("op_GreaterThanOrEqual", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Implicit() As String
            Get
                Return ResourceManager.GetString("op_Implicit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Inequality() As String
            Get
                Return ResourceManager.GetString("op_Inequality", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_IntegerDivision() As String
            Get
                Return ResourceManager.GetString("op_IntegerDivision", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_LeftShift() As String
            Get
                Return ResourceManager.GetString("op_LeftShift", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_LessThan() As String
            Get
                Return ResourceManager.GetString("op_LessThan", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_LessThanOrEqual() As String
            Get
                Return ResourceManager.GetString("op_LessThanOrEqual", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Like() As String
            Get
                Return ResourceManager.GetString("op_Like", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Modulus() As String
            Get
                Return ResourceManager.GetString("op_Modulus", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Multiply() As String
            Get
                Return ResourceManager.GetString("op_Multiply", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_OnesComplement() As String
            Get
                Return ResourceManager.GetString("op_OnesComplement", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_RightShift() As String
            Get
                Return ResourceManager.GetString("op_RightShift", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_Subtraction() As String
            Get
                Return ResourceManager.GetString("op_Subtraction", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_True() As String
            Get
                Return ResourceManager.GetString("op_True", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_UnaryNegation() As String
            Get
                Return ResourceManager.GetString("op_UnaryNegation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property op_UnaryPlus() As String
            Get
                Return ResourceManager.GetString("op_UnaryPlus", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
