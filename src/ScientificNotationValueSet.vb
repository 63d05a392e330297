' Derives display strings for scientific notation from a decimal Number: CalculateSolution fills
' NumberFormatted, Coefficient and Exponent from it using the current culture. Only Number is
' persisted, as an attribute that WriteXml writes and ReadXml reads back, so CalculateSolution has
' to run again after reading.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Public Class ScientificNotationValueSet
    Implements ICloneable
    Public Property Task() As ScientificNotationTaskEnumeration
    Public Property Number() As Decimal
    Public Property NumberFormatted() As String
    Public Property Exponent() As String
    Public Property Coefficient() As String

    Public Sub CalculateSolution()
        NumberFormatted = Utilities.NumberToCurrentCultureFormat(Number)
        NumberFormatted = Utilities.RemoveTrailingDecimalZerosInString(NumberFormatted)
        ' "E15" gives one leading digit, fifteen decimals and a signed three-digit exponent, so
        ' 1234.5 becomes 1.234500000000000E+003.
        Dim numericString As String = Number.ToString("E15", Globalization.CultureInfo.CurrentCulture)
        Dim eLoc As Integer = numericString.IndexOf("E"c)
        Dim signLoc As Integer
        Dim exponentIsNegative As Boolean
        ' No plus sign means the exponent is negative. LastIndexOf skips the leading minus of a
        ' negative Number.
        If numericString.IndexOf("+"c) > 0 Then
            signLoc = numericString.IndexOf("+"c)
        Else
            signLoc = numericString.LastIndexOf("-"c)
            exponentIsNegative = True
        End If
        Dim numeric As String = numericString.Substring(0, eLoc)
        Dim exponentText As String = numericString.Substring(signLoc + 1)
        numeric = Utilities.StripTrailingDecimalZeros(numeric)
        Dim numericDecimal As Decimal = Decimal.Parse(numeric, Globalization.CultureInfo.CurrentCulture)
        Coefficient = Utilities.NumberToCurrentCultureFormat(numericDecimal)
        If exponentIsNegative Then
            ' CDec drops leading zeros, so "005" becomes "5", and the subtraction symbol is put in
            ' front.
            Exponent = My.Resources.Resources.SymbolSubtraction & CStr(CDec(exponentText))
        Else
            Exponent = CStr(CDec(exponentText))
        End If
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' The invariant culture ensures that the number is read correctly, whatever the thread culture used to write the xml.
            writer.WriteAttributeString("number", Me.Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Takes the first attribute, which WriteXml only ever writes as "number".
            iterator.Current.MoveToFirstAttribute()
            Me.Number = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Each member is a value type or an immutable string, so the copy changes independently.
        Return Me.MemberwiseClone()
    End Function
    Public Property DecimalPlaces() As Integer
End Class
