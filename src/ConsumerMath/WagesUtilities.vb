' Supplies the wages word-problem templates and the token substitution that turns a template into
' finished problem text. GetDefaultTemplates and GetSafetyProblemTemplate build
' WagesProblemTemplate objects. Their Text carries angle-bracket tokens, and their SolveFor names
' the column the answer comes from. GetProblemText then swaps each value token for a preformatted
' string. WagesValueSet.CreateQuestion fills the name tokens with random names first and passes
' the rest to GetProblemText, so the fixed names here fill only tokens still left.
Option Strict On
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.WordProblems

Namespace ConsumerMath

Module WagesUtilities

#Region "Members"

    ''' <summary>
    ''' Created once, when the module is first used, and exposed read-only by ProblemNames; callers
    ''' can still add or remove entries, because only the reference is fixed.
    ''' </summary>
    Private _problemNames As TCollection(Of ProblemName) = New TCollection(Of ProblemName)

#End Region

#Region "Properties"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the name nouns for the problem generator.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public ReadOnly Property ProblemNames() As TCollection(Of ProblemName)
        Get
            Return _problemNames
        End Get
    End Property

#End Region

#Region "Methods"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Declares problem template collection and fills it with problem templates.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Function GetDefaultTemplates() As TCollection(Of WagesProblemTemplate)
        ' Tokens used below: <nm> and <nf> take a male or female name, <hr> the hourly rate, <hw>
        ' the hours in words, <gp> gross pay, <np> net pay, <d> the deduction amount and <dp> the
        ' deduction percent. The eight templates solve for gross pay, net pay, hourly rate or
        ' hours worked; none solves for DeductionRate or Deductions.
        Dim problemTemplates As New TCollection(Of WagesProblemTemplate)
        Dim problemTemplate As WagesProblemTemplate

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "How much will <nm> earn if he earns <hr> per hour and works <hw>?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.GrossPay
        problemTemplates.Add(problemTemplate)

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "<nf> baby-sat for <hw> over two weeks. She earned <hr> an hour. What was her gross pay?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.GrossPay
        problemTemplates.Add(problemTemplate)

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "How much will <nf> earn if she earns <hr> for each hour worked, works <hw>, and has payroll deductions of <d>?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.NetPay
        problemTemplates.Add(problemTemplate)

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "What is <nm>'s net pay if he earns <hr> for each hour worked, works <hw>, and has payroll deductions of <dp>?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.NetPay
        problemTemplates.Add(problemTemplate)

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "<nf>'s gross pay is <gp>. After deductions of <dp> what is her net pay?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.NetPay
        problemTemplates.Add(problemTemplate)

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "If <nm> earns <np> after deductions of <d> and after working <hw> what is the hourly rate?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.HourlyRate
        problemTemplates.Add(problemTemplate)

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "If <nf> earns <gp> after working <hw> what is the hourly rate?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.HourlyRate
        problemTemplates.Add(problemTemplate)

        problemTemplate = New WagesProblemTemplate
        problemTemplate.Text = "<nm>'s net pay is <np> after deductions of <d>. He makes <hr> per hour. How many hours did he work?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.HoursWorked
        problemTemplates.Add(problemTemplate)

        ' The built list is returned through its Clone, cast back to the typed collection because
        ' Clone returns Object.
        Return CType(problemTemplates.Clone(), TCollection(Of WagesProblemTemplate))
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Builds the Safety Worksheet problem template.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Function GetSafetyProblemTemplate() As WagesProblemTemplate
        ' Same wording as the first default template but without "per hour", and it also solves
        ' for gross pay; it is returned as a clone cast back from Object.
        Dim problemTemplate As WagesProblemTemplate = New WagesProblemTemplate

        problemTemplate.Text = "How much will <nm> earn if he earns <hr> and works <hw>?"
        problemTemplate.Active = True
        problemTemplate.SolveFor = WagesValueSet.SolveForColumn.GrossPay

        Return CType(problemTemplate.Clone, WagesProblemTemplate)
    End Function

    ''' <summary>
    ''' Each Regex.Replace call swaps every occurrence of its token, so a token used twice is filled
    ''' twice. For example, with hoursWorked "five hours", the text "works &lt;hw&gt;" becomes
    ''' "works five hours".
    ''' </summary>
    Public Function GetProblemText(ByVal grossPay As String, ByVal netPay As String, ByVal hourlyRate As String, ByVal hoursWorked As String, ByVal deductionsPercent As String, ByVal deductions As String, ByVal template As String) As String
        ' Declare variable.
        Dim problemText As String = String.Empty

        ' Initialize variables.
        problemText = template

        ' Replace tokens with their text values.
        problemText = Regex.Replace(problemText, "<gp>", grossPay)
        ' "<d>" cannot match inside "<dp>" because the closing bracket must directly follow the d,
        ' so the order of the two deduction lines does not change the result.
        problemText = Regex.Replace(problemText, "<np>", netPay)
        problemText = Regex.Replace(problemText, "<hr>", hourlyRate)
        problemText = Regex.Replace(problemText, "<hw>", hoursWorked)
        problemText = Regex.Replace(problemText, "<dp>", deductionsPercent)
        problemText = Regex.Replace(problemText, "<d>", deductions)
        ' Name tokens get these fixed names only if they are still in the text here;
        ' CreateQuestion has already replaced them with random names before calling in.
        problemText = Regex.Replace(problemText, "<n>", "John")
        problemText = Regex.Replace(problemText, "<nm>", "John")
        problemText = Regex.Replace(problemText, "<nf>", "Jane")
        problemText = StringUtilities.CapitalizeText(problemText)

        Return problemText
    End Function

#End Region

End Module
End Namespace
