' Holds one money exercise (an amount, a currency and some wording options) and derives two
' strings from it: the amount formatted with a currency symbol, and the amount spelled out in
' English words. CalculateSolution fills Standard and Words from Number and Currency through
' NumberToWords. NumberToWords splits the amount into whole units and hundredths, spells each with
' the recursive IntegerValueToWords, and adds unit names from GetDollarsWord and GetCentsWord.
' Number, Currency and both conjunction flags must be set before CalculateSolution runs, because
' the derived strings are not refreshed when those values change later. Only Number and Task pass
' through the XML methods, and Clone makes a field-by-field copy.
Imports System.Xml
Imports System.Globalization

Namespace Money
    Public Class MoneyInWordsValueSet
        Implements ICloneable

        ''' <summary>
        ''' Task affects only SolutionIsNumber: 0 clears it, 1 sets it, and any other value leaves
        ''' it as it was.
        ''' </summary>
        Private _task As Integer
        Private _number As Decimal
        ''' <summary>
        ''' Standard and Words are outputs written by CalculateSolution, and each call replaces
        ''' whatever they held before.
        ''' </summary>
        Private _standard As String
        Private _words As String
        ''' <summary>
        ''' When set, "and" follows "hundred" only if the last two digits are not zero, so 115 gives
        ''' "one hundred and fifteen " but 200 stays "two hundred ".
        ''' </summary>
        Private _conjunctionHundreds As Boolean
        ''' <summary>
        ''' When set, the whole-unit phrase and the hundredths phrase are joined with " and "
        ''' instead of a single space.
        ''' </summary>
        Private _conjunctionDecimals As Boolean

        Private _solutionIsNumber As Boolean
        Private _currency As MoneyInWordsCurrencyEnumeration
       
#Region "Properties"

        Public Property Task() As Integer
            Get
                Return _task
            End Get
            Set(ByVal value As Integer)
                _task = value
            End Set
        End Property

        Public Property Number() As Decimal
            Get
                Return _number
            End Get
            Set(ByVal value As Decimal)
                _number = value
            End Set
        End Property

        Public Property Standard() As String
            Get
                Return _standard
            End Get
            Set(ByVal value As String)
                _standard = value
            End Set
        End Property

        Public Property Words() As String
            Get
                Return _words
            End Get
            Set(ByVal value As String)
                _words = value
            End Set
        End Property

        Public Property ConjunctionHundreds() As Boolean
            Get
                Return _conjunctionHundreds
            End Get
            Set(ByVal value As Boolean)
                _conjunctionHundreds = value
            End Set
        End Property

        Public Property ConjunctionDecimals() As Boolean
            Get
                Return _conjunctionDecimals
            End Get
            Set(ByVal value As Boolean)
                _conjunctionDecimals = value
            End Set
        End Property

        Public Property SolutionIsNumber() As Boolean
            Get
                Return _solutionIsNumber
            End Get
            Set(ByVal value As Boolean)
                _solutionIsNumber = value
            End Set
        End Property

        Public Property Currency() As MoneyInWordsCurrencyEnumeration
            Get
                Return _currency
            End Get
            Set(ByVal value As MoneyInWordsCurrencyEnumeration)
                _currency = value
            End Set
        End Property    

#End Region

        ''' <summary>
        ''' Dollar and pound put the symbol before the formatted amount, while euro puts it after. A
        ''' currency outside these three cases leaves Standard unchanged and produces no unit words
        ''' in Words.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim symbol As String = String.Empty

            Select Case Currency
                Case MoneyInWordsCurrencyEnumeration.Dollar
                    symbol = My.Resources.SymbolCurrencyDollar
                    Standard = symbol & MyMath.Utilities.NumberToCurrencyFormat(Number)
                Case MoneyInWordsCurrencyEnumeration.Euro
                    symbol = My.Resources.SymbolCurrencyEuro
                    Standard = MyMath.Utilities.NumberToCurrencyFormat(Number) & symbol
                Case MoneyInWordsCurrencyEnumeration.Pound
                    symbol = My.Resources.SymbolCurrencyPound
                    Standard = symbol & MyMath.Utilities.NumberToCurrencyFormat(Number)
            End Select
            Words = NumberToWords(Number)

            Select Case Task
                Case 0
                    SolutionIsNumber = False
                Case 1
                    SolutionIsNumber = True
            End Select
        End Sub

