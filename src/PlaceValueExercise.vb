Imports System.Xml

''' <summary>
''' One printed place value exercise: the number with the chosen digit underlined, then that
''' digit's place value as the answer on an answer line. Its text comes from the shared value set.
''' </summary>
Public Class PlaceValueExercise
    Inherits UnderlinedDigitExercise

#Region " Constructors "

    Public Sub New(ByVal valueSet As PlaceValueValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region " Properties "

    Private _valueSet As PlaceValueValueSet = New PlaceValueValueSet
    Friend Property ValueSet() As PlaceValueValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As PlaceValueValueSet)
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
    ''' The same digit position stays underlined when the new number still has a named place
    ''' there; otherwise another digit is chosen.
    ''' </summary>
    Protected Overrides Sub ChangeValue(ByVal value As Decimal)
        ValueSet.DecimalValue = value
        ValueSet.ValueToDigits()
        ValueSet.SetPlaceValue()
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.PlaceValue
    End Function

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' The set writes its value sets itself.
        If writer Is Nothing Then Return Nothing
        Return ValueSet.WriteXml(writer)
    End Function

    Public Overrides Function Clone() As Object
        Dim item As PlaceValueExercise = CType(MemberwiseClone(), PlaceValueExercise)
        ' Gives the copy its own value set, so editing one exercise doesn't change the other.
        item.ValueSet = CType(ValueSet.Clone, PlaceValueValueSet)
        Return MyBase.Clone(item)
    End Function

#End Region

End Class
