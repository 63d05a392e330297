''' <summary>
''' One metric conversion row: question ("25 mm"), equals sign, answer and the symbol of the unit
''' converted to, with one answer line. Its text comes from the shared value set.
''' </summary>
Public Class MetricMeasureExercise
    Inherits MeasureConversionExercise

#Region "PRIVATE FIELDS"
    Private _valueSet As New MetricMeasureValueSet
#End Region

#Region "PROPERTIES"
    Friend Property ValueSet() As MetricMeasureValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MetricMeasureValueSet)
            _valueSet = value
        End Set
    End Property
#End Region

#Region "CONSTRUCTORS"
    Public Sub New(ByVal valueSet As MetricMeasureValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region "METHODS"
    Protected Overrides Function AcquireQuestion() As String
        Return Me.ValueSet.FormattedQuestion
    End Function

    Protected Overrides Function AcquireSymbol() As String
        Return Me.ValueSet.ConvertedUnit.Abbreviation
    End Function

    Protected Overrides Function AcquireAmount() As Decimal
        Return Me.ValueSet.OriginalUnit.Value
    End Function

    Protected Overrides Sub ChangeAmount(ByVal amount As Decimal)
        Me.ValueSet.OriginalUnit.Value = amount
        ' Recomputed so the question and solution match the new value.
        Me.ValueSet.CalculateSolution()
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.FormattedSolution
    End Function

    Public Overrides Function AcquireDecimalSolution() As Decimal
        Return Me.ValueSet.ConvertedUnit.Value
    End Function

    Public Overrides Function Clone() As Object
        Dim copy As MetricMeasureExercise = CType(MyBase.Clone(), MetricMeasureExercise)
        copy.ValueSet = CType(Me.ValueSet.Clone, MetricMeasureValueSet)
        Return copy
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' The set writes its value sets itself.
        If writer Is Nothing Then Return Nothing
        Return Me.ValueSet.WriteXml(writer)
    End Function
#End Region

End Class
