' Models one number-notation exercise: a Decimal Number and a Task string go in, and
' CalculateSolution fills in the standard, word, expanded, full expanded or place value form. It
' also picks which of those forms is the expected answer. Number and Task are set directly or by
' ReadXml. WriteXml and ReadXml store only those two inputs, so CalculateSolution must run again
' after reading before any derived property is used. The private helpers are pure string builders
' driven by the Decimal value and share no state with each other.
#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports Statements "

Imports System.Globalization
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

#End Region

''' <summary>
''' Every field is a String, Decimal or Boolean, so the shallow copy made by Clone gives an instance
''' whose values change independently of the source.
''' </summary>
Public Class ExpandedNotationValueSet
  Implements ICloneable

  ''' <summary>
  ''' Does nothing, so Task starts as an empty string and every other string property stays Nothing
  ''' until CalculateSolution or the caller assigns it.
  ''' </summary>
  Public Sub New()

  End Sub

  ''' <summary>
  ''' A short descriptive name of the task.
  ''' </summary>
  Private _task As String = String.Empty
  ''' <summary>
  ''' CalculateSolution matches this against eight exact, case-sensitive phrases; any other value
  ''' leaves Words, Expanded, FullExpanded, PlaceValue, Solution and SolutionIsNumber as they were.
  ''' </summary>
  Public Property Task() As String
    Get
      Return _task
    End Get
    Set(ByVal value As String)
      _task = value
    End Set
  End Property
  Private _number As Decimal
  ''' <summary>
  ''' The only numeric input; every representation is derived from it, and it is the value WriteXml
  ''' saves in invariant culture.
  ''' </summary>
  Public Property Number() As Decimal
    Get
      Return _number
    End Get
    Set(ByVal value As Decimal)
      _number = value
    End Set
  End Property
  Private _standard As String
  ''' <summary>
  ''' Overwritten on every CalculateSolution call with Number formatted for the current culture.
  ''' </summary>
  Public Property Standard() As String
    Get
      Return _standard
    End Get
    Set(ByVal value As String)
      _standard = value
    End Set
  End Property
  Private _words As String
  Public Property Words() As String
    Get
      Return _words
    End Get
    Set(ByVal value As String)
      _words = value
    End Set
  End Property
  Private _expanded As String
  Public Property Expanded() As String
    Get
      Return _expanded
    End Get
    Set(ByVal value As String)
      _expanded = value
    End Set
  End Property
  Private _fullExpanded As String
  Public Property FullExpanded() As String
    Get
      Return _fullExpanded
    End Get
    Set(ByVal value As String)
      _fullExpanded = value
    End Set
  End Property
  Private _placeValue As String
  Public Property PlaceValue() As String
    Get
      Return _placeValue
    End Get
    Set(ByVal value As String)
      _placeValue = value
    End Set
  End Property
  Private _solution As String
  Public Property Solution() As String
    Get
      Return _solution
    End Get
    Set(ByVal value As String)
      _solution = value
    End Set
  End Property
  ''' <summary>
  ''' Always equals Standard after CalculateSolution, whatever the task.
  ''' </summary>
  Private _numberSolution As String
  Public Property NumberSolution() As String
    Get
      Return _numberSolution
    End Get
    Set(ByVal value As String)
      _numberSolution = value
    End Set
  End Property
  ''' <summary>
  ''' Holds the non-standard form for the current task (words, expanded, full expanded or place
  ''' value), whichever direction the task runs.
  ''' </summary>
  Private _expandedSolution As String
  Public Property ExpandedSolution() As String
    Get
      Return _expandedSolution
    End Get
    Set(ByVal value As String)
      _expandedSolution = value
    End Set
  End Property
  ''' <summary>
  ''' True when Solution is the standard numeral, meaning the task asks the student to write a
  ''' number rather than a notation.
  ''' </summary>
  Private _solutionIsNumber As Boolean
  Public Property SolutionIsNumber() As Boolean
    Get
      Return _solutionIsNumber
    End Get
    Set(ByVal value As Boolean)
      _solutionIsNumber = value
    End Set
  End Property
#Region " Methods "

  ''' <summary>
  ''' Calculates the solution (correct answer).
  ''' </summary>
  Public Sub CalculateSolution()
    'we want to calculate all these so we can show all of them on the page even if not for webgrader mode
    Standard = MyMath.Utilities.NumberToCurrentCultureFormat(Number)
    ' Standard is assigned before the Select so that the "to Standard" cases below can copy it
    ' into Solution.
    NumberSolution = Standard
    ' Each pair of cases builds the same representation; only Solution and SolutionIsNumber
    ' differ, depending on whether the answer is that representation or the standard numeral.
    Select Case Task
      Case "Standard to Words"
        Words = NumberToWords(Number)
        ExpandedSolution = Words
        Solution = Words
        SolutionIsNumber = False
      Case "Words to Standard"
        Words = NumberToWords(Number)
        ExpandedSolution = Words
        Solution = Standard
        SolutionIsNumber = True
      Case "Standard to Expanded"
        Expanded = AcquireExpanded(Number)
        ExpandedSolution = Expanded
        Solution = Expanded
        SolutionIsNumber = False
      Case "Expanded to Standard"
        Expanded = AcquireExpanded(Number)
        ExpandedSolution = Expanded
        Solution = Standard
        SolutionIsNumber = True
      Case "Standard to Full Expanded"
        FullExpanded = AcquireFullExpanded(Number)
        ExpandedSolution = FullExpanded
        Solution = FullExpanded
        SolutionIsNumber = False
      Case "Full Expanded to Standard"
        FullExpanded = AcquireFullExpanded(Number)
        ExpandedSolution = FullExpanded
        Solution = Standard
        SolutionIsNumber = True
      Case "Standard to Place Value"
        PlaceValue = AcquirePlaceValue(Number)
        ExpandedSolution = PlaceValue
        Solution = PlaceValue
        SolutionIsNumber = False
      Case "Place Value to Standard"
        PlaceValue = AcquirePlaceValue(Number)
        ExpandedSolution = PlaceValue
        Solution = Standard
        SolutionIsNumber = True
    End Select
  End Sub