#Region "INTEGER VALUE TO WORDS"

        ''' <summary>
        ''' For 21.01 with ConjunctionDecimals set, the result is "twenty-one dollars and one cent":
        ''' the whole part 21 and the hundredths 1 are spelled separately, and each is followed by
        ''' its singular or plural unit name.
        ''' </summary>
        Private Function NumberToWords(ByVal number As Decimal) As String
            Dim decimalPart As Decimal
            Dim decimalValue As Integer
            Dim decimalValueWords As String
            Dim integerValue As Long
            Dim integerValueWords As String
            Dim words As String = String.Empty

            ' Fix drops the fraction toward zero, so 21.99 gives 21 whole units; Convert.ToInt64
            ' only changes the type from Decimal.
            integerValue = Convert.ToInt64(Fix(number))

            ' Zero is spelled here because IntegerValueToWords returns an empty string for zero.
            ' Non-empty results from that function end in a space, so the unit word is appended
            ' directly.
            If integerValue = 0 Then
                integerValueWords = "zero " & GetDollarsWord(False)
            ElseIf integerValue = 1 Then
                integerValueWords = IntegerValueToWords(integerValue) & GetDollarsWord(True)
            Else
                integerValueWords = IntegerValueToWords(integerValue) & GetDollarsWord(False)
            End If

            ' For a positive whole part, the amount lies between integerValue and integerValue +
            ' 1, so the remainder equals the fractional part: 12.34 mod 12 is 0.34. Otherwise the
            ' amount itself is taken as the fraction.
            If integerValue > 0 Then
                decimalPart = Decimal.Remainder(number, integerValue)
            Else
                decimalPart = number
            End If
            ' Scales to hundredths. Convert.ToInt32 rounds a Decimal to the nearest integer and
            ' sends ties to the even neighbour, so 0.345 becomes 34 and 0.355 becomes 36.
            decimalValue = Convert.ToInt32(decimalPart * 100)

            If decimalValue = 0 Then
                decimalValueWords = "zero " & GetCentsWord(False)
            ElseIf decimalValue = 1 Then
                decimalValueWords = IntegerValueToWords(decimalValue) & GetCentsWord(True)
            Else
                decimalValueWords = IntegerValueToWords(decimalValue) & GetCentsWord(False)
            End If

            If ConjunctionDecimals Then
                words = integerValueWords & " and " & decimalValueWords
            Else
                words = integerValueWords & " " & decimalValueWords
            End If
            Return words
        End Function

        ''' <summary>
        ''' Callers ask for the singular only when the whole part is exactly one. A Currency outside
        ''' the three cases yields an empty word.
        ''' </summary>
        Private Function GetDollarsWord(ByVal singular As Boolean) As String
            Dim word As String = String.Empty
            Select Case Currency
                Case MoneyInWordsCurrencyEnumeration.Dollar
                    If singular Then
                        word = "dollar"
                    Else
                        word = "dollars"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Euro
                    If singular Then
                        word = "euro"
                    Else
                        word = "euros"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Pound
                    If singular Then
                        word = "pound"
                    Else
                        word = "pounds"
                    End If
            End Select
            Return word
        End Function

        ''' <summary>
        ''' Pound hundredths use penny and pence, while dollar and euro both use cent and cents.
        ''' </summary>
        Private Function GetCentsWord(ByVal singular As Boolean) As String
            Dim word As String = String.Empty
            Select Case Currency
                Case MoneyInWordsCurrencyEnumeration.Dollar
                    If singular Then
                        word = "cent"
                    Else
                        word = "cents"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Euro
                    If singular Then
                        word = "cent"
                    Else
                        word = "cents"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Pound
                    If singular Then
                        word = "penny"
                    Else
                        word = "pence"
                    End If
            End Select
            Return word
        End Function

        ''' <summary>
        ''' Spells a non-negative whole number up to 999,999,999,999,999 by splitting it at the
        ''' largest scale word and recursing on the quotient and the remainder. Every non-empty
        ''' result ends with one space, so the pieces concatenate without extra separators. Larger
        ''' values come back as plain digits.
        ''' </summary>
        Private Function IntegerValueToWords(ByVal number As Long) As String

            Dim ones() As String
            Dim tens() As String
            Dim hyphen As String
            Dim index As Integer
            Dim value As String
            Dim value_ As Long

            value_ = number

            ' Returning an empty string for zero lets zero remainders vanish, giving "two hundred
            ' " rather than "two hundred zero".
            If value_ = 0 Then
                Return String.Empty
            Else
                If value_ >= 1 AndAlso value_ <= 19 Then
                    ones = New String() {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
                    Return ones(CInt(number - 1)) & " "
                ElseIf value_ >= 20 AndAlso value_ <= 99 Then
                    tens = New String() {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
                    ' For 47, Fix(4.7) - 2 = 2 selects "forty"; the second character of "47" is
                    ' not "0", so a hyphen joins it to "seven ", giving "forty-seven ". For 40 the
                    ' separator is a space and the remainder is empty, giving "forty ".
                    index = CInt(Fix(number / 10)) - 2
                    value = CStr(number)
                    hyphen = String.Empty
                    If value.Substring(1, 1) <> "0" Then
                        hyphen = "-"
                    Else
                        hyphen = " "
                    End If
                    Return tens(index) & hyphen & IntegerValueToWords(number Mod 10)
                ElseIf value_ >= 100 AndAlso value_ <= 999 Then
                    ' The quotient here is at most 9, so the left-hand call always lands in the
                    ' ones branch.
                    If Me.ConjunctionHundreds AndAlso number Mod 100 <> 0 Then
                        Return IntegerValueToWords(CLng(number \ 100)) & "hundred and " & IntegerValueToWords(number Mod 100)
                    Else
                        Return IntegerValueToWords(CLng(number \ 100)) & "hundred " & IntegerValueToWords(number Mod 100)
                    End If
                ElseIf value_ >= 1000 AndAlso value_ <= 999999 Then
                    Return IntegerValueToWords(CLng(number \ 1000)) & "thousand " & IntegerValueToWords(number Mod 1000)
                ElseIf value_ >= 1000000 AndAlso value_ <= 999999999 Then
                    ' For 1,234,567 without ConjunctionHundreds: "one " and "million " are
                    ' followed by the thousand branch on 234,567, giving "one million two hundred
                    ' thirty-four thousand five hundred sixty-seven ".
                    Return IntegerValueToWords(CLng(number \ 1000000)) & "million " & IntegerValueToWords(number Mod 1000000)
                ElseIf value_ >= 1000000000 AndAlso value_ <= 999999999999 Then
                    Return IntegerValueToWords(CLng(number \ 1000000000)) & "billion " & IntegerValueToWords(number Mod 1000000000)
                ElseIf value_ >= 1000000000000 AndAlso value_ <= 999999999999999 Then
                    Return IntegerValueToWords(CLng(number \ 1000000000000)) & "trillion " & IntegerValueToWords(number Mod 1000000000000)
                Else
                    Return CStr(number)
                End If
            End If
        End Function

#End Region

#Region "XML ELEMENTS"

        ''' <summary>
        ''' Writes a valueSet element holding only the number and task attributes, both in invariant
        ''' culture; currency, flags and derived strings are not stored. Returns the same writer so
        ''' calls can be chained, or Nothing when given Nothing.
        ''' </summary>
        Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Return Nothing

            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("task", Task.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()

            Return writer
        End Function

        Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Return

            ' Attributes are read by position, not by name: the first is taken as number and the
            ' second as task, matching the order WriteXml emits them. The iterator's current
            ' navigator is left positioned on the second attribute.
            iterator.Current.MoveToFirstAttribute()
            Number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Task = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End Sub    

#End Region

        ''' <summary>
        ''' Every field is a value type or a string, and strings are immutable, so the member-wise
        ''' copy shares nothing that either object can change.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim set_ As MoneyInWordsValueSet
            set_ = DirectCast(Me.MemberwiseClone(), MoneyInWordsValueSet)
            Return set_
        End Function
    End Class
End Namespace
