' Holds one generated number in several forms: a Long generated value, a Decimal working value, a
' scaled Decimal value, and a display string. The formatting flags are decimal places, padding and
' currency. SetDecimalFormatting scales ModifiedValue down by DecimalPlaces and then formats the
' result. SetFormatting only reformats an existing DecimalValue. Both methods write
' FormattedValue, so it reflects whichever ran last.
Namespace MyMath
Public Class Number
    Implements ICloneable

#Region "PROPERTIES"

    ''' <summary>
    ''' Nothing in these methods reads or changes this value; only ModifiedValue feeds the scaling.
    ''' </summary>
    Private _generatedValue As Long
    Public Property GeneratedValue() As Long
        Get
            Return Me._generatedValue
        End Get
        Set(ByVal value As Long)
            Me._generatedValue = value
        End Set
    End Property

    Private _modifiedValue As Decimal
    ' when other operations occur
    Public Property ModifiedValue() As Decimal
        Get
            Return Me._modifiedValue
        End Get
        Set(ByVal value As Decimal)
            Me._modifiedValue = value
        End Set
    End Property

    Private _decimalValue As Decimal
    Public Property DecimalValue() As Decimal
        Get
            Return Me._decimalValue
        End Get
        Set(ByVal value As Decimal)
            Me._decimalValue = value
        End Set
    End Property

    Private _decimalPlaces As Integer
    ''' <summary>
    ''' Sets the power of ten that SetDecimalFormatting divides by, and the number of places passed
    ''' to FormatNumber for non-currency values.
    ''' </summary>
    Public Property DecimalPlaces() As Integer
        Get
            Return Me._decimalPlaces
        End Get
        Set(ByVal value As Integer)
            Me._decimalPlaces = value
        End Set
    End Property

    Private _decimalPadding As Boolean
    Public Property DecimalPadding() As Boolean
        Get
            Return Me._decimalPadding
        End Get
        Set(ByVal value As Boolean)
            Me._decimalPadding = value
        End Set
    End Property

    Private _rounded As Boolean
    Public Property Rounded() As Boolean
        Get
            Return Me._rounded
        End Get
        Set(ByVal value As Boolean)
            Me._rounded = value
        End Set
    End Property

    ' number is money or not
    Private _currency As Boolean
    Public Property Currency() As Boolean
        Get
            Return Me._currency
        End Get
        Set(ByVal value As Boolean)
            Me._currency = value
        End Set
    End Property


    Private _formattedValue As String = String.Empty
    Public Property FormattedValue() As String
        Get
            Return Me._formattedValue
        End Get
        Set(ByVal value As String)
            Me._formattedValue = value
        End Set
    End Property

#End Region

#Region "GENERAL METHODS"


    ''' <summary>
    ''' sets DecimalValue based on ModifiedValue
    ''' only call during number generation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDecimalFormatting()
        ' Computes 0.1 to the power DecimalPlaces in Double and converts it to Decimal. Example:
        ' ModifiedValue 1234 with 2 places gives a divisor of 0.01 and a DecimalValue of 12.34.
        ' Zero places gives a divisor of 1.
        Dim decimalDivisor As Decimal = CType(Math.Pow(0.1, Me.DecimalPlaces), Decimal)
        ' Both branches scale the value the same way; only the formatter differs. The currency
        ' formatter receives neither DecimalPlaces nor DecimalPadding.
        If Me.Currency Then
            Me.DecimalValue = Me.ModifiedValue * decimalDivisor
            Me.FormattedValue = Utilities.NumberToCurrentCurrency(Me.DecimalValue)
        Else
            Me.DecimalValue = Me.ModifiedValue * decimalDivisor
            Me.FormattedValue = Utilities.FormatNumber(Me.DecimalValue, Me.DecimalPlaces, Me.DecimalPadding)
        End If
    End Sub

    ''' <summary>
    ''' sets formatting based on DecimalValue
    ''' only applies to custom number
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetFormatting()
        ' Leaves DecimalValue as it is, so a value set directly by the caller is formatted without
        ' scaling.
        If Me.Currency Then
            Me.FormattedValue = Utilities.NumberToCurrentCurrency(Me.DecimalValue)
        Else
            Me.FormattedValue = Utilities.FormatNumber(Me.DecimalValue, Me.DecimalPlaces, Me.DecimalPadding)
        End If
    End Sub

#End Region

#Region "Cloneable Interface"
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newNumber As Number
        ' A memberwise copy is fully independent, because every field is a Long, Decimal, Integer,
        ' Boolean or immutable String.
        newNumber = CType(Me.MemberwiseClone(), Number)
        Return newNumber

    End Function
#End Region

End Class
End Namespace
