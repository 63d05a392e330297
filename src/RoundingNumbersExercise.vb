Imports System.Xml

''' <summary>
''' One printed rounding exercise: the number with the digit of the round-to place underlined,
''' then the rounded answer on an answer line. Its text comes from the shared value set.
''' </summary>
Public Class RoundingNumbersExercise
    Inherits UnderlinedDigitExercise

#Region " Constructors "

    Public Sub New(ByVal valueSet As RoundingNumbersValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region " Properties "

    Private _valueSet As RoundingNumbersValueSet = New RoundingNumbersValueSet
    Friend Property ValueSet() As RoundingNumbersValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As RoundingNumbersValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region " Overrides "

    Protected Overrides Function AcquireFormattedValue() As String
        Return ValueSet.FormattedValue
    End Function

    Protected Overrides Function AcquireDigitizedNumber() As DigitizedNumber
        Return ValueSet.DigitizedNumber
    End Function

    Protected Overrides Function AcquireDecimalValue() As Decimal
        Return ValueSet.DecimalValue
    End Function

    ''' <summary>
    ''' The round-to place is kept; a place the new number does not have leaves no digit
    ''' underlined and the number unrounded.
    ''' </summary>
    Protected Overrides Sub ChangeValue(ByVal value As Decimal)
        ' Currency keeps its two places; otherwise the places are those typed.
        If Not ValueSet.IsCurrency Then
            ValueSet.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(value)
        End If
        value = Math.Round(value, ValueSet.DecimalPlaces, MidpointRounding.AwayFromZero)
        ValueSet.DecimalValue = value
        ValueSet.Number = CLng(value * CDec(10 ^ ValueSet.DecimalPlaces))
        ValueSet.DigitizedNumber.NumberToDigits(ValueSet.FormattedValue, ValueSet.DecimalPlaces)
        ValueSet.SetRoundToPoint(ValueSet.RoundTo)
        ValueSet.RoundValue()
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Answer
    End Function

    Public Overrides Function AcquireDecimalSolution() As Decimal
        Return ValueSet.RoundedValue
    End Function

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' The set writes its value sets itself.
        If writer Is Nothing Then Return Nothing
        Return ValueSet.WriteXml(writer)
    End Function

    Public Overrides Function Clone() As Object
        Dim item As RoundingNumbersExercise = CType(MemberwiseClone(), RoundingNumbersExercise)
        ' Gives the copy its own value set, so editing one exercise doesn't change the other.
        item.ValueSet = CType(ValueSet.Clone, RoundingNumbersValueSet)
        Return MyBase.Clone(item)
    End Function

#End Region

End Class
