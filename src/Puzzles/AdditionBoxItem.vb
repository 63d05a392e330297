' Holds one addition box value as an integer, its text form and a Boolean Answer flag.
Namespace Puzzles

Public Class AdditionBoxItem


    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
            ' Setting NumericValue also rewrites StringValue (12 gives "12"), but setting
            ' StringValue never changes NumericValue, so the two can differ.
            _stringValue = CStr(value)
        End Set
    End Property
    Private _numericValue As Integer

    Public Property StringValue() As String
        Get
            Return _stringValue
        End Get
        Set(ByVal value As String)
            _stringValue = value
        End Set
    End Property
    Private _stringValue As String

    Public Property Answer() As Boolean
        Get
            Return _answer
        End Get
        Set(ByVal value As Boolean)
            _answer = value
        End Set
    End Property
    Private _answer As Boolean

End Class

End Namespace
