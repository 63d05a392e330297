' Holds the data for one percent/decimal exercise: a Percent fraction, the decimal derived from
' it, the direction flag and a rounding limit. CalculateSolution derives DecimalValue from
' Percent, and the formatting functions return whichever side is the answer. WriteXml and ReadXml
' store it as a valueSet element, and ReadXml depends on the attribute order that WriteXml
' produces.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities

Public Class PercentDecimalsValueSet
    Implements ICloneable

#Region "Declarations"
    Public Property DecimalValue As Decimal
    Public Property Percent As Fraction
    Public Property PercentToDecimal As Boolean
    Public Property MaxDecimalPlaces As Integer

#End Region

#Region "Solutions"
    Public Sub CalculateSolution()
        ' Divides the percent by 100, so a Percent whose ToDecimal is 12.5 gives 0.125. It has to
        ' run again whenever Percent changes.
        DecimalValue = Percent.ToDecimal * 0.01
    End Sub

    ''' <summary>
    ''' Gives the answer text: the rounded decimal when PercentToDecimal is set, otherwise the
    ''' Percent's text followed by "%".
    ''' </summary>
    Public Function AcquireFormattedSolution() As String
        Dim maxDecimalPlacesPercent As Integer = MaxDecimalPlaces + 2
        If PercentToDecimal Then
            Return AcquireDecimalSolution()
        Else
            Return Percent.ToString & "%"
        End If
    End Function

    Public Function AcquireDecimalSolution() As String
        ' Decimal.Round without a mode rounds halves to even, so with MaxDecimalPlaces 2 the value
        ' 0.125 becomes 0.12 and 0.135 becomes 0.14.
        Return NumberToCurrentCultureFormat(Decimal.Round(DecimalValue, MaxDecimalPlaces))
    End Function
#End Region

#Region "XML"
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Writes the attributes in the order percentToDecimal, decimalValue, maxDecimalPlaces,
            ' followed by the Percent's child element; ReadXml reads them by position, so the two
            ' must stay in the same order.
            writer.WriteAttributeString("percentToDecimal", PercentToDecimal)
            writer.WriteAttributeString("decimalValue", DecimalValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("maxDecimalPlaces", MaxDecimalPlaces)
            writer = Percent.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the three attributes positionally and converts them implicitly from strings to
    ''' Boolean, Decimal and Integer.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()

            PercentToDecimal = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()

            DecimalValue = DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()

            MaxDecimalPlaces = iterator.Current.Value

            ' Goes back to the element so its children can be selected; the first child element is
            ' read as the Percent, its first three attributes taken as numerator, denominator and
            ' cardinal number.
            iterator.Current.MoveToParent()
            Dim iteratorChild As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

            iteratorChild.MoveNext()
            iteratorChild.Current.MoveToFirstAttribute()
            Dim numerator As Integer = IntegerStringToInvariantInteger(iteratorChild.Current.Value)
            iteratorChild.Current.MoveToNextAttribute()
            Dim denominator As Integer = IntegerStringToInvariantInteger(iteratorChild.Current.Value)
            iteratorChild.Current.MoveToNextAttribute()
            Dim cardinalNumber As Integer = IntegerStringToInvariantInteger(iteratorChild.Current.Value)
            ' The Fraction constructor takes denominator, cardinal number and numerator, in that
            ' order.
            Percent = New Fraction(denominator, cardinalNumber, numerator)
        End If
    End Sub
#End Region

#Region "Clone"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Shallow copy, so the original and the clone share the same Percent object.
        Return MemberwiseClone()
    End Function
#End Region

End Class
