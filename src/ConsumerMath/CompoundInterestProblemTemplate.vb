' Holds one compound-interest problem template: its position, its text, whether it is active, and
' an integer that selects which quantity to solve for.
Option Explicit On
Option Strict On

Namespace ConsumerMath
Public Class CompoundInterestProblemTemplate
    Implements ICloneable


    Private _index As Integer
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Private _text As String
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property


    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Private _solveFor As Integer
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property


    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' Every field is a value type or an immutable String, so this shallow copy can change
        ' without touching the original.
        Return Me.MemberwiseClone()

    End Function

End Class
End Namespace
