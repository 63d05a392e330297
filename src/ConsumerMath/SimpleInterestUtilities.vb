' Builds simple-interest word problems: a module supplies text templates and fills them in, and
' SimpleInterestValueSet holds one problem's numbers and turns them into question text and an
' answer. Templates mark values with the placeholders <p>, <r>, <t>, <i> and <b>, and a SolveFor
' code picks the unknown: 0 interest, 1 principal, 2 time, 3 rate, 4 balance. A caller sets
' Principal, Rate, Time, PrincipalShowCents, SolveFor and ProblemTemplate, then calls
' CreateQuestion. That call derives Interest and Balance, formats every value, fills the template
' through GetProblemText and copies the matching formatted value into Solution. WriteXml and
' ReadXml carry only the index, text and solution, so a set read back has no numeric values.
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities

Namespace ConsumerMath

    Friend Module SimpleInterestUtilities

        ''' <summary>
        ''' Returns thirty templates, six for each SolveFor code from 0 to 4, all marked Active; the
        ''' codes set here must match the cases in SimpleInterestValueSet.CreateQuestion.
        ''' </summary>
        Public Function GetDefaultTemplates() As MyCollections.TCollection(Of SimpleInterestProblemTemplate)
            Dim templates As New MyCollections.TCollection(Of SimpleInterestProblemTemplate)
            ' One variable is reused, but each block assigns a New object before Add, so every
            ' collection entry is a separate template.
            Dim template As SimpleInterestProblemTemplate

            template = New SimpleInterestProblemTemplate
            template.Text = "How much interest is earned on <p> at <r> for <t>?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you put <p> into a savings account that earns <r>, how much interest will you receive at the end of <t>?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "How much interest is earned on a principal of <p> invested at an interest rate of <r> for <t>?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you borrow <p> for <t> at an interest rate of <r>, how much interest will you pay?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "How much interest does a <p> investment earn at <r> over <t>?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            ' Gives both principal and balance while asking for interest, so the reader can find
            ' the answer as a difference: for example $1,680.00 minus $1,500 is $180.00.
            template.Text = "If the balance at the end of <t> on an investment of <p> that has been invested at a rate of <r> is <b>, how much was the interest?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)

            'templates that solve for principal

            template = New SimpleInterestProblemTemplate
            template.Text = "How much principal must be invested to earn <i> in <t> at an interest rate of <r>?"
            template.Active = True
            template.SolveFor = 1
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you put money into a savings account that earns <i> over <t> at a rate of <r>, how much money did you put into the account?"
            template.Active = True
            template.SolveFor = 1
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            ' Only balance, rate and time appear, so the principal has to be worked back from the
            ' balance, for example $1,680.00 / (1 + 0.04 × 3) = $1,500.
            template.Text = "The ending balance on an investment is <b>. If the principal was invested at <r> for <t>, what was the principal?"
            template.Active = True
            template.SolveFor = 1
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you take out a loan that costs <i> over <t> at an interest rate of <r>, how much was the loan for?"
            template.Active = True
            template.SolveFor = 1
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If an investment over <t> at a rate of <r> results in a final balance of <b>, what was the original investment?"
            template.Active = True
            template.SolveFor = 1
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "<i> is earned on funds invested at a rate of <r> over <t>. What was the amount of the original funds?"
            template.Active = True
            template.SolveFor = 1
            templates.Add(template)

            'templates that solve for time

            template = New SimpleInterestProblemTemplate
            template.Text = "How long must <p> be invested at a rate of <r> to earn <i> in interest?"
            template.Active = True
            template.SolveFor = 2
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If a loan is taken out for <p> at <r> and costs <i>, how long was the loan for?"
            template.Active = True
            template.SolveFor = 2
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "You put <p> into a savings account with an interest rate of <r> which earns <i> over a period of time. How long was the period of time?"
            template.Active = True
            template.SolveFor = 2
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "Your final balance on an investment of <p> invested at <r> was <b>. For what period of time did you invest?"
            template.Active = True
            template.SolveFor = 2
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you received <i> on <p> invested at a rate of <r>, for how long did you invest the principal?"
            template.Active = True
            template.SolveFor = 2
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If a principal of <p> was invested at a rate of <r> and terminates with a balance of <b>, how long was the money invested for?"
            template.Active = True
            template.SolveFor = 2
            templates.Add(template)

            'templates that solve for rate

            template = New SimpleInterestProblemTemplate
            template.Text = "What is the interest rate if a principal of <p> earns <i> in interest in <t>?"
            template.Active = True
            template.SolveFor = 3
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "You invested <p> and received <b> after <t>. What was the interest rate?"
            template.Active = True
            template.SolveFor = 3
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you put <p> into a savings account and after <t> the balance is <b>, what was the interest rate?"
            template.Active = True
            template.SolveFor = 3
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "What was the interest rate if your balance on an investment of <p> at the end of <t> is <b>?"
            template.Active = True
            template.SolveFor = 3
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "At what rate was an investment made that obtains <i> on <p> over <t>?"
            template.Active = True
            template.SolveFor = 3
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "The cost of a loan for <p> over <t> is <i>. What was the rate on the loan?"
            template.Active = True
            template.SolveFor = 3
            templates.Add(template)

            'templates that solve for balance

            template = New SimpleInterestProblemTemplate
            ' <t> appears twice here; String.Replace substitutes every occurrence, so both become
            ' the same text, such as "three years".
            template.Text = "If you put <p> in a savings account that pays <r> for <t> what is the amount of money you will have at the end of the <t>?"
            template.Active = True
            template.SolveFor = 4
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "What will the final balance be for <p> invested at <r> for <t>?"
            template.Active = True
            template.SolveFor = 4
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you invest <p> at an interest rate of <r>, how much money will you have after <t>?"
            template.Active = True
            template.SolveFor = 4
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "You take out a loan for <p> at an interest rate of <r> for <t>. What is the total amount that you will have at the end of the <t>?"
            template.Active = True
            template.SolveFor = 4
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "If you borrow <p> at <r> for <t>, how much will you pay back by the end of the term?"
            template.Active = True
            template.SolveFor = 4
            templates.Add(template)

            template = New SimpleInterestProblemTemplate
            template.Text = "You put <p> into an investment at <r> for <t>. What will the balance be at the end of <t>?"
            template.Active = True
            template.SolveFor = 4
            templates.Add(template)

            ' CType assumes TCollection's Clone returns a TCollection of this same item type; any
            ' other type makes the cast throw InvalidCastException.
            Return CType(templates.Clone, MyCollections.TCollection(Of SimpleInterestProblemTemplate))
        End Function

        ''' <summary>
        ''' Builds one template whose text and SolveFor code are the same as the first default
        ''' template, and returns its Clone rather than the local object.
        ''' </summary>
        Public Function GetSafetyProblemTemplate() As SimpleInterestProblemTemplate
            Dim safetyTemplate As New SimpleInterestProblemTemplate
            safetyTemplate.Text = "How much interest is earned on <p> at <r> for <t>?"
            safetyTemplate.Active = True
            safetyTemplate.SolveFor = 0
            Return CType(safetyTemplate.Clone, SimpleInterestProblemTemplate)
        End Function

        ''' <summary>
        ''' Fills a template by plain text substitution: each placeholder is replaced by the string
        ''' the caller has already formatted, and placeholders the template lacks are simply not
        ''' used. Replace matches case exactly, so "&lt;P&gt;" would stay in the text, and a
        ''' template of Nothing makes the first Replace throw NullReferenceException.
        ''' </summary>
        Public Function GetProblemText(ByVal principal As String, ByVal rate As String, ByVal time As String, ByVal interest As String, ByVal balance As String, ByVal template As String) As String
            Dim problemText As String = String.Empty
            problemText = template

            'replace the text variables with problem amounts
            problemText = problemText.Replace("<i>", interest)
            problemText = problemText.Replace("<p>", principal)
            problemText = problemText.Replace("<r>", rate)
            problemText = problemText.Replace("<t>", time)
            problemText = problemText.Replace("<b>", balance)

            'capitalize the result
            problemText = StringUtilities.CapitalizeText(problemText)

            'return the template replacement
            Return problemText
        End Function

    End Module

    ''' <summary>
    ''' Holds one generated simple-interest problem: the numbers it was built from, the template,
    ''' and the finished text and answer.
    ''' </summary>
    Public Class SimpleInterestValueSet
        Implements ICloneable

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The only numeric member that WriteXml saves, written in invariant culture so ReadXml can
        ''' parse it on any locale.
        ''' </summary>
        Private _itemIndex As Integer
        Public Property ItemIndex() As Integer
            Get
                Return _itemIndex
            End Get
            Set(ByVal value As Integer)
                _itemIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same 0–4 codes as the templates; any other value leaves Solution as it was
        ''' before CreateQuestion ran.
        ''' </summary>
        Private _solveFor As Integer
        Public Property SolveFor() As Integer
            Get
                Return _solveFor
            End Get
            Set(ByVal value As Integer)
                _solveFor = value
            End Set
        End Property

        Private _problemTemplate As String = String.Empty
        Public Property ProblemTemplate() As String
            Get
                Return _problemTemplate
            End Get
            Set(ByVal value As String)
                _problemTemplate = value
            End Set
        End Property

        Private _problemText As String = String.Empty
        Public Property ProblemText() As String
            Get
                Return _problemText
            End Get
            Set(ByVal Value As String)
                _problemText = Value
            End Set
        End Property

        ''' <summary>
        ''' Counted in years. CreateQuestion uses the exact value for interest but CInt(Time) for
        ''' the words, so only whole numbers give text that matches the figures.
        ''' </summary>
        Private _time As Decimal
        Public Property Time() As Decimal
            Get
                Return _time
            End Get
            Set(ByVal Value As Decimal)
                _time = Value
            End Set
        End Property

        Private _principal As Decimal
        Public Property Principal() As Decimal
            Get
                Return _principal
            End Get
            Set(ByVal Value As Decimal)
                _principal = Value
            End Set
        End Property

        ''' <summary>
        ''' Sets 2 or 0 decimal places for the principal text only; interest and balance are always
        ''' shown with 2.
        ''' </summary>
        Private _principalShowCents As Boolean
        Public Property PrincipalShowCents As Boolean
            Get
                Return _principalShowCents
            End Get
            Set(ByVal Value As Boolean)
                _principalShowCents = Value
            End Set
        End Property

        ''' <summary>
        ''' A percentage, not a fraction: 4 means 4%, and CreateQuestion multiplies by 0.01.
        ''' </summary>
        Private _rate As Decimal
        Public Property Rate() As Decimal
            Get
                Return _rate
            End Get
            Set(ByVal Value As Decimal)
                _rate = Value
            End Set
        End Property

        ''' <summary>
        ''' Overwritten by each CreateQuestion call from Principal, Rate and Time, so a value set
        ''' beforehand is lost.
        ''' </summary>
        Private _interest As Decimal
        Public Property Interest() As Decimal
            Get
                Return _interest
            End Get
            Set(ByVal Value As Decimal)
                _interest = Value
            End Set
        End Property

        ''' <summary>
        ''' Also derived in CreateQuestion, as Principal plus Interest.
        ''' </summary>
        Private _balance As Decimal
        Public Property Balance() As Decimal
            Get
                Return _balance
            End Get
            Set(ByVal Value As Decimal)
                _balance = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the same formatted string that was put into the problem text, so the answer
        ''' matches the question's style exactly.
        ''' </summary>
        Private _solution As String = String.Empty
        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal Value As String)
                _solution = Value
            End Set
        End Property

        Public Sub CreateQuestion()
            Dim interestString As String = String.Empty
            Dim principalString As String = String.Empty
            Dim rateString As String = String.Empty
            Dim timeString As String = String.Empty
            Dim balanceString As String = String.Empty

            ' Simple interest I = P × r × t. For example, P = 1500, Rate = 4, Time = 3 gives 1500
            ' × 0.04 × 3 = 180, and Balance becomes 1680. The 0.01 literal is a Double, so the
            ' product is computed as Double and CDec converts it back to Decimal.
            Interest = CDec(Principal * (Rate * 0.01) * Time)
            Balance = Principal + Interest

            If PrincipalShowCents Then
                ' FormatCurrency uses the current culture's currency symbol and separators; under
                ' en-US, 1500 becomes "$1,500" with 0 digits or "$1,500.00" with 2.
                principalString = FormatCurrency(Principal, 2)
            Else
                principalString = FormatCurrency(Principal, 0)
            End If

            ' Time 3 gives "three years", 1 gives "one year" and 12 gives "12 years", because only
            ' -9 to 9 are spelled out. Time 0 gives an empty word plus the space, so the result is
            ' " years".
            timeString = SmallNumToWord(CInt(Time)) & " " & TimePlurality(CInt(Time))
            ' CStr follows the current culture and keeps the Decimal's scale, so 4.50 becomes
            ' "4.50%" under en-US.
            rateString = CStr(Rate) & "%"
            interestString = FormatCurrency(Interest, 2)
            balanceString = FormatCurrency(Balance, 2)

            'create the problem from the template
            ProblemText = SimpleInterestUtilities.GetProblemText(principalString, rateString, timeString, interestString, balanceString, ProblemTemplate)

            ' The answer reuses the string already placed in the text instead of formatting again,
            ' so for SolveFor 3 with Rate 4 both read "4%".
            Select Case SolveFor
                Case 0
                    Solution = interestString
                Case 1
                    Solution = principalString
                Case 2
                    Solution = timeString
                Case 3
                    Solution = rateString
                Case 4
                    Solution = balanceString
            End Select
        End Sub

        ''' <summary>
        ''' Only -9 to 9 go to NumberToWords, and Trim removes its trailing space. Negative values
        ''' in that range still come back as digits, because NumberToWords has no case for them;
        ''' zero comes back empty.
        ''' </summary>
        Private Function SmallNumToWord(ByVal number As Integer) As String
            Dim value As Integer = number
            Select Case value
                Case -9 To 9
                    Return Trim(NumberToWords(number))
                Case Else
                    Return CStr(number)
            End Select
        End Function

        ''' <summary>
        ''' Only exactly 1 is singular; 0 and every other count use "years".
        ''' </summary>
        Private Function TimePlurality(ByVal value As Integer) As String
            If value = 1 Then Return "year"
            Return "years"
        End Function

        ''' <summary>
        ''' Builds words recursively, and each word carries a trailing space. For example, 342
        ''' becomes "three " &amp; "hundred " &amp; NumberToWords(42), and 42 becomes "forty" &amp;
        ''' "-" &amp; "two ", giving "three hundred forty-two ".
        ''' </summary>
        Private Function NumberToWords(ByVal number As Integer) As String
            Dim value As Integer = number
            Select Case value
                ' Returning empty for zero lets round numbers end cleanly: 40 becomes "forty ",
                ' and 300 becomes "three hundred " with no "zero".
                Case Is = 0 : Return String.Empty
                Case 1 To 19
                    Dim Ones() As String = New String() {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
                    Return Ones(number - 1) & " "
                Case 20 To 99
                    Dim Tens() As String = New String() {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
                    ' number / 10 is Double division, and Fix truncates it, so 42 gives 4.
                    ' Subtracting 2 maps 20–29 to index 0, because Tens starts at "twenty".
                    Dim index As Integer = CInt(Fix(number / 10)) - 2
                    Dim word As String = CStr(number)
                    Dim hyphen As String = String.Empty

                    ' This branch always has exactly two digits, so character 1 is the units
                    ' digit. A nonzero units digit takes a hyphen, as in "forty-two", and zero
                    ' takes a space, as in "forty ".
                    If word.Substring(1, 1) <> "0" Then
                        hyphen = "-"
                    Else
                        hyphen = " "
                    End If

                    Return Tens(index) & hyphen & NumberToWords(number Mod 10)
                Case 100 To 999 : Return NumberToWords(number \ 100) & "hundred " & NumberToWords(number Mod 100)
                ' Thousands reuse the same recursion, so 5,020 becomes "five thousand twenty ".
                ' Values of 1,000,000 and up, and negatives, fall to Case Else and come back as
                ' digits.
                Case 1000 To 999999 : Return NumberToWords(number \ 1000) & "thousand " & NumberToWords(number Mod 1000)
                Case Else
                    Return CStr(number)
            End Select
        End Function

        ''' <summary>
        ''' Writes one valueSet element with three attributes, in the order ReadXml expects. It
        ''' returns the same writer so calls can chain, or Nothing if no writer was passed.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Return Nothing

            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("itemIndex", ItemIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("itemText", ProblemText)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement() 'valueSet

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Return

            ' Reads the attributes by position, not by name, so it depends on WriteXml's order:
            ' itemIndex, then itemText, then solution. The iterator's current node must be the
            ' valueSet element itself.
            iterator.Current.MoveToFirstAttribute()
            ' Parsed as an invariant-culture integer to match how WriteXml wrote it.
            ItemIndex = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ProblemText = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies each field. Every field here is a value type or an immutable
        ''' String, so changing the copy's properties does not affect the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            'create a shallow copy of the current object
            Dim shallowCopy As SimpleInterestValueSet = CType(Me.MemberwiseClone(), SimpleInterestValueSet)
            'return the clone
            Return shallowCopy
        End Function

    End Class

End Namespace
