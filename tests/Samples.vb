' Sample types that the tests read back from this test assembly's own file and .xml.
Namespace Samples

    ''' <summary>Colours of a shape.</summary>
    Public Enum Colour
        ''' <summary>
        ''' Red takes the value 0, which the tests expect as Red=0.
        ''' </summary>
        Red
        Green = 5
    End Enum

    ''' <summary>
    ''' The declared Byte type is reported as System.Byte, while Colour's default type reports
    ''' Nothing.
    ''' </summary>
    Public Enum Small As Byte
        One = 1
    End Enum

    ''' <summary>
    ''' Friend, so listed only when internals are read.
    ''' </summary>
    Friend Class Hidden
    End Class

    Public Interface IShape
        Function Area() As Double
    End Interface

    ''' <summary>A shape on a plane.</summary>
    Public MustInherit Class Shape
        Implements IShape

        Public Const Limit As Integer = 10
        ''' <summary>
        ''' Expected back as the literal with its quotes doubled.
        ''' </summary>
        Public Const Title As String = "Say ""hi"""
        Public Const Tab As Char = ChrW(9)
        Public Const Ratio As Double = 1.5
        ''' <summary>
        ''' ReadOnly but not Const, so no Value is given.
        ''' </summary>
        Public ReadOnly Origin As Integer
        ''' <summary>
        ''' A Friend field, hidden without internals.
        ''' </summary>
        Friend Count As Integer

        ''' <summary>Raised when the shape moves.</summary>
        Public Event Moved(ByVal Distance As Integer)
        Public Event Changed As EventHandler
        ''' <summary>
        ''' A Private event, listed only with internals.
        ''' </summary>
        Private Event Quiet As EventHandler

        ' Named like an event accessor, but no event Ghost exists.
        <SpecialName()>
        Public Sub add_Ghost()
        End Sub

        ''' <summary>
        ''' Listed with MustOverride and the implemented IShape.Area.
        ''' </summary>
        Public MustOverride Function Area() As Double Implements IShape.Area

        ''' <summary>Moves the shape.</summary>
        Public Overridable Sub Move(ByVal Dx As Integer, Optional ByRef Dy As Integer = 2)
        End Sub

        ''' <summary>
        ''' The default comes back as the same # date literal.
        ''' </summary>
        Public Sub Meet(Optional ByVal At As Date = #1/2/2000 3:04:05 PM#)
        End Sub

        ''' <summary>Logs the items.</summary>
        Public Sub Log(ByVal ParamArray Items() As String)
        End Sub

        Protected Sub Guard()
        End Sub

        Friend Sub Inside()
        End Sub

        Public Shared Function Make() As Shape
            Return Nothing
        End Function

        ''' <summary>
        ''' Reported as Get with the Default and ReadOnly flags.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Integer
            Get
                Return Index
            End Get
        End Property

        ''' <summary>
        ''' Reported by the short name Part.
        ''' </summary>
        Public Class Part
        End Class
    End Class

    Public NotInheritable Class Circle
        Inherits Shape

        Public Sub New(ByVal Radius As Double)
        End Sub

        Public Overrides Function Area() As Double
            Return 0
        End Function

        ''' <summary>
        ''' A Shadows Sub with no parameters.
        ''' </summary>
        Public Shadows Sub Log()
        End Sub

        ''' <summary>
        ''' The declaration order of these four operators is the order the test expects.
        ''' </summary>
        Public Shared Operator +(ByVal A As Circle, ByVal B As Circle) As Circle
            Return A
        End Operator

        Public Shared Operator =(ByVal A As Circle, ByVal B As Circle) As Boolean
            Return True
        End Operator

        Public Shared Operator <>(ByVal A As Circle, ByVal B As Circle) As Boolean
            Return False
        End Operator

        Public Shared Widening Operator CType(ByVal C As Circle) As Double
            Return 0
        End Operator
    End Class

    Public Structure Point
        Public X As Integer
    End Structure

    ''' <summary>
    ''' The constraint order of interface, Class, then New is the order reported.
    ''' </summary>
    Public Class Box(Of T As {IComparable, Class, New})
        Public Function Pick(Of U As Structure)(ByVal Value As U) As T
            Return Nothing
        End Function
    End Class

    Public Module Helpers
        ''' <summary>
        ''' Reported with the Extension flag and no Shared flag, though module members are Shared.
        ''' </summary>
        <Extension()>
        Public Function Twice(ByVal Text As String) As String
            Return Text & Text
        End Function
    End Module

    Public Class Accessors
        Protected Property Guarded As Integer
        Friend Property Secret As Integer
        ''' <summary>
        ''' The Private setter makes Half read as ReadOnly unless internals are read.
        ''' </summary>
        Public Property Half As Integer
            Get
                Return 0
            End Get
            Private Set(ByVal Value As Integer)
            End Set
        End Property
    End Class

End Namespace
