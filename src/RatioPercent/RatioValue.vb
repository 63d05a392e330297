' Holds one ratio as a Fraction together with its text as a ratio, fraction, decimal and percent,
' plus a hidden flag for each form. CalculateConversions derives all four strings from Fraction,
' so Fraction must be set first, and HideValues then chooses which form stays visible. WriteXml
' and ReadXml persist only the strings and flags, not the Fraction, so a loaded value keeps its
' text with no fraction to recompute it from.
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace RatioPercent
Public Class RatioValue

#Region "Variables"
    ''' <summary>
    ''' The only source value; every string field below is derived from it by CalculateConversions.
    ''' </summary>
    Private _fraction As Fraction
    Private _indexValue As String
    Private _ratioValue As String
    Private _percentValue As String
    Private _decimalValue As String
    Private _fractionValue As String
    Private _ratioHidden As Boolean
    Private _percentHidden As Boolean
    Private _decimalHidden As Boolean
    Private _fractionHidden As Boolean
#End Region

#Region "Properties"
    Public Property Fraction() As Fraction
        Get
            Return _fraction
        End Get
        Set(ByVal value As Fraction)
            _fraction = value
        End Set
    End Property

    Public Property IndexValue() As String
        Get
            Return _indexValue
        End Get
        Set(ByVal value As String)
            _indexValue = value
        End Set
    End Property

    Public Property ratioValue() As String
        Get
            Return _ratioValue
        End Get
        Set(ByVal value As String)
            _ratioValue = value
        End Set
    End Property

    Public Property PercentValue() As String
        Get
            Return _percentValue
        End Get
        Set(ByVal value As String)
            _percentValue = value
        End Set
    End Property

    Public Property DecimalValue() As String
        Get
            Return _decimalValue
        End Get
        Set(ByVal value As String)
            _decimalValue = value
        End Set
    End Property
    Public Property FractionValue() As String
        Get
            Return _fractionValue
        End Get
        Set(ByVal value As String)
            _fractionValue = value
        End Set
    End Property

    Public Property RatioHidden() As Boolean
        Get
            Return _ratioHidden
        End Get
        Set(ByVal value As Boolean)
            _ratioHidden = value
        End Set
    End Property

    Public Property PercentHidden() As Boolean
        Get
            Return _percentHidden
        End Get
        Set(ByVal value As Boolean)
            _percentHidden = value
        End Set
    End Property

    Public Property DecimalHidden() As Boolean
        Get
            Return _decimalHidden
        End Get
        Set(ByVal value As Boolean)
            _decimalHidden = value
        End Set
    End Property

    Public Property FractionHidden() As Boolean
        Get
            Return _fractionHidden
        End Get
        Set(ByVal value As Boolean)
            _fractionHidden = value
        End Set
    End Property
#End Region

#Region "Procedures"
    ''' <summary>
    ''' In part-to-whole mode the denominator is the sum of both ratio terms, so ratio 2:3 gives
    ''' fraction 2/5, decimal 0.4 and percent 40%. In the other mode 2:3 gives fraction 2/3, decimal
    ''' 0.667 and percent 66.7%. The ratio text is numerator:denominator in both modes.
    ''' </summary>
    Public Sub CalculateConversions(ByVal index As Integer, ByVal ratioAs As RatioConversionsRatioAsEnumeration)
        Dim percentAsDecimal As Decimal
        Dim decimalResult As Decimal
        Dim percentRounded As Decimal
        Dim integerValue As Integer

        ' The index label is the lowercased letter from Utilities.GetLetterForNumber followed by a
        ' period.
        IndexValue = Utilities.GetLetterForNumber(index).ToLower(CultureInfo.CurrentCulture) & "."
        If ratioAs = RatioConversionsRatioAsEnumeration.PartToWhole Then
            FractionValue = Fraction.Numerator.ToString & "/" & (Fraction.Denominator + Fraction.Numerator).ToString
            decimalResult = Fraction.Numerator / (Fraction.Denominator + Fraction.Numerator)
        Else
            FractionValue = Fraction.Numerator.ToString & "/" & Fraction.Denominator.ToString
            decimalResult = Fraction.Numerator / Fraction.Denominator
        End If
        ratioValue = (Fraction.Numerator).ToString & ":" & Fraction.Denominator.ToString
        ' The decimal is rounded to three places, and the percent is built from that rounded value
        ' so the two agree: 0.667 becomes 66.700.
        DecimalValue = CStr(Decimal.Round(decimalResult, 3))
        percentAsDecimal = Decimal.Multiply(Decimal.Round(decimalResult, 3), 100)
        ' Decimal.ToInt32 truncates toward zero, so 66.700 gives 66, and the difference computed
        ' below is 0.7.
        integerValue = Decimal.ToInt32(percentAsDecimal)
        ' A nonzero fractional part means a fractional percent: 33.3 - 33 = 0.3 prints "33.3%". A
        ' whole percent prints through the integer, so 60.0 shows as "60%" without a trailing
        ' ".0".
        percentRounded = Decimal.Subtract(percentAsDecimal, integerValue)
        If percentRounded > 0 Then
            ' Rounds to one place for display, so 66.700 prints as "66.7" before the percent
            ' symbol.
            PercentValue = Decimal.Round(percentAsDecimal, 1).ToString & My.Resources.Resources.SymbolPercent
        Else
            PercentValue = CStr(integerValue) & My.Resources.Resources.SymbolPercent
        End If
    End Sub

    ''' <summary>
    ''' Hides all four forms, then reveals only the requested one; Mixed picks one at random for
    ''' each value, and each result from 0 through 3 reveals a different form.
    ''' </summary>
    Public Sub HideValues(ByVal displayedValues As RatioConversionsDisplayedValuesEnumeration)
        Dim random As Integer

        PercentHidden = True
        DecimalHidden = True
        FractionHidden = True
        RatioHidden = True
        Select Case displayedValues
            Case RatioConversionsDisplayedValuesEnumeration.Percent
                PercentHidden = False
            Case RatioConversionsDisplayedValuesEnumeration.Decimals
                DecimalHidden = False
            Case RatioConversionsDisplayedValuesEnumeration.Fraction
                FractionHidden = False
            Case RatioConversionsDisplayedValuesEnumeration.Ratio
                RatioHidden = False
            Case RatioConversionsDisplayedValuesEnumeration.Mixed
                random = Utilities.GetRandomInteger(0, 4)
                Select Case random
                    Case 0
                        PercentHidden = False
                    Case 1
                        DecimalHidden = False
                    Case 2
                        FractionHidden = False
                    Case 3
                        RatioHidden = False
                End Select
        End Select
    End Sub

