Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.WordProblems

Namespace Money

''' <summary>
''' One shopping problem. Callers set ProblemIndex, ProblemName (for the problem kinds that name a
''' shopper), SalesTaxRate, DiscountRate and the items, then call CalculateSolution to fill
''' ProblemText and ProblemSolution.
''' </summary>
Public Class ShoppingProblemsValueSet
    Implements ICloneable

#Region "Properties"

    Private _problemIndex As Integer = 1000
    ''' <summary>
    ''' The problem kind, 1000 to 1013, as listed by ShoppingUtilities.GetProblemValue: 1000-1002
    ''' total cost, 1003-1004 change, 1005-1007 with sales tax, 1008-1010 with a discount and
    ''' 1011-1013 with a discount and sales tax.
    ''' </summary>
    Public Property ProblemIndex() As Integer
        Get
            Return _problemIndex
        End Get
        Set(ByVal value As Integer)
            _problemIndex = value
        End Set
    End Property

    Private _problemName As ProblemName
    ''' <summary>
    ''' The shopper. Kinds 1000, 1005, 1008 and 1011 name no shopper and leave it Nothing.
    ''' </summary>
    Public Property ProblemName() As ProblemName
        Get
            Return _problemName
        End Get
        Set(ByVal value As ProblemName)
            _problemName = value
        End Set
    End Property

    Private _salesTaxRate As Decimal
    ''' <summary>
    ''' A percentage: 5 means 5%.
    ''' </summary>
    Public Property SalesTaxRate() As Decimal
        Get
            Return _salesTaxRate
        End Get
        Set(ByVal value As Decimal)
            _salesTaxRate = value
        End Set
    End Property

    Private _discountRate As Decimal
    ''' <summary>
    ''' A percentage: 10 means 10% off.
    ''' </summary>
    Public Property DiscountRate() As Decimal
        Get
            Return _discountRate
        End Get
        Set(ByVal value As Decimal)
            _discountRate = value
        End Set
    End Property

    Private _items As New TCollection(Of ShoppingItem)
    ''' <summary>
    ''' The items bought, each with its quantity and unit price.
    ''' </summary>
    Public ReadOnly Property Items() As TCollection(Of ShoppingItem)
        Get
            Return _items
        End Get
    End Property

    Private _problemTemplate As String = String.Empty
    ''' <summary>
    ''' The text of a problem template from the templates editor, with its tags; empty for the
    ''' problem kinds of ProblemIndex.
    ''' </summary>
    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal value As String)
            _problemTemplate = value
        End Set
    End Property

    Private _solveFor As Integer
    ''' <summary>
    ''' What the template asks for, a ShoppingProblemTemplate.SolveForType.
    ''' </summary>
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property

    Private _amountPaid As Decimal
    ''' <summary>
    ''' The money handed over in a change problem. Set by CalculateSolution.
    ''' </summary>
    Public Property AmountPaid() As Decimal
        Get
            Return _amountPaid
        End Get
        Set(ByVal value As Decimal)
            _amountPaid = value
        End Set
    End Property

    Private _problemText As String = String.Empty
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property

    Private _problemSolution As String = String.Empty
    ''' <summary>
    ''' The answer as currency text, such as "$7.35".
    ''' </summary>
    Public Property ProblemSolution() As String
        Get
            Return _problemSolution
        End Get
        Set(ByVal value As String)
            _problemSolution = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub AddItems(ByVal items As TCollection(Of ShoppingItem))
        If items Is Nothing Then Exit Sub
        For Each item As ShoppingItem In items
            Me.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Builds the problem text and its answer from the items. The total is the sum of unit price
    ''' times quantity. Change is the amount paid (the next multiple of 5 or 10 above the total)
    ''' minus the total. Sales tax and the discount are percentages of the total, each rounded to
    ''' cents; with both, the discount comes off first and the tax is taken on what is left.
    ''' Example: 3.50 + 2 x 1.25 = 6.00; with 10% off and 5% tax, 6.00 - 0.60 = 5.40, plus 0.27
    ''' tax gives $5.67.
    ''' </summary>
    Public Sub CalculateSolution()
        ' A template names an item for each <si> tag; where fewer items were picked (fewer are
        ' active), the picked items are named again in turn and counted again in the total.
        Dim picked As Integer = Items.Count
        For i As Integer = picked To Regex.Matches(ProblemTemplate, "<si>").Count - 1
            If picked <> 0 Then Items.Add(Items(i Mod picked))
        Next
        Dim total As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Items)
        Dim answer As Decimal = total

        Dim itemsText As String = ShoppingUtilities.GetItemsString(Items)
        Dim shopperName As String = "Someone"
        Dim pronoun As String = "they"
        If ProblemName IsNot Nothing Then
            shopperName = ProblemName.Name
            If Not String.IsNullOrEmpty(ProblemName.SubjectivePronoun) Then pronoun = ProblemName.SubjectivePronoun
        End If
        Dim tax As String = ShoppingUtilities.ToPercentString(SalesTaxRate)
        Dim discount As String = ShoppingUtilities.ToPercentString(DiscountRate)
        Dim paid As String = String.Empty

        Select Case ProblemIndex
            Case 1003, 1004
                AmountPaid = ShoppingUtilities.CalculateAmountPaid(total)
                paid = ShoppingUtilities.ToCurrencyString(AmountPaid)
                answer = ShoppingUtilities.CalculateChange(total, AmountPaid)
            Case 1005 To 1007
                answer = total + ShoppingUtilities.CalculateSalesTax(SalesTaxRate, total)
            Case 1008 To 1010
                answer = total - ShoppingUtilities.CalculateDiscount(DiscountRate, total)
            Case 1011 To 1013
                Dim discounted As Decimal = total - ShoppingUtilities.CalculateDiscount(DiscountRate, total)
                answer = discounted + ShoppingUtilities.CalculateSalesTax(SalesTaxRate, discounted)
        End Select

        Select Case ProblemIndex
            Case 1001
                ProblemText = "If " & shopperName & " wanted to buy " & itemsText & ", how much would it cost?"
            Case 1002
                ProblemText = shopperName & " wants to purchase " & itemsText & ". How much will it cost?"
            Case 1003
                ProblemText = "If " & shopperName & " buys " & itemsText & " and pays with " & paid & ", how much change will " & pronoun & " get?"
            Case 1004
                ProblemText = shopperName & " purchases " & itemsText & " and pays with " & paid & ". How much change will " & pronoun & " get?"
            Case 1005
                ProblemText = "What is the total cost of " & itemsText & " with " & tax & " sales tax?"
            Case 1006
                ProblemText = "If " & shopperName & " wanted to buy " & itemsText & ", how much would it cost with " & tax & " sales tax?"
            Case 1007
                ProblemText = shopperName & " purchases " & itemsText & ". How much will it cost with " & tax & " sales tax?"
            Case 1008
                ProblemText = "What is the total cost of " & itemsText & " with " & discount & " off?"
            Case 1009
                ProblemText = "If " & shopperName & " wanted to buy " & itemsText & ", how much would it cost with " & discount & " off?"
            Case 1010
                ProblemText = shopperName & " purchases " & itemsText & ". How much will it cost with " & discount & " off?"
            Case 1011
                ProblemText = "What is the total cost of " & itemsText & " with " & discount & " off and " & tax & " sales tax?"
            Case 1012
                ProblemText = "If " & shopperName & " wanted to buy " & itemsText & ", how much would it cost with " & discount & " off and " & tax & " sales tax?"
            Case 1013
                ProblemText = shopperName & " purchases " & itemsText & ". How much will it cost with " & discount & " off and " & tax & " sales tax?"
            Case Else
                ProblemText = "What is the total cost of " & itemsText & "?"
        End Select

        If ProblemTemplate <> String.Empty Then
            ' Each <si> tag takes the next item, and the name tags the shopper.
            ProblemText = ProblemTemplate
            For Each item As ShoppingItem In Items
                ProblemText = New Regex("<si>").Replace(ProblemText, item.ItemString, 1)
            Next
            ProblemText = StringUtilities.CapitalizeText(Regex.Replace(ProblemText, "<n[mf]?>", shopperName))
            Select Case SolveFor
                Case ShoppingProblemTemplate.SolveForType.TotalCost
                    answer = total
            End Select
        End If

        ProblemSolution = ShoppingUtilities.ToCurrencyString(answer)
    End Sub

#End Region

#Region "XML Serialization Interface"

    ''' <summary>
    ''' Only the kind, the rates, the finished text and the solution are written; an opened
    ''' worksheet shows them as saved.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemIndex", ProblemIndex.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("salesTaxRate", SalesTaxRate.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("discountRate", DiscountRate.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("problemSolution", ProblemSolution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator lists the children of a valueSet element; its Current is that element, whose
    ''' attributes are read by name.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim navigator As XPathNavigator = iterator.Current
        Dim text As String

        text = navigator.GetAttribute("problemIndex", String.Empty)
        If text <> String.Empty Then ProblemIndex = MyMath.Utilities.IntegerStringToInvariantInteger(text)
        text = navigator.GetAttribute("salesTaxRate", String.Empty)
        If text <> String.Empty Then SalesTaxRate = MyMath.Utilities.DecimalStringToInvariantDecimal(text)
        text = navigator.GetAttribute("discountRate", String.Empty)
        If text <> String.Empty Then DiscountRate = MyMath.Utilities.DecimalStringToInvariantDecimal(text)
        ProblemText = navigator.GetAttribute("problemText", String.Empty)
        ProblemSolution = navigator.GetAttribute("problemSolution", String.Empty)
    End Sub

#End Region

#Region "ICloneable Interface"

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As ShoppingProblemsValueSet = CType(MemberwiseClone(), ShoppingProblemsValueSet)
        copy._items = CType(_items.Clone(), TCollection(Of ShoppingItem))
        If _problemName IsNot Nothing Then copy._problemName = CType(_problemName.Clone(), ProblemName)
        Return copy
    End Function

#End Region

End Class
End Namespace
