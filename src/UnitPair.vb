Imports ZallaLor.MathResourceStudio5.Enumerations

''' <summary>
''' The unit a US measure exercise starts in, the unit it converts to and whether that goes from
''' a smaller to a larger unit or the other way.
''' </summary>
Public Class UnitPair

    Private _originalUnit As New MeasuresUnit
    Public Property OriginalUnit() As MeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Private _convertedUnit As New MeasuresUnit
    Public Property ConvertedUnit() As MeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _convertedUnit = value
        End Set
    End Property

    Private _conversionDirection As USMeasureConversionDirectionEnumeration
    Public Property ConversionDirection() As USMeasureConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(ByVal value As USMeasureConversionDirectionEnumeration)
            _conversionDirection = value
        End Set
    End Property

End Class
