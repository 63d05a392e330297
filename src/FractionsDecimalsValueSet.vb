''' <summary>
''' Holds the data for one fraction-decimal exercise: the fraction, its decimal value, and whether
''' the decimal or the fraction is the answer. CalculateSolution derives the decimal from the
''' fraction, and AcquireFormattedSolution turns the answer side into text. WriteXml and ReadXml
''' round-trip all three values through a valueSet element, and ReadXml depends on the attribute
''' order that WriteXml produces.
''' </summary>
Public Class FractionsDecimalsValueSet
    Implements ICloneable

#Region " Constructors "

    Public Sub New()
    End Sub

#End Region

#Region " Properties "

    Public Property DecimalValue As Decimal
    Public Property Fraction As Fractions.Fraction
    Public Property FractionToDecimal As Boolean

#End Region

#Region " Public Methods "

    Public Sub CalculateSolution()
        ' Fraction must be set first; if Fraction is Nothing, this throws a
        ' NullReferenceException.
        DecimalValue = Fraction.ToDecimal()
    End Sub

    Public Function AcquireFormattedSolution() As String
        If FractionToDecimal = True Then
            ' Uses the same rounding and culture formatting as the exercise's decimal label, so
            ' the answer text matches what is drawn; for example, 1/3 gives 0.333.
            Return MyMath.Utilities.NumberToCurrentCultureFormat(Decimal.Round(DecimalValue, 3))
        End If

        Return Fraction.ToString
    End Function

    ''' <summary>
    ''' Writes its content into an XmlTextWriter.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter into which the <see cref="FractionsDecimalsValueSet">FractionsDecimalsValueSet</see> should write.</param>
    ''' <returns>The XmlTextWriter containing the XmlSchema of the <see cref="FractionsDecimalsValueSet">FractionsDecimalsValueSet</see>.</returns>
    Public Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("fractionToDecimal", CStr(FractionToDecimal))
            ' Invariant culture keeps the decimal separator fixed whatever the machine settings,
            ' matching the invariant parse in ReadXml.
            writer.WriteAttributeString("decimalValue", DecimalValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer = Fraction.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the content of an XmlTextWriter and populates it's own values.
    ''' </summary>
    ''' <param name="iterator">An XPathIterator that points to the Base Element of the <see cref="FractionsDecimalsValueSet">FractionsDecimalsValueSet</see> that will be read.</param>
    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            ' Reads attributes by position, so they must stay in WriteXml's order:
            ' fractionToDecimal, then decimalValue. CBool parses the "True" or "False" text that
            ' CStr produced.
            iterator.Current.MoveToFirstAttribute()
            FractionToDecimal = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            DecimalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            ' Returns from the attribute to the valueSet element before selecting its children.
            iterator.Current.MoveToParent()
            Dim subIterator As Xml.XPath.XPathNodeIterator
            subIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' Only the first child element is read as the fraction, with its first three
            ' attributes taken as cardinal number, numerator and denominator, in that order.
            subIterator.MoveNext()
            subIterator.Current.MoveToFirstAttribute()

            Dim denominator As Integer
            Dim numerator As Integer

            Dim cardinalNumber As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(subIterator.Current.Value)
            subIterator.Current.MoveToNextAttribute()

            numerator = MyMath.Utilities.IntegerStringToInvariantInteger(subIterator.Current.Value)
            subIterator.Current.MoveToNextAttribute()

            denominator = MyMath.Utilities.IntegerStringToInvariantInteger(subIterator.Current.Value)
            Fraction = New Fractions.Fraction(numerator, denominator, cardinalNumber)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObject As FractionsDecimalsValueSet
        newObject = DirectCast(MemberwiseClone(), FractionsDecimalsValueSet)
        ' MemberwiseClone already copies the Boolean and Decimal values, so only the fraction gets
        ' its own copy; edits to the clone's fraction then leave this one unchanged.
        newObject.Fraction = DirectCast(Fraction.Clone(), Fractions.Fraction)
        Return newObject
    End Function

#End Region

End Class
