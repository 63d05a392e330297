Imports System.Text
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.WordProblems
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Globalization

Namespace Money 

    ''' <summary>
    ''' Module members are shared, so ProblemNames is one collection for the whole application.
    ''' ReadOnly fixes only the reference, so its contents can still be changed.
    ''' </summary>
    Friend Module ShoppingUtilities

#Region "Fields"

        ' Problem names used for shopping templates:
        Public ReadOnly Property ProblemNames() As New TCollection(Of ProblemName)

#End Region


#Region "Methods"

        ''' <summary>
        ''' Get the word problem defaults templates used for shopping.
        ''' </summary>
        ''' <returns></returns>
        function GetDefaultTemplates() as TCollection(Of ShoppingProblemTemplate)


            Dim templates As New TCollection(Of ShoppingProblemTemplate)


            Dim t As New ShoppingProblemTemplate
            ' This is the only default template. Its three <si> tags are not among those
            ' GetProblemText replaces.
            t.Text = "What is the total cost of <si>, <si>, and <si>?"
            t.Active = True
            t.SolveFor = ShoppingProblemTemplate.SolveForType.TotalCost
            templates.Add(t)

            ' return collection
            return CType(templates.Clone, TCollection(Of ShoppingProblemTemplate))
        End Function


        ''' <summary>
        ''' Get shopping template for Safety Problems.
        ''' </summary>
        ''' <returns></returns>
        Function GetSafetyProblemTemplate() As ShoppingProblemTemplate

            ' The <nm>, <hr> and <hw> tags here are among those GetProblemText fills.
            Dim t As New ShoppingProblemTemplate
            t.Text = "How much will <nm> earn if he earns <hr> and works <hw>?"
            t.Active = True
            t.SolveFor = ShoppingProblemTemplate.SolveForType.TotalCost
            Return CType(t.Clone, ShoppingProblemTemplate)

        End Function
        ''' <summary>
        ''' Get the text for the current Shopping problem.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        Public Function GetProblemText(
           grossPay As String,
           netPay As String,
           hourlyRate As String,
           hoursWorked As String,
           deductionsPercent As String,
           deductions As String,
           template As String) As String


            Dim problemText As String = String.Empty
            problemText = template

            ' The tags contain no regex metacharacters, so each pattern matches its tag literally.
            ' "<d>" cannot match inside "<dp>" because of the closing bracket, so the order of
            ' those two replacements does not matter. A Nothing template or value makes
            ' Regex.Replace throw ArgumentNullException.
            problemText = Regex.Replace(problemText, "<gp>", grossPay)
            problemText = Regex.Replace(problemText, "<np>", netPay)
            problemText = Regex.Replace(problemText, "<hr>", hourlyRate)
            problemText = Regex.Replace(problemText, "<hw>", hoursWorked)
            problemText = Regex.Replace(problemText, "<dp>", deductionsPercent)
            problemText = Regex.Replace(problemText, "<d>", deductions)

            ' The male and female name tags are always filled with fixed names, never with a
            ' parameter.
            problemText = Regex.Replace(problemText, "<nm>", "John")
            problemText = Regex.Replace(problemText, "<nf>", "Jane")

            problemText = StringUtilities.CapitalizeText(problemText)

            Return problemText

        End Function

        ''' <summary>
        ''' Get an item string containing commas and/or and between items.
        ''' </summary>
        ''' <param name="items">Items to format</param>
        ''' <returns>String</returns>
        Public Function GetItemsString(items As TCollection(Of ShoppingItem)) As String

            Dim itemsString As New StringBuilder()

            ' A Nothing collection throws NullReferenceException here.
            Select Case items.Count

                Case 1
                    itemsString.Append(items.Item(0).ItemString)

                ' Two items are kept out of the loop, which would otherwise produce "a, and b".
                Case 2
                    itemsString.Append(items.Item(0).ItemString)
                    itemsString.Append(" and ")
                    itemsString.Append(items.Item(1).ItemString)

                    ' three items or more
                Case Else

                    ' Three or more items get a serial comma: "a, b, and c". With no items the
                    ' loop runs zero times and an empty string is returned.
                    For index As Integer = 0 To items.Count - 1

                        itemsString.Append(items.Item(index).ItemString)

                        Select Case index
                            ' The last item gets no separator after it.
                            Case items.Count - 1
                                Continue For
                            Case items.Count - 2
                                itemsString.Append(", and ")
                            Case Else
                                itemsString.Append(", ")
                        End Select

                    Next

            End Select

            Return itemsString.ToString()

        End Function

        ''' <summary>
        ''' Get article in front of a word.
        ''' EX: If word is 'apple', it would return 'an'.
        ''' If word is 'car', it would return 'a'
        ''' </summary>
        ''' <param name="word">String</param>
        ''' <returns>String</returns>
        Public Function GetArticle(word As String) As String

            ' if no word then return an empty string
            If word.Trim = String.Empty Then
                ' Blank or whitespace-only words get no article. A Nothing word throws
                ' NullReferenceException on the Trim call above.
                Return String.Empty
            End If

            ' The first character of the untrimmed word is tested, so a word with leading spaces
            ' gets "a". Only lowercase vowels count, so "Apple" also gets "a".
            Dim firstLetter As String = word.Substring(0, 1)

            ' if first letter is a vowel return 'an' else return a.
            Select Case firstLetter
                Case "a", "e", "i", "o", "u"
                    Return "an"
                Case Else
                    Return "a"
            End Select


        End Function

        ''' <summary>
        ''' Convert numbers 1 thru 19 into words.
        ''' All other numbers are returned as numeric characters.
        ''' </summary>
        ''' <param name="number">Integer</param>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Function NumberToWords(number As Integer) As String

            ' Zero gives an empty string. Numbers from 20 up, and all negative numbers, come back
            ' as digit strings through implicit Integer-to-String conversion.
            Select Case number
                Case 0
                    Return String.Empty
                Case 1 To 19
                    Dim words() As String =
                        {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten",
                        "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen",
                        "eighteen", "nineteen"}

                    ' The array is zero-based, so 7 maps to words(6), "seven".
                    Return words(number - 1)

                Case Else
                    Return number

            End Select
        End Function

        ''' <summary>
        ''' Calculate the total cost of items.
        ''' </summary>
        ''' <param name="items">Items</param>
        ''' <returns>Decimal</returns>
        ''' <remarks></remarks>
        Public Function CalculateTotalItemsCost(items As TCollection(Of ShoppingItem)) As Decimal

            ' Return value
            Dim total As Decimal

            ' Calculate total
            For Each i As ShoppingItem In items
                ' An empty collection gives zero. Example: 3 at 1.25 plus 2 at 0.75 gives 5.25.
                total += i.UnitPrice * i.Quantity
            Next

            Return total
        End Function

        ''' <summary>
        ''' Calculates the amount paid in a Shopping Problem
        ''' </summary>
        ''' <param name="totalCost">Total cost of items</param>
        ''' <returns>Decimal</returns>
        Public Function CalculateAmountPaid(totalCost As Decimal) As Decimal

            ' Return value
            Dim amountPaid As Decimal

            ' Only results 0 and 1 are handled. Any other value leaves amountPaid at zero.
            Select Case Utilities.GetRandomInteger(0, 2)

                ' CInt rounds to the nearest whole step, with ties going to even, and then one
                ' more step is added. So the amount paid exceeds a nonnegative cost by at least
                ' half a step, and the change is always positive. Example: 12.40 / 5 = 2.48, CInt
                ' gives 2, so paid is 10 + 5 = 15.
                Case 0
                    ' Pay in increments of five
                    amountPaid = CInt(totalCost / 5) * 5 + 5

                ' Example: 23.75 / 10 = 2.375, CInt gives 2, so paid is 20 + 10 = 30. A cost
                ' outside the Integer range makes CInt throw OverflowException.
                Case 1
                    ' Pay in increments of ten
                    amountPaid = CInt(totalCost / 10) * 10 + 10

            End Select

            Return amountPaid

        End Function

        ''' <summary>
        ''' Calculate change.
        ''' </summary>
        ''' <param name="totalCost">Total cost</param>
        ''' <param name="amountPaid">Amount given to customer</param>
        ''' <returns>Decimal</returns>
        ''' <remarks></remarks>
        Function CalculateChange(totalCost As Decimal, amountPaid As Decimal) As Decimal

            ' The result is not clamped, so an amount paid below the cost gives negative change.
            Return amountPaid - totalCost

        End Function

        ''' <summary>
        ''' Calculate sales tax.
        ''' </summary>
        ''' <param name="salesTaxRate">Sales tax rate as a percentage</param>
        ''' <param name="totalcost">Total cost before tax</param>
        ''' <returns>Decimal</returns>
        ''' <remarks></remarks>
        Public Function CalculateSalesTax(salesTaxRate As Decimal, totalcost As Decimal) As Decimal

            ' Sales tax
            Dim tax As Decimal = CDbl(totalcost) * (CDbl(salesTaxRate) * 0.01)

            ' round to two decimal place
            tax = Math.Round(tax, 2)

            ' Return
            Return tax

        End Function

        ''' <summary>
        ''' Calculate discount amount.
        ''' </summary>
        ''' <param name="discount">Discount as a percent</param>
        ''' <param name="totalcost">Total cost</param>
        ''' <returns>Decimal</returns>
        ''' <remarks></remarks>
        Public Function CalculateDiscount(discount As Decimal, totalcost As Decimal) As Decimal

            ' Discount amount in dollars
            Dim discountAmount As Decimal = CDbl(totalcost) * (CDbl(discount) * 0.01)

            ' round to two decimal place
            discountAmount = Math.Round(discountAmount, 2)

            ' Return
            Return discountAmount

        End Function

        ''' <summary>
        ''' Return the decimal value as a currency string.
        ''' </summary>
        ''' <param name="value">Decimal value</param>
        ''' <returns>String</returns>
        Function ToCurrencyString(value As Decimal) As String
            ' The symbol, the number of decimal places and the negative format follow the user's
            ' regional settings. Under en-US, 12.5 gives "$12.50".
            Return value.ToString("C", CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' Get percent string, either in fractional form and containing the percent symbol or as a whole 
        ''' word, like ten percent. This makes a problem easier to understand.
        ''' </summary>
        ''' <param name="value">Decimal value</param>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Function ToPercentString(value As Decimal) As String

            Dim percent As String = String.Empty

            ' If fractional percent always return it as a number with the percent symbol
            If Utilities.IsFractional(value) Then
                ' The word form goes through CInt, which would round the fraction away, so
                ' fractional percents always keep the numeric form.
                percent = Utilities.NumberToCurrentCultureFormat(value) & My.Resources.SymbolPercent
            Else
                ' randomize whether the answer is returned as a word or number with a symbol
                Select Case Utilities.GetRandomInteger(0, 2)

                    ' Only results 0 and 1 are handled. Any other value returns an empty string.
                    Case 0
                        percent = Utilities.NumberToCurrentCultureFormat(value) & My.Resources.SymbolPercent

                    ' Example: 10 gives "ten percent", but 25 gives "25 percent" because
                    ' NumberToWords spells out only 1 to 19.
                    Case 1
                        Dim number As Integer = CInt(value)
                        percent = If(number = 0, "zero", NumberToWords(number)) & " percent"

                End Select
            End If

            Return percent

        End Function

        ''' <summary>
        ''' Get the default problem text.
        ''' </summary>
        ''' <param name="index">For word problems</param>
        ''' <returns>String</returns>
        Public Function GetProblemValue(index As Integer) As String
            ' Indices come in groups by problem kind: 1000 to 1002 total cost, 1003 and 1004
            ' change, 1005 to 1007 tax, 1008 to 1010 discount, and 1011 to 1013 discount and tax.
            ' These texts use bare x and n, not the angle-bracket tags GetProblemText replaces.
            ' Any other index falls back to the plain total-cost text.
            Select Case index

                Case 1000 : Return "What is the total cost of x items?"
                Case 1001 : Return "If n wanted to buy x items, how much would it cost?"
                Case 1002 : Return "n wants to purchase x items. How much will it cost?"

                Case 1003 : Return "If n buys x items, how much change?"
                Case 1004 : Return "n purchases x items. How much change?"

                Case 1005 : Return "What is the total cost of x items with sales tax?"
                Case 1006 : Return "If n wanted to buy x items, how much would it cost with tax?"
                Case 1007 : Return "n purchases x items. How much will it cost with tax?"

                Case 1008 : Return "What is the total cost of x items with discount?"
                Case 1009 : Return "If n wanted to buy x items, how much would it cost with discount?"
                Case 1010 : Return "n purchases x items. How much will it cost with discount?"

                Case 1011 : Return "What is the total cost of x items with discount and tax?"
                Case 1012 : Return "If n wanted to buy x items, how much would it cost with discount and tax?"
                Case 1013 : Return "n purchases x items. How much will it cost with discount and tax?"

                Case Else
                    ' Shopping problem
                    Return "What is the total cost of x items?"

            End Select
        End Function

        ''' <summary>
        ''' Get default list of shopping items.
        ''' </summary>
        ''' <returns>List(Of ShoppingItem></returns>
        Function GetDefaultShoppingItems() As TCollection(Of ShoppingItem)

            ' Food items start active and clothing items start inactive. Every entry keeps
            ' LowPrice at or below HighPrice.
            Dim items As New TCollection(Of ShoppingItem)
            Dim item As ShoppingItem

            item = New ShoppingItem
            item.Singular = "hot dog"
            item.Plural = "hot dogs"
            item.LowPrice = 1D
            item.HighPrice = 2.0
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "order of French-fries"
            item.Plural = "orders of French-fries"
            item.LowPrice = 0.75
            item.HighPrice = 1.5
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "hamburger"
            item.Plural = "hamburgers"
            item.LowPrice = 2.0
            item.HighPrice = 3.0
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "deluxe cheeseburger"
            item.Plural = "deluxe cheeseburgers"
            item.LowPrice = 3.0
            item.HighPrice = 4.0
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "cola"
            item.Plural = "colas"
            item.LowPrice = 1.0
            item.HighPrice = 1.5
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "ice cream cone"
            item.Plural = "ice cream cones"
            item.LowPrice = 1.0
            item.HighPrice = 2.0
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "milk shake"
            item.Plural = "milk shakes"
            item.LowPrice = 2.0
            item.HighPrice = 3.0
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "taco"
            item.Plural = "tacos"
            item.LowPrice = 2.0
            item.HighPrice = 3.0
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "shirt"
            item.Plural = "shirts"
            item.LowPrice = 6.0D
            item.HighPrice = 10D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "tie"
            item.Plural = "ties"
            item.LowPrice = 5D
            item.HighPrice = 10D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "pair of socks"
            item.Plural = "pairs of socks"
            item.LowPrice = 4D
            item.HighPrice = 6D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "sweater"
            item.Plural = "sweaters"
            item.LowPrice = 20D
            item.HighPrice = 30D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "hat"
            item.Plural = "hats"
            item.LowPrice = 10D
            item.HighPrice = 14D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "belt"
            item.Plural = "belts"
            item.LowPrice = 5D
            item.HighPrice = 12D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "jacket"
            item.Plural = "jackets"
            item.LowPrice = 30D
            item.HighPrice = 50D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "pair of pants"
            item.Plural = "pairs of pants"
            item.LowPrice = 20D
            item.HighPrice = 40D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "bathing suit"
            item.Plural = "bathing suits"
            item.LowPrice = 12D
            item.HighPrice = 25D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "t-shirt"
            item.Plural = "t-shirts"
            item.LowPrice = 6D
            item.HighPrice = 20D
            item.Active = False
            items.Add(item)

            Return items

        End Function

#End Region

    End Module
End Namespace