#End Region

#Region "AttributeReading/Writing Procedures"

    ''' <summary>
    ''' Attributes are written in a fixed order that ReadXml reads back by position; a Nothing
    ''' writer is returned unchanged with nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("ratioValues")
            writer.WriteAttributeString("decimalHidden", CStr(_decimalHidden))
            writer.WriteAttributeString("decimalValue", _decimalValue)
            writer.WriteAttributeString("fractionHidden", CStr(_fractionHidden))
            writer.WriteAttributeString("fractionValue", _fractionValue)
            writer.WriteAttributeString("indexValue", _indexValue)
            writer.WriteAttributeString("percentHidden", CStr(_percentHidden))
            writer.WriteAttributeString("percentValue", _percentValue)
            writer.WriteAttributeString("ratioHidden", CStr(_ratioHidden))
            writer.WriteAttributeString("ratioValue", _ratioValue)

            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' The iterator's Current must already be on a ratioValues element. Attributes are read by
    ''' position, not by name, so they must appear in the order WriteXml writes them, and CBool
    ''' parses the "True" or "False" text that CStr produced.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            _decimalHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _decimalValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _fractionHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _fractionValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _indexValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _percentHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _percentValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _ratioHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _ratioValue = iterator.Current.Value
        End If
    End Sub
#End Region

End Class
End Namespace
