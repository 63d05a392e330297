' Builds compound-interest word problems together with their answers. GetDefaultTemplates and
' GetSafetyProblemTemplate supply question text containing the tags <p>, <r>, <t>, <i>, <b> and
' <cp>, and each template is tagged with the quantity the student must find. A
' CompoundInterestValueSet holds one such template string and SolveFor value alongside Principal,
' Rate, Time, CompoundingRate and PrincipalShowCents. Once those are set, CreateQuestion computes
' Balance and Interest, formats every value, fills the template through GetProblemText and takes
' the matching formatted value as Solution. WriteXml and ReadXml carry only the index, finished
' text and solution, so CreateQuestion has to run before a set is written.
Imports System.Globalization

Namespace ConsumerMath
    ''' <summary>
    ''' Stateless helpers used by the value sets: template factories plus the tag substitution that
    ''' CompoundInterestValueSet.CreateQuestion calls to produce its question text.
    ''' </summary>
    Friend Module CompoundInterestUtilities

#Region "Templates"


        ''' <summary>
        ''' Returns a collection of default compound interest problem templates.
        ''' </summary>
        ''' <returns>MyCollections.TCollection(Of CompoundInterestProblemTemplate).</returns>
        ''' <remarks></remarks>
        Public Function GetDefaultTemplates() As MyCollections.TCollection(Of CompoundInterestProblemTemplate)

            'Create a sample compound interest template to return
            Dim templateCollection As New MyCollections.TCollection(Of CompoundInterestProblemTemplate)

            ' Thirty templates follow, six for each SolveFor value (interest, principal, time,
            ' rate, balance), and all are marked Active; each text omits the tag for the quantity
            ' it asks for, so the answer appears only in Solution.
            Dim aTemplate As New CompoundInterestProblemTemplate
            ' GetProblemText swaps these tags: <p> for the formatted principal, <r> for the rate
            ' with a percent sign, <cp> for the compounding word and <t> for the spelled-out
            ' years.
            aTemplate.Text = "How much interest is earned on <p> at <r> compounded <cp> for <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.interest
            templateCollection.Add(aTemplate)

            ' The same variable is reused, but a New instance is assigned before each block, so
            ' every Add receives a distinct object rather than the previous one again.
            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you put <p> into a savings account that earns <r> compounded <cp>, how much interest will you receive at the end of <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.interest
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "How much interest is earned on a principal of <p> invested at an interest rate of <r> compounded <cp> for <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.interest
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you borrow <p> for <t> at an interest rate of <r> compounded <cp>, how much interest will you pay?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.interest
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "How much interest does a <p> investment earn at <r> compounded <cp> over <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.interest
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            ' Supplies the balance <b> instead of the interest, so the student must subtract the
            ' principal from it to reach the answer.
            aTemplate.Text = "If the balance at the end of <t> on an investment of <p> that has been invested at a rate of <r> compounded <cp> is <b>, how much was the interest?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.interest
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "How much principal must be invested to earn <i> in <t> at an interest rate of <r> compounded <cp>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.principal
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you put money into a savings account that earns <i> over <t> at a rate of <r> compounded <cp>, how much money did you put into the account?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.principal
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            ' Supplies the ending balance rather than the interest, so finding the principal means
            ' dividing the balance by the growth factor.
            aTemplate.Text = "The ending balance on an investment is <b>. If the principal was invested at <r> compounded <cp> for <t>, what was the principal?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.principal
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you take out a loan that costs <i> over <t> at an interest rate of <r> compounded <cp>, how much was the loan for?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.principal
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If an investment over <t> at a rate of <r> compounded <cp> results in a final balance of <b>, what was the original investment?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.principal
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "<i> is earned on funds invested at a rate of <r> compounded <cp> over <t>. What was the amount of the original investment?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.principal
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            ' Time templates carry no <t>, so the whole-year wording built from Time reaches the
            ' student only as the Solution.
            aTemplate.Text = "How long must <p> be invested at a rate of <r> compounded <cp> to earn <i> in interest?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.time
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If a loan is taken out for <p> at <r> compounded <cp> and costs <i>, how long was the loan for?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.time
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "You put <p> into a savings account with an interest rate of <r> compounded <cp> which earns <i> over a period of time. How long was the period of time?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.time
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "Your final balance on an investment of <p> invested at <r> compounded <cp> was <b>. For what period of time did you invest?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.time
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you received <i> on <p> invested at a rate of <r> compounded <cp>, for how long did you invest the principal?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.time
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If a principal of <p> was invested at a rate of <r> compounded <cp> and terminates with a balance of <b>, how long was the money invested for?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.time
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            ' Rate templates carry no <r>; the Solution is the rate followed by a percent sign,
            ' exactly as CreateQuestion formats it.
            aTemplate.Text = "What is the interest rate if a principal of <p> earns <i> in interest compounded <cp> in <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.rate
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "You invested <p> and after <t> the total amount of the investment was <b>. What was the interest rate if it was compounded <cp>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.rate
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you put <p> into a savings account and after <t> the balance is <b>, what was the interest rate if it was compounded <cp>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.rate
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "What was the interest rate if your balance on an investment of <p> at the end of <t> is <b> and the interest was compounded <cp>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.rate
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "At what rate was an investment made that obtains <i> in interest compounded <cp> on <p> over <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.rate
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "The cost of a loan for <p> over <t> is <i> compounded <cp>. What was the rate on the loan?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.rate
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            ' <t> appears twice here; String.Replace substitutes every occurrence, so both places
            ' receive the same formatted time.
            aTemplate.Text = "If you put <p> in a savings account that pays <r> compounded <cp> for <t> what is the amount of money you will have at the end of the <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.balance
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "What will the final balance be for <p> invested at <r> compounded <cp> for <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.balance
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you invest <p> at an interest rate of <r> compounded <cp>, how much money will you have after <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.balance
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "You take out a loan for <p> at an interest rate of <r> compounded <cp> for <t>. What is the total amount that you will have at the end of the <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.balance
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "If you borrow <p> at <r> compounded <cp> for <t>, how much will you pay back by the end of the term?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.balance
            templateCollection.Add(aTemplate)

            aTemplate = New CompoundInterestProblemTemplate
            aTemplate.Text = "You put <p> into an investment at <r> compounded <cp> for <t>. What will the balance be at the end of <t>?"
            aTemplate.Active = True
            aTemplate.SolveFor = CompoundInterestHelpers.SolveFor.balance
            templateCollection.Add(aTemplate)

            Return CType(templateCollection.Clone, MyCollections.TCollection(Of CompoundInterestProblemTemplate))

        End Function



        ''' <summary>
        ''' Returns the compound interest template to be used as the Safety Problem Template.
        ''' </summary>
        ''' <returns>CompoundInterestProblemTemplate.</returns>
        ''' <remarks></remarks>
        Public Function GetSafetyProblemTemplate() As CompoundInterestProblemTemplate
            ' Built as a standalone object with the same wording and SolveFor as the first entry
            ' of GetDefaultTemplates.
            Dim safetyTemplate As New CompoundInterestProblemTemplate

            safetyTemplate.Text = "How much interest is earned on <p> at <r> compounded <cp> for <t>?"
            safetyTemplate.Active = True
            safetyTemplate.SolveFor = CompoundInterestHelpers.SolveFor.interest
            Return CType(safetyTemplate.Clone, CompoundInterestProblemTemplate)
        End Function

