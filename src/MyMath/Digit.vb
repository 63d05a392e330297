' Holds one character of a formatted number together with the labels that NumberToDigits in
' DigitizedNumber attaches to it: whether it is a digit, its place name, a rounding value, and a
' selection flag. Clone gives an independent copy.
Namespace MyMath
Public Class Digit
    Implements ICloneable

    Public Sub New()
    End Sub

    Private _stringValue As String
    Public Property StringValue() As String
        Get
            Return Me._stringValue
        End Get
        Set(ByVal value As String)
            Me._stringValue = value
        End Set
    End Property

    ' eg Hundred Thousandth (0.00001)
    Private _placeValue As String
    Public Property PlaceValue() As String
        Get
            Return Me._placeValue
        End Get
        Set(ByVal value As String)
            Me._placeValue = value
        End Set
    End Property

    Private _numericValue As Boolean
    Public Property NumericValue() As Boolean
        Get
            Return Me._numericValue
        End Get
        Set(ByVal value As Boolean)
            Me._numericValue = value
        End Set
    End Property

    Private _selected As Boolean
    ''' <summary>
    ''' NumberToDigits never sets this, so each new Digit starts unselected.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return Me._selected
        End Get
        Set(ByVal value As Boolean)
            Me._selected = value
        End Set
    End Property

    ''' <summary>
    ''' NumberToDigits gives fractional places a positive value (tenths 1, hundredths 2) and gives
    ''' whole places -1 for ones, then one less for each place further left.
    ''' </summary>
    Private _roundingDecimals As Integer
    Public Property RoundingDecimals() As Integer
        Get
            Return Me._roundingDecimals
        End Get
        Set(ByVal value As Integer)
            Me._roundingDecimals = value
        End Set
    End Property

#Region "Cloneable Interface"
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newDigit As Digit
        ' A memberwise copy is fully independent here, because every field is a String, Boolean or
        ' Integer.
        newDigit = CType(Me.MemberwiseClone(), Digit)
        Return newDigit

    End Function
#End Region

End Class
End Namespace
