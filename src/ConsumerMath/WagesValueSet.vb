' Holds one wages word problem: its inputs, its generated text and its answer, plus the steps that
' produce them. A caller sets HourlyRate, HoursWorked, DeductionRate, ProblemTemplate, SolveFor
' and ProblemNames, then calls CreateQuestion. CreateQuestion computes gross pay, deductions and
' net pay, and formats each as text. It fills the template's name tokens from ProblemNames and its
' value tokens through WagesUtilities.GetProblemText, then copies one formatted value into
' Solution. Only ItemIndex, ProblemText and Solution go to and come back from XML; the numeric
' inputs are not kept there.
Option Strict Off
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.WordProblems
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Namespace ConsumerMath

Public Class WagesValueSet
    Implements ICloneable

#Region "Nested Types"

    ''' <summary>
    ''' SolveFor stores one of these values as a plain Integer; GrossPay is 0 and the others follow
    ''' in declared order, 1 through 5.
    ''' </summary>
    Public Enum SolveForColumn
        GrossPay = 0
        NetPay
        HourlyRate
        HoursWorked
        DeductionRate
        Deductions
    End Enum

#End Region
#Region "Members"

    Private Shared m_random As New Random

    ''' <summary>
    ''' Computed by CreateQuestion from the public inputs and used only as working values; no
    ''' property exposes them.
    ''' </summary>
    Private m_grossPay As Decimal
    Private m_netPay As Decimal
    Private m_deductions As Decimal

    Private _itemIndex As Integer
    ''' <summary>
    ''' Source of the random names; each instance starts with its own empty collection until
    ''' ProblemNames is assigned.
    ''' </summary>
    Private _problemNames As New TCollection(Of ProblemName)
    ''' <summary>
    ''' Held as Integer rather than SolveForColumn, so CreateQuestion's Select Case compares it
    ''' against the enum values; a number outside 0 to 5 matches no case and leaves Solution as it
    ''' was.
    ''' </summary>
    Private _solveFor As Integer
    Private _problemTemplate As String = String.Empty
    Private _problemText As String = String.Empty
    Private _hoursWorked As Decimal
    Private _hourlyRate As Decimal
    Private _deductionRate As Decimal
    Private _solution As String = String.Empty

#End Region

#Region "Properties"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the index of this item in its collection.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property

    Public Property ProblemNames() As TCollection(Of ProblemName)
        Get
            Return _problemNames
        End Get
        Set(ByVal Value As TCollection(Of ProblemName))
            _problemNames = Value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the column to solve for.
    ''' </summary>
    ''' 
    ''' <value>Enumerated value of column to solve for</value>
    ''' ----------------------------------------------------------------------------
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the ProblemTemplate string.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal Value As String)
            _problemTemplate = Value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' The wages problem text.
    ''' </summary>
    ''' 
    ''' <value>Wages problem.</value>
    ''' ----------------------------------------------------------------------------
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal Value As String)
            _problemText = Value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the number of hours worked.
    ''' </summary>
    ''' 
    ''' <value>Number of hours worked</value>
    ''' ----------------------------------------------------------------------------
    Public Property HoursWorked() As Decimal
        Get
            Return _hoursWorked
        End Get
        Set(ByVal Value As Decimal)
            _hoursWorked = Value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the employee's hourly wage rate.
    ''' </summary>
    ''' 
    ''' <value>Hourly wage rate</value>
    ''' ----------------------------------------------------------------------------
    Public Property HourlyRate() As Decimal
        Get
            Return _hourlyRate
        End Get
        Set(ByVal Value As Decimal)
            _hourlyRate = Value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the employee's deduction rate.
    ''' </summary>
    ''' 
    ''' <value>Deduction rate.</value>
    ''' ----------------------------------------------------------------------------
    Public Property DeductionRate() As Decimal
        Get
            Return _deductionRate
        End Get
        Set(ByVal Value As Decimal)
            _deductionRate = Value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the solution.
    ''' </summary>
    ''' 
    ''' <value>Solution to the problem.</value>
    ''' ----------------------------------------------------------------------------
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property

#End Region

#Region "Methods"

#Region "Public Methods"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates question & its answer.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Sub CreateQuestion()
        ' Declarations.
        Dim grossPayString As String = String.Empty
        Dim hoursWorkedString As String
        Dim hourlyRateString As String
        Dim netPayString As String = String.Empty
        Dim deductionsPercent As String
        Dim deductions As String

        ' Initialization.
        hoursWorkedString = String.Empty
        hourlyRateString = String.Empty
        deductionsPercent = String.Empty
        deductions = String.Empty

        ' Calculate answer.
        m_grossPay = HourlyRate * HoursWorked
        ' Gross pay is an exact Decimal product, while the deduction goes through Double with
        ' DeductionRate read as a percent. For example, a rate of 8.50 for 12 hours gives gross
        ' 102.00; a DeductionRate of 10 gives 102 × 0.1 = 10.20 in deductions and 91.80 net.
        m_deductions = CDec(CDbl(m_grossPay) * (CDbl(DeductionRate) * 0.01))
        m_netPay = m_grossPay - m_deductions

        ' Format answer.
        hourlyRateString = FormatCurrency(HourlyRate, 2)
        ' CInt rounds the hours to a whole number, with halves going to even (2.5 gives 2), while
        ' gross pay above used the unrounded value. Values from -9 to 9 become words and others
        ' stay as digits: 1 gives "one hour", 5 gives "five hours" and 12 gives "12 hours".
        hoursWorkedString = SmallNumToWord(CInt(HoursWorked)) + " " + TimePlurality(CInt(HoursWorked))
        ' Joining a Decimal to a string uses the current culture, so 7.5 shows as "7.5%" where the
        ' decimal separator is a period.
        deductionsPercent = DeductionRate & "%"
        deductions = FormatCurrency(m_deductions, 2)
        grossPayString = FormatCurrency(m_grossPay, 2)
        netPayString = FormatCurrency(m_netPay, 2)

        ' Build the problem text.
        ProblemText = ProblemTemplate
        ' Each name function runs once per Replace call, so every occurrence of the same token in
        ' one template gets the same name; <n>, <nm> and <nf> each draw from their own scramble.
        ProblemText = Regex.Replace(ProblemText, "<n>", GetRandomName)
        ProblemText = Regex.Replace(ProblemText, "<nm>", GetRandomMaleName)
        ProblemText = Regex.Replace(ProblemText, "<nf>", GetRandomFemaleName)
        ProblemText = WagesUtilities.GetProblemText(grossPayString, netPayString, hourlyRateString, hoursWorkedString, deductionsPercent, deductions, ProblemText)

        ' Set solution.
        Select Case SolveFor
            Case SolveForColumn.GrossPay
                Solution = grossPayString
            Case SolveForColumn.NetPay
                Solution = netPayString
            Case SolveForColumn.HourlyRate
                Solution = hourlyRateString
            Case SolveForColumn.HoursWorked
                Solution = hoursWorkedString
            Case SolveForColumn.DeductionRate
                Solution = deductionsPercent
            Case SolveForColumn.Deductions
                Solution = deductions
        End Select
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Takes the name at the first index of a scrambled index list over ProblemNames, with no
    ''' gender filter; an empty name falls back to "John".
    ''' </summary>
    Private Function GetRandomName() As String
        ' Declarations.
        Dim order As TCollection(Of Integer)
        Dim name As String = String.Empty

        order = Utilities.GetScrambledIntegers(ProblemNames.Count)
        name = ProblemNames.Item(order.Item(0)).Name
        If name = String.Empty Then
            name = "John"
        End If

        Return name
    End Function

    ''' <summary>
    ''' Walks the scrambled indexes and takes the first entry whose lowercased Gender equals "male",
    ''' so the case of the stored gender does not matter. If nothing matches, or the match has an
    ''' empty name, the result is "John".
    ''' </summary>
    Private Function GetRandomMaleName() As String
        ' Declarations.
        Dim order As TCollection(Of Integer)
        Dim name As String = String.Empty
        Dim nouns As Integer

        order = Utilities.GetScrambledIntegers(ProblemNames.Count)
        For nouns = 0 To order.Count - 1
            If ProblemNames.Item(order.Item(nouns)).Gender.ToLower = "male" Then
                name = ProblemNames.Item(order.Item(nouns)).Name
                Exit For
            End If
        Next
        If name = String.Empty Then
            name = "John"
        End If

        Return name
    End Function

    ''' <summary>
    ''' Works like GetRandomMaleName but looks for "female" and falls back to "Jane".
    ''' </summary>
    Private Function GetRandomFemaleName() As String
        ' Declarations.
        Dim order As TCollection(Of Integer)
        Dim name As String = String.Empty
        Dim nouns As Integer

        order = Utilities.GetScrambledIntegers(ProblemNames.Count)
        For nouns = 0 To order.Count - 1
            If ProblemNames.Item(order.Item(nouns)).Gender.ToLower = "female" Then
                name = ProblemNames.Item(order.Item(nouns)).Name
                Exit For
            End If
        Next
        If name = String.Empty Then
            name = "Jane"
        End If

        Return name
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Convert any number from -9 to 9 to written form.
    ''' </summary>
    ''' 
    ''' <returns>Written form of number.</returns>
    ''' ----------------------------------------------------------------------------
    Private Function SmallNumToWord(ByVal number As Integer) As String
        ' Trim removes the trailing space NumberToWords leaves after each word. Zero comes back
        ' empty from NumberToWords and stays empty here, while -3 falls to that method's Case Else
        ' and returns as "-3".
        Select Case number
            Case -9 To 9
                Return Trim(NumberToWords(number))
            Case Else
                Return CStr(number)
        End Select
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Determines if the noun is singular or plural based on value.
    ''' </summary>
    ''' 
    ''' <returns>Singular or plural name of the noun.</returns>
    ''' ----------------------------------------------------------------------------
    Private Function TimePlurality(ByVal value As Integer) As String
        If value = 1 Then
            Return "hour"
        Else
            Return "hours"
        End If
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Convert any number from 0 to 999,999 to written form.
    ''' </summary>
    ''' 
    ''' <returns>Written form of number.</returns>
    ''' ----------------------------------------------------------------------------
    Private Function NumberToWords(ByVal number As Integer) As String
        ' Exit case.
        Select Case number
            ' Zero yields an empty string so round tens and hundreds add no extra word: 40 gives
            ' "forty " and 300 gives "three hundred ".
            Case 0
                Return (String.Empty)
            Case 1 To 19
                Dim ones As String() = {"one", "two", "three", "four", "five", "six", _
                    "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", _
                    "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", _
                    "nineteen"}
                ' Every word ends in a space that the caller trims; 7 reads ones(6), giving "seven
                ' ".
                Return (ones(number - 1) & " ")
            Case 20 To 99
                Dim tens As String() = New String() {"twenty", "thirty", "forty", _
                        "fifty", "sixty", "seventy", "eighty", "ninety"}
                ' Fix(number / 10) - 2 maps 20-29 to index 0 and 90-99 to index 7; for 45 it is 4
                ' - 2 = 2, which selects "forty".
                Dim strTens As Integer = Fix(number / 10) - 2

                'Determine one or two word number.
                Dim workString As String = CStr(number)
                Dim word As String = String.Empty
                ' The second digit picks the joiner: 45 gets "-" and becomes "forty-five ", while
                ' 40 gets " " and, because the 0 adds nothing, becomes "forty ".
                If workString.Substring(1, 1) <> "0" Then
                    word = "-"
                Else
                    word = " "
                End If

                Return tens(strTens) & word & NumberToWords(number Mod 10)
            Case 100 To 999
                ' Recursion splits off the hundreds and the remainder: 345 gives "three " &
                ' "hundred " & "forty-five ".
                Dim hundreds As Integer = Fix(number / 100)
                Dim remainder As Integer = number Mod 100
                Return NumberToWords(hundreds) & "hundred " & _
                        NumberToWords(remainder)
            Case 1000 To 999999
                ' Same split at the thousands: 2345 gives "two " & "thousand " & "three hundred
                ' forty-five ".
                Dim thousands As Integer = Fix(number / 1000)
                Dim remainder As Integer = number Mod 1000
                Return NumberToWords(thousands) & "thousand " & _
                        NumberToWords(remainder)
            ' Negative numbers and values of a million or more come back as digits.
            Case Else
                Return CStr(number)
        End Select
    End Function

#End Region

#Region "XML Serialization Interface"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Writes label & problem info to XML.
    ''' </summary>
    ''' 
    ''' <param name="writer">XmlTextWriter element to write to.</param>
    ''' ----------------------------------------------------------------------------
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' Attributes are written in the order itemIndex, itemText, solution, and ReadXml depends
        ' on that order. A Nothing writer gets nothing written and is returned as is.
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")
            ' The index is written with the invariant culture so the text is the same on every
            ' machine.
            writer.WriteAttributeString("itemIndex", ItemIndex.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("itemText", ProblemText)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Reads label & problem info from XML.
    ''' </summary>
    ''' 
    ''' <param name="iterator">XPathNodeIterator to get values from.</param>
    ''' ----------------------------------------------------------------------------
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            ' Attributes are read by position, not by name: the first goes to ItemIndex, the
            ' second to ProblemText and the third to Solution, matching the order WriteXml uses.
            iterator.Current.MoveToFirstAttribute()
            ItemIndex = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ProblemText = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
        End If
    End Sub

#End Region
#Region "ICloneable Interface"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a copy of the value set object.
    ''' </summary>
    ''' 
    ''' <returns>Value set object.</returns>
    ''' ----------------------------------------------------------------------------
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies fields one by one, so the clone shares the original's
        ' ProblemNames collection; names added or removed through one show up in the other.
        Return MemberwiseClone()
    End Function

#End Region

#End Region

End Class
End Namespace