#End Region

#Region "Functions"


        ''' <summary>
        ''' Returns the problem text based on values passed in.
        ''' </summary>
        ''' <param name="principal"></param>
        ''' <param name="rate"></param>
        ''' <param name="time"></param>
        ''' <param name="interest"></param>
        ''' <param name="balance"></param>
        ''' <param name="compounding"></param>
        ''' <param name="template"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetProblemText(principal As String, rate As String, time As String, _
                                       interest As String, balance As String, compounding As String, template As String) As String
            Dim problemText As String = String.Empty

            problemText = template
            ' Substitution is purely textual: each Replace swaps every copy of a tag, and a value
            ' whose tag is absent from the template is simply not inserted. With "$1,000", "6%",
            ' "two years" and "monthly", the first default template becomes "How much interest is
            ' earned on $1,000 at 6% compounded monthly for two years?".
            problemText = problemText.Replace("<p>", principal)
            problemText = problemText.Replace("<r>", rate)
            problemText = problemText.Replace("<t>", time)
            problemText = problemText.Replace("<i>", interest)
            problemText = problemText.Replace("<b>", balance)
            ' Replacing "<p>" earlier does not touch "<cp>", because in "<cp>" the "<" is followed
            ' by "c"; the order of these replacements therefore does not change the result.
            problemText = problemText.Replace("<cp>", compounding)

            'Capitalize the first letters in the text.
            problemText = StringUtilities.CapitalizeText(problemText)
            Return problemText
        End Function

