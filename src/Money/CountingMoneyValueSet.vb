Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Money
''' <summary>
''' Holds the units of one exercise, their formatted total and the settings that choose the format.
''' </summary>
Public Class CountingMoneyValueSet
    Implements System.ICloneable

#Region "Constructors"
    ''' <summary>
    ''' Creates an instance of this class.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets the moneyUnits of the value set.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MoneyUnits() As TCollection(Of MoneyUnit) = New TCollection(Of MoneyUnit)

    ''' <summary>
    ''' Holds the solution.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Solution() As String

    ''' <summary>
    ''' Holds the answer setting.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AnswerCents() As Boolean

    ''' <summary>
    ''' Holds the extended currency type.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Currency() As CountingMoneyCurrencyEnumeration

#End Region

#Region "Methods"

#Region "Solution"
    ''' <summary>
    ''' Calculates the solution.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CalculateSolution()
        ' Solution is a stored string, so call this again after the units or settings change.
        Dim tTotalValue As Decimal
        tTotalValue = CountingMoneyValueSet.CalculateTotalValue(Me.MoneyUnits)

        'if asking in cents
        If Me.AnswerCents Then
            ' The total in cents with group separators. In en-US, 12.50 gives "1,250" followed by
            ' the cent symbol.
            Me.Solution = (tTotalValue * 100).ToString("n0", CultureInfo.CurrentCulture) & My.Resources.SymbolCurrencyCent
        Else
            ' A currency not listed below leaves Solution unchanged.
            Select Case Me.Currency
                Case CountingMoneyCurrencyEnumeration.Generic, _
                    CountingMoneyCurrencyEnumeration.NewZealand, _
                    CountingMoneyCurrencyEnumeration.UnitedStates, _
                    CountingMoneyCurrencyEnumeration.Australian, _
                    CountingMoneyCurrencyEnumeration.Canadian
                    ' For example, 1.5 gives "1.50" after the dollar symbol. Separators follow the
                    ' current culture, and the symbol comes from resources.
                    Me.Solution = My.Resources.SymbolCurrencyDollar & tTotalValue.ToString("N2", CultureInfo.CurrentCulture)
                Case CountingMoneyCurrencyEnumeration.GreatBritain
                    Me.Solution = My.Resources.SymbolCurrencyPound & tTotalValue.ToString("N2", CultureInfo.CurrentCulture)
                Case CountingMoneyCurrencyEnumeration.European
                    ' The euro symbol follows the amount instead of preceding it.
                    Me.Solution = tTotalValue.ToString("N2", CultureInfo.CurrentCulture) & My.Resources.SymbolCurrencyEuro
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Calculates the total value of the moneyUnits.
    ''' </summary>
    ''' <param name="units"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CalculateTotalValue(ByVal units As TCollection(Of MoneyUnit)) As Decimal
        ' An empty collection totals 0.
        Dim tTotal As Decimal

        For Each unit As MoneyUnit In units
            tTotal += unit.Value
        Next

        Return tTotal
    End Function

#End Region

#Region "Equality"
    ''' <summary>
    ''' Returns True if this instance and the target are equal, false otherwise.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''  Compares the values of the objects.
    ''' </remarks>
    Public Function IsEqual(ByVal target As CountingMoneyValueSet) As Boolean
        'must have same objects
        If target.MoneyUnits.Count <> Me.MoneyUnits.Count Then
            Return False
        End If

        'ensure each unit is equal
        For i As Integer = 0 To target.MoneyUnits.Count - 1
            ' Units compare by position and Value only. The same coins in another order are not
            ' equal.
            If target.MoneyUnits(i).Value <> Me.MoneyUnits(i).Value Then
                Return False
            End If
        Next

        Return True
    End Function
#End Region

#Region "IO"
    ''' <summary>
    ''' Writes the object to an Xml stream.
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <remarks>The object assumes the writer has opened all main elements</remarks>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' ReadXml reads the solution back as the first attribute, so it must stay first.
            writer.WriteAttributeString("solution", Me.Solution)

            ' ReadXml searches for this element under the same namespace.
            writer.WriteStartElement("units", "http://www.zallalor.com")
            For Each item As MoneyUnit In Me.MoneyUnits
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads the object from an Xml stream.
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            'attributes
            iterator.Current.MoveToFirstAttribute()
            Me.Solution = iterator.Current.Value
            ' Returns to the element so the search below starts from valueSet.
            iterator.Current.MoveToParent()

            'children
            Dim iUnits, iUnit As XPathNodeIterator
            ' Only the first "units" element found is read.
            iUnits = iterator.Current.SelectDescendants("units", "http://www.zallalor.com", True)
            If iUnits.Count > 0 Then
                iUnits.MoveNext()
                iUnit = iUnits.Current.SelectChildren(XPathNodeType.Element)
                If iUnit.Count > 0 Then
                    Dim nMoneyUnit As MoneyUnit
                    Do While iUnit.MoveNext()
                        'read setup
                        nMoneyUnit = New MoneyUnit()
                        nMoneyUnit.ReadXml(iUnit.Current.SelectChildren(XPathNodeType.Element))

                        'add
                        Me.MoneyUnits.Add(nMoneyUnit)
                    Loop
                End If
            End If
        End If
    End Sub

#End Region

#Region "Clone"
    ''' <summary>
    ''' Performs a deep clone of the object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedItem As CountingMoneyValueSet

        'do shallow clone
        clonedItem = MyBase.MemberwiseClone()

        'deep clone
        clonedItem._moneyUnits = Me.MoneyUnits.Clone()

        Return clonedItem
    End Function
#End Region

#End Region

End Class
End Namespace
