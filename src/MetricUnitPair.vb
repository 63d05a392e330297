''' <summary>
''' The unit a metric exercise starts in and the unit it converts to.
''' </summary>
Public Class MetricUnitPair

    Private _originalUnit As New MetricMeasuresUnit
    Public Property OriginalUnit() As MetricMeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Private _convertedUnit As New MetricMeasuresUnit
    Public Property ConvertedUnit() As MetricMeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _convertedUnit = value
        End Set
    End Property

End Class
