''' <summary>
''' Contains a member with types.
''' </summary>
Structure NETProcedure
    Implements INETProcedure

    ''' <summary>
    ''' These are public structure fields, so NETModule fills them directly. Interface members whose
    ''' names clash with a field are implemented through the private properties ending in IP.
    ''' </summary>
    Dim Scope As ENETScope
    Dim ImplementsList As String
    Dim Info As ENETMethodInfo
    Dim Name As String
    Dim ParamDeclaration As String
    Dim ReturnType As String
    Dim Type As ENETProcType
    Dim TypeParameters As String
    Dim Doc As String


    ''' <summary>
    ''' The name differs from the field, so this member can be public.
    ''' </summary>
    Public ReadOnly Property [Implements]() As String Implements INETProcedure.Implements
        Get
            Return ImplementsList
        End Get
    End Property

    ''' <summary>
    ''' Private, yet still callable through an INETProcedure reference.
    ''' </summary>
    Private ReadOnly Property InfoIP() As ENETMethodInfo Implements INETProcedure.Info
        Get
            Return Info
        End Get
    End Property

    Private ReadOnly Property NameIP() As String Implements INETProcedure.Name
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property Parameters() As String Implements INETProcedure.Parameters
        Get
            Return ParamDeclaration
        End Get
    End Property

    Private ReadOnly Property ReturnTypeIP() As String Implements INETProcedure.ReturnType
        Get
            Return ReturnType
        End Get
    End Property

    Private ReadOnly Property ScopeIP() As ENETScope Implements INETProcedure.Scope
        Get
            Return Scope
        End Get
    End Property

    Private ReadOnly Property TypeIP() As ENETProcType Implements INETProcedure.Type
        Get
            Return Type
        End Get
    End Property

    Private ReadOnly Property DocIP() As String Implements INETProcedure.Doc
        Get
            Return Doc
        End Get
    End Property

    Private ReadOnly Property TypeParametersIP As String Implements INETProcedure.TypeParameters
        Get
            Return TypeParameters
        End Get
    End Property
End Structure

''' <summary>
''' Contains info about a field.
''' </summary>
Structure NETField
    Implements INETField

    ''' <summary>
    ''' Fields are written directly by NETModule. Value is filled only for constants and Info only
    ''' for variables.
    ''' </summary>
    Dim Scope As ENETScope
    Dim Name As String
    Dim DataType As String
    Dim Value As String
    ''' <summary>
    ''' Tells consumers which of Value or Info holds meaningful data.
    ''' </summary>
    Dim IsConst As Boolean
    Dim Info As ENETVariableInfo

    ''' <summary>
    ''' Private implementations avoid a clash with the field names, and callers reach them through
    ''' INETField.
    ''' </summary>
    Private ReadOnly Property DataTypeIP As String Implements INETField.DataType
        Get
            Return DataType
        End Get
    End Property

    Private ReadOnly Property InfoIP As ENETVariableInfo Implements INETField.Info
        Get
            Return Info
        End Get
    End Property

    Private ReadOnly Property IsConstIP As Boolean Implements INETField.IsConst
        Get
            Return IsConst
        End Get
    End Property

    Private ReadOnly Property NameIP As String Implements INETField.Name
        Get
            Return Name
        End Get
    End Property

    Private ReadOnly Property ScopeIP As ENETScope Implements INETField.Scope
        Get
            Return Scope
        End Get
    End Property

    Private ReadOnly Property ValueIP As String Implements INETField.Value
        Get
            Return Value
        End Get
    End Property
End Structure