#Region " Number To Words Methods "

  ''' <summary>
  ''' Whole part and fraction are worded separately and then joined with "and". For 5673.26 the
  ''' whole part gives "five thousand six hundred seventy-three " and the fraction 0.26 gives
  ''' "twenty-six hundredths", so the result is "five thousand six hundred seventy-three and
  ''' twenty-six hundredths".
  ''' </summary>
  Private Function NumberToWords(ByVal value As Decimal) As String
    'Create an instance of the number (long value) which
    'contains digits before decimal point
    Dim wholeNo As Long = CType(Fix(value), Long)
    'Create the decimal number (decimal value) which contains the deciamls value
    'after the decimal point
    Dim points As Decimal

    'If the number passed has value after the decimal point
    'then convert its value to the integer value
    'For example:
    'passed value is 5673.26
    'points = 0.26
    'wholeno = 5673 etc.

    'value passed is converted to its wordform using the IntegerValueToWords Function.
    Dim wholeNoStr As String = IntegerValueToWords(wholeNo)
    ' When the whole part is at least 1, value is less than twice wholeNo, so the remainder is
    ' just the fractional part: 12.5 Mod 12 gives 0.5. Below 1 the value itself is the fraction.
    If wholeNo > 0 Then
      points = value Mod wholeNo
    Else
      points = value
    End If
    Dim pointsStr As String = String.Empty
    ' The length of the fraction's text, such as 3 for "0.5" or 4 for "0.26", selects tenths,
    ' hundredths or thousandths. A fraction with more digits matches no case, and pointsStr stays
    ' empty.
    If points > 0 Then
      'The decimal part of the passed value is tested now.
      'Here each digit after the decimal point is calculated
      Select Case CStr(points).Length
        Case 3 '1 decimal point (.5) so multiply by 10 to get tenths
          pointsStr &= IntegerValueToWords(CType(points * 10, Long))
          ' IntegerValueToWords returns "one " for 1, so this test makes only a single tenth
          ' singular; no other word for 1 to 9 starts with "one".
          If pointsStr.Substring(0, 3) = "one" Then
            pointsStr &= "tenth"
          Else
            pointsStr &= "tenths"
          End If
        Case 4 '2 decimal points (.05) so multiply by 100 to get hundredths
          pointsStr &= IntegerValueToWords(CType(points * 100, Long))
          If pointsStr.Substring(0, 3) = "one" Then
            pointsStr &= "hundredth"
          Else
            pointsStr &= "hundredths"
          End If
        Case 5 '3 decimal points (.005) so multiply by 1000 to get thousandths
          pointsStr &= IntegerValueToWords(CType(points * 1000, Long))
          ' Unlike the tenths and hundredths checks, this compares the whole string, so only
          ' exactly one thousandth becomes singular.
          If pointsStr = "one " Then
            pointsStr &= "thousandth"
          Else
            pointsStr &= "thousandths"
          End If
      End Select
    End If
    Dim fullNumberStr As String = String.Empty
    ' A zero whole part (0.7 gives "seven tenths") or a zero fraction drops the "and"; if both are
    ' empty, the result is an empty string.
    If wholeNoStr = String.Empty Then
      fullNumberStr = pointsStr
    ElseIf pointsStr = String.Empty Then
      fullNumberStr = wholeNoStr
    Else
      ' wholeNoStr already ends in a space, so no extra separator is needed before "and ".
      fullNumberStr = wholeNoStr & "and " & pointsStr
    End If
    Return fullNumberStr
  End Function

  ''' <summary>
  ''' Recursive conversion of a whole number to lowercase words. Each non-empty result ends with a
  ''' trailing space, which the callers rely on when concatenating pieces.
  ''' </summary>
  Private Function IntegerValueToWords(ByVal value As Long) As String
    'Check the passed parameter for the valid value. Test Wether the number
    'is equal to 0 or not. If number = 0 then the function returns an empty
    'String
    If value = 0 Then
      ' Returning empty for zero lets the recursive calls drop zero remainders, so 300 becomes
      ' "three hundred " rather than ending in a zero word.
      Return String.Empty
    End If

    'Otherwise an array of digits in words is declared. Each digit in word form
    'is stored in array for each corresponding index position.
    'For example: Strings contains "One" at 0, "Two" at 1 etc.
    'Similarly Array contains all tens like Twenty, Thirty etc
    'Here Index position 0=Twenty, 1=Thirty, 2=Forty etc
    Dim Strings As String()
    Dim Places As String()

    'Select case is used to test wether the number passed is less than 20
    'or is between 20 & 99 or greater. The desired string in words
    'is returned.
    'For example, Single digit like 1 returns "One"
    'Number between 10 & 19 like 12 returns "Twelve"
    'Number like 25 returns "Twenty-Five".

    Select Case value
      Case 1 To 19
        Strings = New String() {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
        ' value is 1 to 19 here, so value - 1 is a valid index: 12 selects "twelve".
        Return Strings(CType(value - 1, Integer)) & " "
      Case 20 To 99
        Places = New String() {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
        ' Dividing by 10 and subtracting 2 maps the tens digit to the array: 47 gives 4.7,
        ' truncated to 4, minus 2 is index 2, "forty".
        Dim place As Integer = CInt(Fix(value / 10)) - 2
        Dim numberStr As String = CStr(value)
        Dim concatenate As String = String.Empty
        ' The second character is the ones digit; a nonzero digit gets a hyphen, as in
        ' "forty-seven ", while 40 becomes "forty" plus a space plus the empty result for zero.
        If numberStr.Substring(1, 1) <> "0" Then
          concatenate = "-"
        Else
          concatenate = " "
        End If
        Return Places(place) & concatenate & IntegerValueToWords(value Mod 10)
      Case 100 To 999
        ' Each scale case words the leading group recursively, adds the scale name, then words the
        ' remainder: 305 gives "three hundred " & "five ".
        Return IntegerValueToWords(value \ 100) & "hundred " & IntegerValueToWords(value Mod 100)
      Case 1000 To 999999
        ' 12345 gives "twelve " & "thousand " & "three hundred forty-five ".
        Return IntegerValueToWords(value \ 1000) & "thousand " & IntegerValueToWords(value Mod 1000)
      Case 1000000 To 999999999
        Return IntegerValueToWords(value \ 1000000) & "million " & IntegerValueToWords(value Mod 1000000)
      Case 1000000000 To 999999999999
        Return IntegerValueToWords(value \ 1000000000) & "billion " & IntegerValueToWords(value Mod 1000000000)
      Case 1000000000000 To 999999999999999
        Return IntegerValueToWords(value \ 1000000000000) & "trillion " & IntegerValueToWords(value Mod 1000000000000)
      ' Values of a quadrillion or more, and negative values, come back as plain digits rather
      ' than words.
      Case Else
        Return CStr(value)
    End Select
  End Function

#End Region

#Region " Expanded Methods "

  ''' <summary>
  ''' Calculates the expanded notation of a number.
  ''' </summary>
  ''' <param name="value">The decimal number to be evaluated.</param>
  Private Shared Function AcquireExpanded(ByVal value As Decimal) As String
    Dim temp As String = String.Empty
    Dim numberValue As String = String.Empty
    Dim combinedExpressions As New StringBuilder
    Dim multiplicationFactor As Decimal
    Dim numberPlaces As Integer
    Dim solveValue As Decimal
    Dim numberOfDecimalPlaces As Integer
    ' The loop bound is the count of characters in the value's text other than a '.', which is
    ' enough passes to reach every nonzero digit; spare passes hit the zero case and add nothing.
    numberValue = CStr(value)
    numberOfDecimalPlaces = numberValue.Length
    Dim indexOfDecimal As Integer = numberValue.IndexOf(CType(".", Char))
    If indexOfDecimal <> -1 Then
      numberOfDecimalPlaces -= 1
    End If

    For numberPlaces = 0 To numberOfDecimalPlaces - 1
      ' Each pass finds the largest place the remaining value reaches, takes its leading digit
      ' times that place, and subtracts it. A zero digit is skipped because the next pass jumps
      ' straight to the next smaller nonzero place.
      Select Case value
        Case Is >= 1000000000000D
          multiplicationFactor = CInt(Fix(value / 1000000000000D))
          solveValue = multiplicationFactor * 1000000000000D
        Case Is >= 100000000000D
          multiplicationFactor = CInt(Fix(value / 100000000000D))
          solveValue = multiplicationFactor * 100000000000D
        Case Is >= 10000000000D
          multiplicationFactor = CInt(Fix(value / 10000000000D))
          solveValue = multiplicationFactor * 10000000000D
        Case Is >= 1000000000D
          multiplicationFactor = CInt(Fix(value / 1000000000D))
          solveValue = multiplicationFactor * 1000000000D
        Case Is >= 100000000D
          multiplicationFactor = CInt(Fix(value / 100000000D))
          solveValue = multiplicationFactor * 100000000D
        Case Is >= 10000000D
          multiplicationFactor = CInt(Fix(value / 10000000D))
          solveValue = multiplicationFactor * 10000000D
        Case Is >= 1000000D
          multiplicationFactor = CInt(Fix(value / 1000000D))
          solveValue = multiplicationFactor * 1000000D
        Case Is >= 100000D
          multiplicationFactor = CInt(Fix(value / 100000D))
          solveValue = multiplicationFactor * 100000D
        Case Is >= 10000D
          multiplicationFactor = CInt(Fix(value / 10000D))
          solveValue = multiplicationFactor * 10000D
        Case Is >= 1000D
          multiplicationFactor = CInt(Fix(value / 1000D))
          solveValue = multiplicationFactor * 1000D
        Case Is >= 100D
          multiplicationFactor = CInt(Fix(value / 100D))
          solveValue = multiplicationFactor * 100D
        Case Is >= 10D
          multiplicationFactor = CInt(Fix(value / 10D))
          solveValue = multiplicationFactor * 10D
        Case Is >= 1D
          multiplicationFactor = CInt(Fix(value))
          solveValue = multiplicationFactor * 1D
        Case Is >= 0.1D
          Dim tenthsDecimal As Decimal
          tenthsDecimal = value * 10D
          multiplicationFactor = Fix(tenthsDecimal)
          ' 10 ^ -1 is evaluated as a Double, so the product is converted back to Decimal; the
          ' same holds for the hundredths and thousandths cases.
          solveValue = CDec(multiplicationFactor * 10 ^ -1)
        Case Is >= 0.01D
          Dim hundredthsDecimal As Decimal
          hundredthsDecimal = value * 100D
          multiplicationFactor = Fix(hundredthsDecimal)
          solveValue = CDec(multiplicationFactor * 10 ^ -2)
        Case Is >= 0.001D
          Dim thousandthsDecimal As Decimal
          thousandthsDecimal = value * 1000D
          multiplicationFactor = Fix(thousandthsDecimal)
          solveValue = CDec(multiplicationFactor * 10 ^ -3)
        ' Once the remaining value is exactly zero, solveValue is set to 0 so the check below adds
        ' nothing on the leftover passes.
        Case Is = 0
          solveValue = 0
      End Select

      ' Worked through for 305.2: four passes give 300, then 5, then 0.2, then zero, so the
      ' builder holds " + 300 + 5 + 0.2", each term formatted for the current culture.
      If solveValue <> 0 Then
        temp = MyMath.Utilities.NumberToCurrentCultureFormat(solveValue)
        combinedExpressions.Append(" + " & temp)
        value -= solveValue
      End If
    Next
    Dim returnString As String = combinedExpressions.ToString
    ' Every term is prefixed with " + ", so removing the first three characters leaves "300 + 5 +
    ' 0.2". An empty result for 0 is returned unchanged.
    If returnString.Length > 1 AndAlso returnString.Substring(1, 1) = "+" Then
      returnString = returnString.Substring(3)
    End If
    Return returnString
  End Function

#End Region

#Region " Full Expanded Methods "

  ''' <summary>
  ''' Calculates the full expanded notation of a number.
  ''' </summary>
  ''' <param name="value">The decimal number to be evaluated.</param>
  Private Shared Function AcquireFullExpanded(ByVal value As Decimal) As String
    Dim temp As String = String.Empty
    Dim numberValue As String = String.Empty
    Dim combinedExpressions As New StringBuilder
    Dim multiplicationFactor As Decimal
    Dim numberPlaces As Integer
    Dim placeUnit As Decimal
    Dim numberOfDecimalPlaces As Integer
    ' Uses the same digit-count loop and place selection as AcquireExpanded, but records the digit
    ' and the place unit separately instead of their product.
    numberValue = CStr(value)
    numberOfDecimalPlaces = numberValue.Length
    Dim indexOfDecimal As Integer = numberValue.IndexOf(CType(".", Char))
    If indexOfDecimal <> -1 Then
      numberOfDecimalPlaces -= 1
    End If

    ' Each pass uses the remaining value to choose the largest place it reaches, stores that
    ' place's digit in multiplicationFactor and the place itself in placeUnit.
    For numberPlaces = 0 To numberOfDecimalPlaces - 1
      'this gets the multiplication factor
      'the number is divided by the place value digit to see how many times that place value digit goes in the number
      Select Case value
        Case Is >= 1000000000000D
          multiplicationFactor = CInt(Fix(value / 1000000000000D))
          placeUnit = 1000000000000D
        Case Is >= 100000000000D
          multiplicationFactor = CInt(Fix(value / 100000000000D))
          placeUnit = 100000000000D
        Case Is >= 10000000000D
          multiplicationFactor = CInt(Fix(value / 10000000000D))
          placeUnit = 10000000000D
        Case Is >= 1000000000D
          multiplicationFactor = CInt(Fix(value / 1000000000D))
          placeUnit = 1000000000D
        Case Is >= 100000000D
          multiplicationFactor = CInt(Fix(value / 100000000D))
          placeUnit = 100000000D
        Case Is >= 10000000D
          multiplicationFactor = CInt(Fix(value / 10000000D))
          placeUnit = 10000000D
        Case Is >= 1000000D
          multiplicationFactor = CInt(Fix(value / 1000000D))
          placeUnit = 1000000D
        Case Is >= 100000D
          multiplicationFactor = CInt(Fix(value / 100000D))
          placeUnit = 100000D
        Case Is >= 10000D
          multiplicationFactor = CInt(Fix(value / 10000D))
          placeUnit = 10000D
        Case Is >= 1000D
          multiplicationFactor = CInt(Fix(value / 1000D))
          placeUnit = 1000D
        Case Is >= 100D
          multiplicationFactor = CInt(Fix(value / 100D))
          placeUnit = 100D
        Case Is >= 10D
          multiplicationFactor = CInt(Fix(value / 10D))
          placeUnit = 10D
        Case Is >= 1D
          multiplicationFactor = CInt(Fix(value))
          placeUnit = 1D
        Case Is >= 0.1D
          Dim tenthsDecimal As Decimal
          tenthsDecimal = value * 10D
          multiplicationFactor = Fix(tenthsDecimal)
          placeUnit = 0.1D
        Case Is >= 0.01D
          Dim hundredthsDecimal As Decimal
          hundredthsDecimal = value * 100D
          multiplicationFactor = Fix(hundredthsDecimal)
          placeUnit = 0.01D
        Case Is >= 0.001D
          Dim thousandthsDecimal As Decimal
          thousandthsDecimal = value * 1000D
          multiplicationFactor = Fix(thousandthsDecimal)
          placeUnit = 0.001D
        Case Is = 0
          ' A zero remainder sets placeUnit to 0, which is the signal that skips appending on
          ' spare passes.
          placeUnit = 0
      End Select

      If placeUnit <> 0 Then
        temp = MyMath.Utilities.NumberToCurrentCultureFormat(placeUnit)
        ' Builds terms such as " + 3 × 100" using the multiplication symbol from resources. For
        ' 305.2 the final text is "3 × 100 + 5 × 1 + 2 × 0.1", where the numbers use default
        ' string conversion.
        combinedExpressions.Append(" + " & multiplicationFactor & " " & My.Resources.SymbolMultiplication & " " & placeUnit)
        ' Subtracting the digit times its place leaves only the lower places for the next pass.
        value -= (placeUnit * multiplicationFactor)
      End If
    Next
    Dim returnString As String = combinedExpressions.ToString
    ' Removes the leading " + " just as AcquireExpanded does.
    If returnString.Length > 1 AndAlso returnString.Substring(1, 1) = "+" Then
      returnString = returnString.Substring(3)
    End If
    Return returnString
  End Function


#End Region

#Region " Place Value Methods "

  ''' <summary>
  ''' Builds a place value phrase such as "3 hundreds + 5 ones + 2 tenths" for 305.2, using the same
  ''' digit-count loop and largest-place-first subtraction as the other notation builders.
  ''' </summary>
  Private Shared Function AcquirePlaceValue(ByVal value As Decimal) As String
    Dim numberValue As String = String.Empty
    Dim combinedExpressions As String = String.Empty
    Dim multiplicationFactor As Decimal
    Dim numberPlaces As Integer
    Dim numberOfDecimalPlaces As Integer
    Dim placeValueAsString As String = String.Empty
    numberValue = CStr(value)
    numberOfDecimalPlaces = numberValue.Length
    Dim indexOfDecimal As Integer = numberValue.IndexOf(CType(".", Char))
    If indexOfDecimal <> -1 Then
      numberOfDecimalPlaces -= 1
    End If

    For numberPlaces = 0 To numberOfDecimalPlaces - 1
      ' The Select tests this copy taken before the case body runs, so subtracting from value
      ' inside a case cannot change which case was chosen on this pass.
      Dim tempNumber As Decimal = value
      'this gets the multiplication factor
      'the number is divided by the place value digit to see how many times that place value digit goes in the number
      Select Case tempNumber
        Case Is >= 1000000000000D
          multiplicationFactor = CInt(Fix(value / 1000000000000D))
          value -= multiplicationFactor * 1000000000000D
          ' A digit of 1 takes the singular label ("1 hundred"); any other digit takes the plural
          ' ("3 hundreds"). Every case below follows the same rule.
          If multiplicationFactor = 1 Then
            placeValueAsString = "trillion"
          Else
            placeValueAsString = "trillions"
          End If
        Case Is >= 100000000000D
          multiplicationFactor = CInt(Fix(value / 100000000000D))
          value -= multiplicationFactor * 100000000000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "hundred billion"
          Else
            placeValueAsString = "hundred billions"
          End If
        Case Is >= 10000000000D
          multiplicationFactor = CInt(Fix(value / 10000000000D))
          value -= multiplicationFactor * 10000000000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "ten billion"
          Else
            placeValueAsString = "ten billions"
          End If
        Case Is >= 1000000000D
          multiplicationFactor = CInt(Fix(value / 1000000000D))
          value -= multiplicationFactor * 1000000000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "billion"
          Else
            placeValueAsString = "billions"
          End If
        Case Is >= 100000000D
          multiplicationFactor = CInt(Fix(value / 100000000D))
          value -= multiplicationFactor * 100000000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "hundred million"
          Else
            placeValueAsString = "hundred millions"
          End If
        Case Is >= 10000000D
          multiplicationFactor = CInt(Fix(value / 10000000D))
          value -= multiplicationFactor * 10000000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "ten million"
          Else
            placeValueAsString = "ten millions"
          End If
        Case Is >= 1000000D
          multiplicationFactor = CInt(Fix(value / 1000000D))
          value -= multiplicationFactor * 1000000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "million"
          Else
            placeValueAsString = "millions"
          End If
        Case Is >= 100000D
          multiplicationFactor = CInt(Fix(value / 100000D))
          value -= multiplicationFactor * 100000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "hundred thousand"
          Else
            placeValueAsString = "hundred thousands"
          End If
        Case Is >= 10000D
          multiplicationFactor = CInt(Fix(value / 10000D))
          value -= multiplicationFactor * 10000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "ten thousand"
          Else
            placeValueAsString = "ten thousands"
          End If
        Case Is >= 1000D
          multiplicationFactor = CInt(Fix(value / 1000D))
          value -= multiplicationFactor * 1000D
          If multiplicationFactor = 1 Then
            placeValueAsString = "thousand"
          Else
            placeValueAsString = "thousands"
          End If
        Case Is >= 100D
          multiplicationFactor = CInt(Fix(value / 100D))
          value -= multiplicationFactor * 100D
          If multiplicationFactor = 1 Then
            placeValueAsString = "hundred"
          Else
            placeValueAsString = "hundreds"
          End If
        Case Is >= 10D
          multiplicationFactor = CInt(Fix(value / 10D))
          value -= multiplicationFactor * 10D
          If multiplicationFactor = 1 Then
            placeValueAsString = "ten"
          Else
            placeValueAsString = "tens"
          End If
        Case Is >= 1D
          multiplicationFactor = CInt(Fix(value))
          value -= multiplicationFactor
          If multiplicationFactor = 1 Then
            placeValueAsString = "one"
          Else
            placeValueAsString = "ones"
          End If
        Case Is >= 0.1D
          Dim tenthsDecimal As Decimal = value * 10D
          multiplicationFactor = CInt(Fix(tenthsDecimal))
          ' The place amount is computed in Double and converted back to Decimal before
          ' subtracting, as in the hundredths and thousandths cases.
          value -= CDec(multiplicationFactor * 10 ^ -1)
          If multiplicationFactor = 1 Then
            placeValueAsString = "tenth"
          Else
            placeValueAsString = "tenths"
          End If
        Case Is >= 0.01D
          Dim hundredthsDecimal As Decimal = value * 100D
          multiplicationFactor = CInt(Fix(hundredthsDecimal))
          value -= CDec(multiplicationFactor * 10 ^ -2)
          If multiplicationFactor = 1 Then
            placeValueAsString = "hundredth"
          Else
            placeValueAsString = "hundredths"
          End If
        Case Is >= 0.001D
          Dim thousandthsDecimal As Decimal = value * 1000D
          multiplicationFactor = CInt(Fix(thousandthsDecimal))
          value -= CDec(multiplicationFactor * 10 ^ -3)
          If multiplicationFactor = 1 Then
            placeValueAsString = "thousandth"
          Else
            placeValueAsString = "thousandths"
          End If
        Case Is = 0
          ' Setting the factor to 0 is what stops the zero case from appending a stale label left
          ' over from an earlier pass.
          multiplicationFactor = 0
      End Select

      ' multiplicationFactor is concatenated with its default string conversion, so whole digits
      ' print without decimals.
      If multiplicationFactor <> 0 Then
        combinedExpressions &= " + " & multiplicationFactor & " " & placeValueAsString
      End If
    Next
    ' The text starts with " + " whenever any term was added, so the first three characters are
    ' cut off; a zero value returns an empty string.
    If combinedExpressions.Length > 1 AndAlso combinedExpressions.Substring(1, 1) = "+" Then
      combinedExpressions = combinedExpressions.Substring(3)
    End If
    Return combinedExpressions
  End Function


#End Region

#End Region

#Region " File Methods "

  ''' <summary>
  ''' Writes one empty valueSet element holding only number and task, with the number in invariant
  ''' culture so it reads back the same under any locale. A null writer is skipped, and the same
  ''' writer is returned so calls can be chained.
  ''' </summary>
  Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
    If Not writer Is Nothing Then
      writer.WriteStartElement("valueSet")
      writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
      writer.WriteAttributeString("task", Task)
      writer.WriteEndElement()
    End If
    Return writer
  End Function

  ''' <summary>
  ''' Expects the iterator's current node to be a valueSet element written by WriteXml. Attributes
  ''' are read by position, so number must come first and task second.
  ''' </summary>
  Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
    If Not iterator Is Nothing Then
      iterator.Current.MoveToFirstAttribute()
      ' The attribute text is parsed as an invariant-culture decimal, matching the format WriteXml
      ' uses.
      Number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
      iterator.Current.MoveToNextAttribute()
      ' Only the two inputs are restored; call CalculateSolution afterward to rebuild the derived
      ' strings.
      Task = iterator.Current.Value
    End If
  End Sub

#End Region

#Region " IClonable Implementation "

  ''' <summary>
  ''' MemberwiseClone copies every field, including derived strings, so a clone taken after
  ''' CalculateSolution already carries the solution.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return Me.MemberwiseClone()
  End Function

#End Region

End Class
