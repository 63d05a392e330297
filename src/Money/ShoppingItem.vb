' Models a shopping item with singular and plural names, a price range, a chosen unit price and an
' active flag. SetUnitPrice draws a random price from the range, rounded down to a step, and
' SetQuantity builds a phrase such as an article plus the singular name. WriteXml writes the item
' as one element with attributes, and ReadXml reads those attributes back by position, so both
' must keep the same attribute order.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Money
    Public Class ShoppingItem
        Implements ICloneable

#Region "Properties"
        Public Property Singular As String
        Public Property Plural As String
        Public Property LowPrice As Decimal
        Public Property HighPrice As Decimal
        Public Property UnitPrice As Decimal
        Public Property Active As Boolean

        Public Property Quantity As Integer
        Public Property ItemString As String
#End Region 'Properties

#Region "Methods"
        Public Sub SetUnitPrice(ByVal roundTo As String)
            ' Works in whole cents; for example, roundTo "0.25" gives a factor of 25.
            Dim factor As Integer = Convert.ToInt32(Decimal.Parse(roundTo, NumberStyles.Any, CultureInfo.InvariantCulture) * 100)
            Dim lowPriceInt As Integer = Convert.ToInt32(LowPrice * 100)
            Dim highPriceInt As Integer = Convert.ToInt32(HighPrice * 100)
            ' Clamps the low bound to the high bound when low exceeds high by more than one cent,
            ' so the random range is never inverted.
            If lowPriceInt > highPriceInt + 1 Then lowPriceInt = highPriceInt

            ' Passes high plus one cent as the upper bound to the random draw.
            Dim testValue As Integer = MyMath.Utilities.GetRandomInteger(lowPriceInt, highPriceInt + 1)
            ' Integer division truncates, so the price rounds down to a multiple of factor. For
            ' example, with a factor of 25, a draw of 137 gives 5, then 125, which becomes 1.25.
            Dim nearint As Integer = testValue \ factor
            testValue = factor * nearint
            UnitPrice = CDec(testValue * 0.01)
        End Sub

        Public Sub SetQuantity(ByVal quantity As Integer)
            Me.Quantity = quantity
            ' Only a quantity of exactly 1 uses the article and singular name. Every other value,
            ' including 0, uses number words and the plural name.
            If quantity = 1 Then
                Me.ItemString = ShoppingUtilities.GetArticle(Singular) & " " & Singular

            Else
                Me.ItemString = ShoppingUtilities.NumberToWords(quantity) & " " & Plural
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Makes a shallow copy; the string members are shared, but strings are immutable.
            Return Me.MemberwiseClone()
        End Function

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Return writer
            End If
            ' The attribute order here must match the positional reads in ReadXml.
            writer.WriteStartElement("shoppingItem")
            writer.WriteAttributeString("singular", Singular)
            writer.WriteAttributeString("plural", Plural)
            writer.WriteAttributeString("lowRange", LowPrice.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("highRange", HighPrice.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("unitPrice", UnitPrice.ToString(CultureInfo.InvariantCulture))
            ' CStr writes "True" or "False", which CBool in ReadXml reads back.
            writer.WriteAttributeString("active", CStr(Active))
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Expects iterator.Current to be on a shoppingItem element. The navigator is left on the
        ''' last attribute it reads.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If
            iterator.Current.MoveToFirstAttribute()
            Singular = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Plural = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Try
                ' If a price fails to parse, it gets a default: LowPrice becomes 1, and HighPrice
                ' and UnitPrice become 5. Other exception types are not caught.
                LowPrice = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            Catch ex As ArgumentNullException
                LowPrice = Decimal.One
            Catch ex As OverflowException
                LowPrice = Decimal.One
            Catch ex As FormatException
                LowPrice = Decimal.One
            Catch ex As ArgumentException
                LowPrice = Decimal.One
            End Try
            iterator.Current.MoveToNextAttribute()
            Try
                HighPrice = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            Catch ex As ArgumentNullException
                HighPrice = New Decimal(5)
            Catch ex As OverflowException
                HighPrice = New Decimal(5)
            Catch ex As FormatException
                HighPrice = New Decimal(5)
            Catch ex As ArgumentException
                HighPrice = New Decimal(5)
            End Try
            iterator.Current.MoveToNextAttribute()
            Try
                UnitPrice = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            Catch ex As ArgumentNullException
                UnitPrice = New Decimal(5)
            Catch ex As OverflowException
                UnitPrice = New Decimal(5)
            Catch ex As FormatException
                UnitPrice = New Decimal(5)
            Catch ex As ArgumentException
                UnitPrice = New Decimal(5)
            End Try
            iterator.Current.MoveToNextAttribute()
            ' CBool is not guarded, so text that is not a Boolean raises an exception.
            Me.Active = CBool(iterator.Current.Value)
        End Sub
#End Region 'Methods

    End Class
End Namespace
