''' <summary>
''' One US measure conversion row: question ("29 in"), equals sign and answer line. The answer
''' carries its own units ("2 ft 5 in") and is drawn on the key only; the student sheet shows the
''' symbol of the unit converted to at the end of the line instead. Its text comes from the
''' shared value set.
''' </summary>
Public Class USMeasureExercise
    Inherits MeasureConversionExercise

#Region "PRIVATE FIELDS"
    Private _valueSet As New USMeasureValueSet
#End Region

#Region "PROPERTIES"
    Friend Property ValueSet() As USMeasureValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As USMeasureValueSet)
            _valueSet = value
        End Set
    End Property
#End Region

#Region "CONSTRUCTORS"
    Public Sub New(ByVal valueSet As USMeasureValueSet)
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
        Dim copy As USMeasureExercise = CType(MyBase.Clone(), USMeasureExercise)
        copy.ValueSet = CType(Me.ValueSet.Clone, USMeasureValueSet)
        Return copy
    End Function

    ''' <summary>
    ''' The answer appears only on the key, and the target symbol only on the student sheet.
    ''' </summary>
    Protected Overrides Function IsDrawn(ByVal key As String, ByVal drawKey As Boolean) As Boolean
        Select Case key
            Case "answer"
                Return drawKey
            Case "symbol"
                Return Not drawKey
            Case Else
                Return True
        End Select
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' The set writes its value sets itself.
        If writer Is Nothing Then Return Nothing
        Return Me.ValueSet.WriteXml(writer)
    End Function
#End Region

End Class