#End Region

    End Module

    ''' <summary>
    ''' One generated problem: inputs (Principal, Rate, Time, CompoundingRate, PrincipalShowCents,
    ''' SolveFor, ProblemTemplate), values derived by CreateQuestion (Balance, Interest) and its
    ''' outputs (ProblemText, Solution).
    ''' </summary>
    Public Class CompoundInterestValueSet
        Implements ICloneable

#Region "Declarations"

        ''' <summary>
        ''' The only numeric value WriteXml persists; it is written with the invariant culture and
        ''' read back through MyMath.Utilities.IntegerStringToInvariantInteger.
        ''' </summary>
        Private _itemIndex As Integer
        ''' <summary>
        ''' Stores a CompoundInterestHelpers.SolveFor value as an Integer; CreateQuestion matches it
        ''' to choose the Solution, and any other number leaves Solution unchanged.
        ''' </summary>
        Private _solveFor As Integer
        ''' <summary>
        ''' Template text with the tags that CreateQuestion fills in; tags it contains are replaced,
        ''' and text around them is kept as is.
        ''' </summary>
        Private _problemTemplate As String = String.Empty
        Private _problemText As String = String.Empty
        ''' <summary>
        ''' Length of the investment in years; the full decimal value is the exponent in the balance
        ''' formula, while the wording uses it rounded to a whole number.
        ''' </summary>
        Private _time As Decimal
        Private _principal As Decimal
        Private _principalShowCents As Boolean
        ''' <summary>
        ''' Annual rate as a percentage, so 6 means 6%; CreateQuestion scales it by 0.01 to 0.06
        ''' before use.
        ''' </summary>
        Private _rate As Decimal
        ''' <summary>
        ''' _interest and _balance are outputs: CreateQuestion overwrites both from the other
        ''' inputs, so any values set beforehand are discarded.
        ''' </summary>
        Private _interest As Decimal
        Private _balance As Decimal
        ''' <summary>
        ''' Holds the already formatted answer string, identical to the text substituted into the
        ''' question for the unknown quantity.
        ''' </summary>
        Private _solution As String = String.Empty
        ''' <summary>
        ''' Stores a CompoundInterestHelpers.CompoundingRate value as an Integer; only the six
        ''' handled values yield a nonzero period count and a compounding word.
        ''' </summary>
        Private _compoundingRate As Integer

#End Region

#Region "Properties"


        ''' <summary>
        ''' Gets or sets the integer item index.
        ''' </summary>
        ''' <value>Integer value.</value>
        ''' <remarks></remarks>
        Public Property ItemIndex() As Integer
            Get
                Return _itemIndex
            End Get
            Set(ByVal value As Integer)
                _itemIndex = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the SolveFor property.
        ''' </summary>
        ''' <value>SolveFor property.</value>
        ''' <remarks></remarks>
        Public Property SolveFor() As Integer
            Get
                Return _solveFor
            End Get
            Set(ByVal value As Integer)
                _solveFor = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the problem template
        ''' </summary>
        ''' <value>Template.</value>
        ''' <remarks></remarks>
        Public Property ProblemTemplate() As String
            Get
                Return _problemTemplate
            End Get
            Set(ByVal value As String)
                _problemTemplate = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the problem text.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ProblemText() As String
            Get
                Return _problemText
            End Get
            Set(ByVal value As String)
                _problemText = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the time.
        ''' </summary>
        ''' <value>Decimal.</value>
        ''' <remarks></remarks>
        Public Property Time() As Decimal
            Get
                Return _time
            End Get
            Set(ByVal value As Decimal)
                _time = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the principal value.
        ''' </summary>
        ''' <value>Decimal value.</value>
        ''' <remarks></remarks>
        Public Property Principal() As Decimal
            Get
                Return _principal
            End Get
            Set(ByVal value As Decimal)
                _principal = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets whether the cents should show or not.
        ''' </summary>
        ''' <value>Boolean value.</value>
        ''' <remarks></remarks>
        Public Property PrincipalShowCents() As Boolean
            Get
                Return _principalShowCents
            End Get
            Set(ByVal value As Boolean)
                _principalShowCents = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the rate value.
        ''' </summary>
        ''' <value>Decimal value.</value>
        ''' <remarks></remarks>
        Public Property Rate() As Decimal
            Get
                Return _rate
            End Get
            Set(ByVal value As Decimal)
                ' No range check is made; zero or negative rates pass straight through to the
                ' formula in CreateQuestion.
                _rate = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the interest value.
        ''' </summary>
        ''' <value>Decimal value.</value>
        ''' <remarks></remarks>
        Public Property Interest() As Decimal
            Get
                Return _interest
            End Get
            Set(ByVal value As Decimal)
                _interest = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the balance value.
        ''' </summary>
        ''' <value>Decimal value.</value>
        ''' <remarks></remarks>
        Public Property Balance() As Decimal
            Get
                Return _balance
            End Get
            Set(ByVal value As Decimal)
                _balance = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the solution.
        ''' </summary>
        ''' <value>String.</value>
        ''' <remarks></remarks>
        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal value As String)
                _solution = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the CompoundingRate enumeration value.
        ''' </summary>
        ''' <value>Integer.</value>
        ''' <remarks></remarks>
        Public Property CompoundingRate() As Integer
            Get
                Return _compoundingRate
            End Get
            Set(ByVal value As Integer)
                _compoundingRate = value
            End Set
        End Property


#End Region

#Region "Methods"


        ''' <summary>
        ''' Creates the question by populating the values.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CreateQuestion()
            Dim formattedInterest As String = String.Empty
            Dim formattedOutstanding As String = String.Empty
            Dim formattedPrincipal As String = String.Empty
            Dim formattedCompoundRate As String = String.Empty
            Dim numberOfPeriods As Integer
            Dim formattedRate As String = String.Empty
            Dim formattedTime As String = String.Empty
            Dim ratePerPeriod As Decimal
            Dim rate As Decimal = 0


            ' The period count feeds both the division and the exponent on the next line, so it
            ' must be known first; for a CompoundingRate outside the handled cases it is 0, and
            ' the Decimal division by it throws DivideByZeroException.
            numberOfPeriods = GetNumberOfPeriods(CompoundingRate)

            'Convert the Rate to a percent
            rate = CDec(Me.Rate * 0.01)

            ' ratePerPeriod is the effective annual rate (1 + r/n)^n - 1, worked in Double: 6%
            ' monthly gives 1.005^12 - 1 ≈ 0.0616778. Balance then raises 1 + that rate to the
            ' power Time, so Principal 1000 for Time 2 gives 1000 × 1.0616778^2 ≈ 1127.16 and
            ' Interest ≈ 127.16; neither is rounded until formatting.
            ratePerPeriod = CDec((Math.Pow(CDbl(1 + (rate / numberOfPeriods)), numberOfPeriods)) - 1)

            'Calculate the Balance
            Balance = CDec(Me.Principal * Math.Pow(CDbl(1 + ratePerPeriod), CDbl(Time)))

            'Calculate the Interest
            Interest = Balance - Principal

            'Format Variables
            If Me.PrincipalShowCents = True Then
                ' FormatCurrency follows the current culture; with zero digits the shown principal
                ' is rounded (1234.56 becomes $1,235 in a dollar culture) while Balance and
                ' Interest were computed from the unrounded value.
                formattedPrincipal = FormatCurrency(Me.Principal, 2)
            Else
                formattedPrincipal = FormatCurrency(Me.Principal, 0)
            End If
            ' Produces the word, such as "monthly", that replaces <cp>.
            formattedCompoundRate = GetCompoundRate(CompoundingRate)
            ' CInt rounds Time to the nearest whole year, halves to even (2.5 becomes 2). Values 0
            ' to 9 are spelled (3 gives "three years", 1 gives "one year"), larger ones stay
            ' digits ("12 years"), and 0 spells as an empty word, giving " years".
            formattedTime = SmallNumToWord(CInt(Me.Time)) & " " & TimePlurality(CInt(Me.Time))
            ' The Decimal is concatenated in its current-culture string form, so 6.5 becomes
            ' "6.5%", with the decimal separator depending on the culture.
            formattedRate = Me.Rate & "%"

            ' Interest and balance always show two decimal places, rounding the unrounded results
            ' of the formula.
            formattedInterest = FormatCurrency(Me.Interest, 2)
            formattedOutstanding = FormatCurrency(Me.Balance, 2)

            'Set the ProblemText
            ProblemText = CompoundInterestUtilities.GetProblemText(formattedPrincipal, formattedRate, formattedTime, _
                                                                   formattedInterest, formattedOutstanding, formattedCompoundRate, _
                                                                   Me.ProblemTemplate)

            'Set the Solution
            Select Case Me.SolveFor
                ' Solution reuses the exact strings inserted into ProblemText, so the answer reads
                ' the same way as the question's figures; a SolveFor value not listed here leaves
                ' Solution as it was.
                Case CompoundInterestHelpers.SolveFor.interest
                    Solution = formattedInterest
                Case CompoundInterestHelpers.SolveFor.principal
                    Solution = formattedPrincipal
                Case CompoundInterestHelpers.SolveFor.time
                    Solution = formattedTime
                Case CompoundInterestHelpers.SolveFor.rate
                    Solution = formattedRate
                Case CompoundInterestHelpers.SolveFor.balance
                    Solution = formattedOutstanding
            End Select

        End Sub

        ''' <summary>
        ''' Maps the compounding enumeration to periods per year; any value not listed returns the
        ''' Integer default 0.
        ''' </summary>
        Private Function GetNumberOfPeriods(compoundingRate As Integer) As Integer
            Dim numberOfPeriods As Integer
            Select Case compoundingRate
                Case CompoundInterestHelpers.CompoundingRate.annually
                    numberOfPeriods = 1
                Case CompoundInterestHelpers.CompoundingRate.semiannually
                    numberOfPeriods = 2
                Case CompoundInterestHelpers.CompoundingRate.quarterly
                    numberOfPeriods = 4
                Case CompoundInterestHelpers.CompoundingRate.monthly
                    numberOfPeriods = 12
                Case CompoundInterestHelpers.CompoundingRate.weekly
                    numberOfPeriods = 52
                Case CompoundInterestHelpers.CompoundingRate.daily
                    numberOfPeriods = 365
            End Select
            Return numberOfPeriods
        End Function

        ''' <summary>
        ''' Maps the compounding enumeration to the word used for &lt;cp&gt;; any value not listed
        ''' returns an empty string.
        ''' </summary>
        Private Function GetCompoundRate(compoundingRate As Integer) As String
            Dim compoundRate As String = String.Empty
            Select Case compoundingRate
                Case CompoundInterestHelpers.CompoundingRate.annually
                    compoundRate = "annually"
                Case CompoundInterestHelpers.CompoundingRate.semiannually
                    compoundRate = "semiannually"
                Case CompoundInterestHelpers.CompoundingRate.quarterly
                    compoundRate = "quarterly"
                Case CompoundInterestHelpers.CompoundingRate.monthly
                    compoundRate = "monthly"
                Case CompoundInterestHelpers.CompoundingRate.weekly
                    compoundRate = "weekly"
                Case CompoundInterestHelpers.CompoundingRate.daily
                    compoundRate = "daily"
            End Select
            Return compoundRate
        End Function

        ''' <summary>
        ''' Spells out -9 through 9, with Trim removing the trailing space that NumberToWords
        ''' leaves; larger values are returned as digits. NumberToWords spells only positive values,
        ''' so -1 through -9 also come back as digits and 0 as an empty string.
        ''' </summary>
        Private Function SmallNumToWord(ByVal number As Integer) As String
            Dim subNumber As Integer
            subNumber = number
            Select Case subNumber
                Case -9 To 9
                    Return Trim(NumberToWords(number))
                Case Else
                    Return CStr(number)
            End Select
        End Function

        ''' <summary>
        ''' Only exactly 1 is singular; 0 and negative values read as "years".
        ''' </summary>
        Private Function TimePlurality(ByVal value As Integer) As String
            If value = 1 Then
                Return "year"
            Else
                Return "years"
            End If
        End Function


        ''' <summary>
        ''' Returns a string value with the number written out.
        ''' </summary>
        ''' <param name="number">The number to convert to a written word.</param>
        ''' <returns>String of written number word.</returns>
        ''' <remarks></remarks>
        Private Function NumberToWords(ByVal number As Integer) As String
            ' Recursive: each branch spells its leading part and recurses on the remainder, and
            ' each spelled word ends with a space, so results carry a trailing space for callers
            ' to trim. Returning an empty string for 0 lets remainders such as 40 Mod 10 add
            ' nothing.
            Dim subNumber As Integer = number
            Dim strNumber As String
            ' Indexed by number - 1, so index 0 is "one" and index 18 is "nineteen"; it covers 1
            ' through 19.
            Dim teens As String() = {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", _
                                    "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", _
                                    "seventeen", "eighteen", "nineteen"}
            ' Index 0 is "twenty"; the 20 To 99 branch subtracts 2 from the tens digit to reach
            ' it.
            Dim tens As String() = {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
            Dim ndx As Integer
            Dim spacer As String

            Select Case subNumber
                Case 0
                    Return String.Empty
                Case 1 To 19
                    Return teens(number - 1) & " "
                Case 20 To 99
                    ' For 47: 47 / 10 is 4.7 as a Double, truncation gives 4, minus 2 is index 2,
                    ' "forty"; the units digit "7" is not "0", so a hyphen joins it to "seven ",
                    ' giving "forty-seven ". For 40 the spacer is a space and the remainder is
                    ' empty, giving "forty ".
                    ndx = CInt(Fix(number / 10)) - 2
                    strNumber = CType(number, String)
                    spacer = String.Empty
                    If strNumber.Substring(1, 1) <> "0" Then
                        spacer = "-"
                    Else
                        spacer = " "
                    End If
                    Return tens(ndx) & spacer & NumberToWords(number Mod 10)
                Case 100 To 999
                    ' For 305: "three " & "hundred " & "five " gives "three hundred five "; no
                    ' "and" is inserted between the parts.
                    Return NumberToWords(number \ 100) & "hundred " & _
                        NumberToWords(number Mod 100)
                Case 1000 To 999999
                    ' For 12345: "twelve " & "thousand " & "three hundred " & "forty-five " gives
                    ' "twelve thousand three hundred forty-five ".
                    Return NumberToWords(number \ 1000) & "thousand " & _
                        NumberToWords(number Mod 1000)
                Case Else
                    ' Negative numbers and values of one million or more are returned as plain
                    ' digits, without a trailing space.
                    Return CType(number, String)
            End Select
        End Function


        ''' <summary>
        ''' Writes the current object to an XmlTextWriter.
        ''' </summary>
        ''' <param name="writer">XmlTextWriter object to which the object is written.</param>
        ''' <returns>XmlTextWriter object.</returns>
        ''' <remarks></remarks>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' A Nothing writer is ignored and Nothing is returned; otherwise the same writer comes
            ' back so calls can be chained.
            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")

                ' Only the index, the finished text and the solution are written, not the numeric
                ' inputs or the template, so CreateQuestion must already have run; ReadXml relies
                ' on this attribute order.
                writer.WriteAttributeString("itemIndex", ItemIndex.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("itemText", ProblemText)
                writer.WriteAttributeString("solution", Solution)

                writer.WriteEndElement()
            End If
            Return writer
        End Function


        ''' <summary>
        ''' Reads the XmlPathNodeIterator node and populates the current CompoundInterestValueSet.
        ''' </summary>
        ''' <param name="iterator">XPathNodeIterator that will be populated</param>
        ''' <remarks></remarks>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            ' iterator.Current is used without calling MoveNext, so the caller must already have
            ' positioned the iterator on a valueSet element.
            If Not iterator Is Nothing Then
                ' Attributes are read by position, not by name, in the order WriteXml writes them:
                ' itemIndex, itemText, solution.
                iterator.Current.MoveToFirstAttribute()
                Me.ItemIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

                iterator.Current.MoveToNextAttribute()
                ' Only ItemIndex, ProblemText and Solution are restored; Principal, Rate, Time and
                ' the derived values keep whatever this object already held.
                Me.ProblemText = iterator.Current.Value

                iterator.Current.MoveToNextAttribute()
                Me.Solution = iterator.Current.Value

                iterator.Current.MoveToNextAttribute()
            End If
        End Sub


        ''' <summary>
        ''' Clones a CompoundInterestValueSet object.
        ''' </summary>
        ''' <returns>CompoundInterestValueSet object.</returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As CompoundInterestValueSet
            ' MemberwiseClone gives an independent copy here because every field is a value type
            ' or a String, and Strings are immutable.
            copy = CType(Me.MemberwiseClone, CompoundInterestValueSet)
            Return copy
        End Function

#End Region

    End Class
End Namespace
