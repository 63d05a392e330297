' Holds one algebra expression whose single variable carries a concrete value, evaluates it, and
' lays it out for drawing as expression, equals sign and solution, with an answer line under the
' solution. SetParseValue turns ParseComponents into ParseValue, with the variable's number in
' place, and ParseTrial, with the variable written as x. CalculateSolution evaluates ParseValue
' with the Bestcode MathParser, then substitutes whole numbers into ParseTrial to find other
' values that give the same result, and stores them in Answer. SetDisplayValue splits the
' components into DisplayGroups, separating curly-braced fractions from plain runs, and builds the
' solution group. Refresh, the size calculations, the location setters and Draw all read that
' solution group, so SetDisplayValue must run before them; WriteXml and ReadXml store the four
' text values and the component list by attribute position.
Imports System.Xml
Imports Bestcode.MathParser
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Globalization

Namespace Algebra
Public Class EquationsDefinedVariableExpression
    Implements ICloneable
    '*****************************************************************************************************************
    '************** FIELDS *******************************************************************************************
    '*****************************************************************************************************************
    Private _solutionGroup As ComponentGroup
    ''' <summary>
    ''' Horizontal line under the solution; SetLocationLeft sets X1 and X2, and SetLocationTop puts
    ''' Y1 and Y2 at the bottom edge of the solution group.
    ''' </summary>
    Private _answerLine As New XLine
    ''' <summary>
    ''' Label drawn between the last display group and the solution; AddComponents sets its text and
    ''' Refresh gives it font, color and dimensions.
    ''' </summary>
    Private _equalsLabel As New XLabel
    ''' <summary>
    ''' Ordered source tokens; a Variable token holds the variable's numeric value as text, not its
    ''' letter, which GetDisplayComponent takes from VariableLetter instead.
    ''' </summary>
    Private _parseComponents As New TCollection(Of ParseComponent)
    ''' <summary>
    ''' Rebuilt on each AddDisplayComponents call: either one group for the whole expression, or
    ''' left multiplicand, fraction and right multiplicand groups around each braced fraction.
    ''' </summary>
    Private _displayGroups As New TCollection(Of ComponentGroup)
    ''' <summary>
    ''' First part index not yet placed in a group while fraction groups are built.
    ''' </summary>
    Private _fractionScanStart As Integer
    '*****************************************************************************************************************
  
    '*****************************************************************************************************************
    '************** PROPERTIES ***************************************************************************************
    '*****************************************************************************************************************
    Public Property Pattern As String
    ''' <summary>
    ''' Text handed to the parser, with the variable's value in place and '*' inserted wherever two
    ''' tokens are juxtaposed.
    ''' </summary>
    Public Property ParseValue As String
    ''' <summary>
    ''' Same as ParseValue except each variable token is written as x, or (x) when its value is
    ''' negative, so CalculateSolution can substitute trial integers.
    ''' </summary>
    Public Property ParseTrial As String
    Public ReadOnly Property ParseComponents As TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property
    Public ReadOnly Property DisplayGroups As TCollection(Of ComponentGroup)
        Get
            Return _displayGroups
        End Get
    End Property
    ''' <summary>
    ''' Result of evaluating ParseValue; set to 0 when evaluation fails, and rounded to
    ''' MaxDecimalPlaces only after the trial search has compared against it.
    ''' </summary>
    Public Property SolutionValue As Decimal
    ''' <summary>
    ''' Formatted SolutionValue, or "Invalid Expression" when evaluation fails; SetDisplayValue
    ''' shows this text in the solution group.
    ''' </summary>
    Public Property Solution As String
    Public Property MaxDecimalPlaces As Integer
    ''' <summary>
    ''' The variable's own value followed by other integers from -199 to 200 that give the same
    ''' result, joined by " or ".
    ''' </summary>
    Public Property Answer As String
    Public Property VariableLetter As String
    ''' <summary>
    ''' Set by SetParseValue from the last Variable token read; CalculateSolution lists it first in
    ''' Answer and skips it in the trial loop.
    ''' </summary>
    Public Property VariableValue As Decimal
    ''' <summary>
    ''' Chooses between the dot and the cross multiplication glyph in GetDisplayComponent.
    ''' </summary>
    Public Property DotForMultiplication As Boolean = True
    ''' <summary>
    ''' When set, AddComponents wraps a negative number in parentheses if it directly follows a +,
    ''' -, * or / token.
    ''' </summary>
    Public Property PreventConsecutiveSymbols As Boolean
    '*****************************************************************************************************************

    '*****************************************************************************************************************
    '************** METHODS ******************************************************************************************
    '*****************************************************************************************************************

    'Set ParseValue, which is the parse value, and ParseTrial, the value used to expedite solution calculation
    Public Sub SetParseValue()
        ' Both strings are rebuilt from scratch, so calling this again after the components change
        ' replaces the earlier text.
        ParseValue = String.Empty
        ParseTrial = String.Empty
        ' The flags record what kind of token came last, which decides whether a '*' must be
        ' inserted before the next token.
        Dim endedWithExponent, endedWithRightParenthesis, endedWithRightBracket, endedWithRightCurlyBrace, endedWithNumber As Boolean
        For Each pc As ParseComponent In ParseComponents
            Select Case pc.ParseType
                Case AlgebraComponentTypeEnumeration.Exponent
                    ' The exponent value goes straight after '^'; because this case clears
                    ' endedWithNumber, a number that follows gets no '*'.
                    ParseValue &= "^"
                    ParseValue &= pc.Value
                    ParseTrial &= "^"
                    ParseTrial &= pc.Value
                    endedWithExponent = True
                    endedWithNumber = False
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False

                Case AlgebraComponentTypeEnumeration.RightParenthesis
                    endedWithRightParenthesis = True
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False
                    ParseValue &= pc.Value
                    ParseTrial &= pc.Value

                Case AlgebraComponentTypeEnumeration.RightBracket
                    endedWithRightBracket = True
                    endedWithRightParenthesis = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False
                    ParseValue &= pc.Value
                    ParseTrial &= pc.Value

                Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                    endedWithRightCurlyBrace = True
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithExponent = False
                    ParseValue &= pc.Value
                    ParseTrial &= pc.Value

                Case AlgebraComponentTypeEnumeration.LeftParenthesis
                    ' Juxtaposition means multiplication: a '(' after ')' or after a number gets
                    ' '*', e.g. Number 2 then '(' gives "2*(", but a '(' after ']' or '}' does
                    ' not.
                    If endedWithRightParenthesis Or endedWithNumber Then
                        ParseValue &= "*"
                        ParseValue &= pc.Value
                        ParseTrial &= "*"
                        ParseTrial &= pc.Value
                    Else
                        ParseValue &= pc.Value
                        ParseTrial &= pc.Value
                    End If
                    endedWithNumber = False
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False

                Case AlgebraComponentTypeEnumeration.LeftBracket
                    ' Only a preceding ']' or number puts '*' before '['.
                    If endedWithRightBracket Or endedWithNumber Then
                        ParseValue &= "*"
                        ParseValue &= pc.Value
                        ParseTrial &= "*"
                        ParseTrial &= pc.Value
                    Else
                        ParseValue &= pc.Value
                        ParseTrial &= pc.Value
                    End If
                    endedWithNumber = False
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False

                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                    ' Only a preceding '}' or number puts '*' before '{'.
                    If endedWithRightCurlyBrace Or endedWithNumber Then
                        ParseValue &= "*"
                        ParseValue &= pc.Value
                        ParseTrial &= "*"
                        ParseTrial &= pc.Value
                    Else
                        ParseValue &= pc.Value
                        ParseTrial &= pc.Value
                    End If
                    endedWithNumber = False
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False

                Case AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.NumberDecimal
                    ' A number right after a number or any closing bracket is multiplied, e.g. ')'
                    ' then 4 gives ")*4".
                    If endedWithNumber Or endedWithRightParenthesis Or endedWithRightBracket Or endedWithRightCurlyBrace Then
                        ParseValue &= "*"
                        ParseTrial &= "*"
                        ' Negative values are wrapped in parentheses, e.g. Number 3 then Number -2
                        ' gives "3*(-2)" rather than "3*-2".
                        If CDec(pc.Value) < 0 Then
                            ParseValue = ParseValue + "(" & pc.Value & ")"
                            ParseTrial = ParseTrial + "(" & pc.Value & ")"
                        Else
                            ParseValue &= pc.Value
                            ParseTrial &= pc.Value
                        End If
                        endedWithNumber = False
                    Else
                        If CDec(pc.Value) < 0 Then
                            ParseValue = ParseValue + "(" & pc.Value & ")"
                            ParseTrial = ParseTrial + "(" & pc.Value & ")"
                        Else
                            ParseValue &= pc.Value
                            ParseTrial &= pc.Value
                        End If
                        endedWithNumber = True
                    End If
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False

                Case AlgebraComponentTypeEnumeration.Variable
                    ' Unlike a number, a variable is also multiplied onto a preceding exponent,
                    ' e.g. Number 3, Exponent 2, Variable 5 gives "3^2*5" in ParseValue and
                    ' "3^2*x" in ParseTrial.
                    If endedWithNumber Or endedWithRightParenthesis Or endedWithRightBracket Or endedWithRightCurlyBrace Or endedWithExponent Then
                        ParseValue &= "*"
                        ParseTrial &= "*"
                        If CDec(pc.Value) < 0 Then
                            ParseValue = ParseValue + "(" & pc.Value & ")"
                            ' ParseTrial gets the placeholder instead of the value; for a negative
                            ' value it keeps the parentheses as "(x)", so a substituted number
                            ' still sits inside them.
                            ParseTrial &= "(x)"
                        Else
                            ParseValue &= pc.Value
                            ParseTrial &= "x"
                        End If
                        endedWithNumber = False
                    Else
                        If CDec(pc.Value) < 0 Then
                            ParseValue = ParseValue + "(" & pc.Value & ")"
                            ParseTrial &= "(x)"
                        Else
                            ParseValue &= pc.Value
                            ParseTrial &= "x"
                        End If
                        endedWithNumber = True
                    End If
                    ' With several Variable tokens, the last one's value is the one kept.
                    VariableValue = CDec(pc.Value)
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False

                ' Operators and every other token type are copied verbatim and reset all the
                ' flags, so the next token gets no implied '*'.
                Case Else
                    ParseValue &= pc.Value
                    ParseTrial &= pc.Value
                    endedWithNumber = False
                    endedWithRightParenthesis = False
                    endedWithRightBracket = False
                    endedWithRightCurlyBrace = False
                    endedWithExponent = False
            End Select
        Next
    End Sub

    'Calculate the solution for the expression
    Public Function CalculateSolution() As Boolean
        'Create new parser and evaluate expression
        Dim mp As New MathParser
        ' Each loop iteration substitutes into this copy, so ParseTrial itself is never changed by
        ' the search.
        Dim trial As String = ParseTrial

        'Check to make sure the expression is valid
        Try
            'Adjust for the possibility of having a comma used for the decimal separator
            If mp.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                ' This rewrites the ParseValue property itself, so the value that WriteXml later
                ' saves carries '.' separators.
                ParseValue = ParseValue.Replace(",", ".")
            End If

            mp.Expression = ParseValue
            ' The parser's string result is re-read with Decimal.TryParse under the current
            ' culture; any result that does not parse as a Decimal takes the same failure path as
            ' a parser exception.
            Dim mpValueAsString As String = mp.ValueAsString
            Dim mpValueAsDecimal As Decimal
            If Not Decimal.TryParse(mpValueAsString, mpValueAsDecimal) Then
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            End If
            SolutionValue = mpValueAsDecimal
        Catch ex As ParserException
            ' Every failure path leaves Solution as "Invalid Expression", SolutionValue as 0 and
            ' Answer unchanged, and returns False.
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        Catch ex As OverflowException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        Catch ex As InvalidCastException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        End Try

        Dim calculateString As String = String.Empty
        Dim calculateDecimal As Decimal

        'Store the answer value
        Dim decimalArray As New ArrayList
        ' The variable's own value is always the first entry of the answer list.
        decimalArray.Add(VariableValue)

        'Try different values of the variable until the solution is found
        For i As Integer = -199 To 200
            ' Skips the variable's own value so it is not listed twice; a non-integer value never
            ' equals i, so nothing is skipped then.
            If i = _variableValue Then Continue For
            If i < 0 Then
                ' Every 'x' character in the trial string is replaced, and negative trials are
                ' parenthesised, so "3*x" becomes "3*(-5)" rather than "3*-5". Example: trial
                ' "x^2" with value 3 gives SolutionValue 9; i = -3 also yields 9, so Answer
                ' becomes "3 or -3".
                calculateString = trial.Replace("x", "(" & CStr(i) & ")")
            Else
                calculateString = trial.Replace("x", CStr(i))
            End If
            If mp.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                calculateString = calculateString.Replace(",", ".")
            End If
            mp.Expression = calculateString
            Try
                ' Trials that the parser rejects or that overflow Decimal are skipped rather than
                ' ending the search.
                calculateDecimal = CDec(mp.ValueAsDouble)
            Catch ex As ParserException
                Continue For
            Catch ex As OverflowException
                Continue For
            End Try
            ' Exact Decimal equality against the unrounded SolutionValue; a trial result that
            ' differs in any digit after the Double-to-Decimal conversion is not counted.
            If calculateDecimal = SolutionValue Then
                decimalArray.Add(i)
                ' The list stops at four entries: the variable's value plus three alternatives.
                If decimalArray.Count > 3 Then
                    'To avoid spending too much time searching for an answer with many options, just terminate the loop
                    'and wrap up the answer with an "...".
                    Exit For
                End If
            End If
        Next

        'Derive the answer string
        Answer = String.Empty
        For i As Integer = 0 To decimalArray.Count - 1
            ' The last entry gets no separator, e.g. {3, -3} gives "3 or -3"; a full list of four
            ' also gets " or..." appended because the search stopped early.
            If i = decimalArray.Count - 1 Then
                Answer += decimalArray(i).ToString
            Else
                Answer += decimalArray(i).ToString & " or "
            End If
        Next
        If decimalArray.Count > 3 Then
            Answer += " or..."
        End If

        'Adjust solution decimal places in parenthesis if necessary
        If Utilities.GetNumberOfDecimalPlaces(SolutionValue) > MaxDecimalPlaces Then
            ' Rounding happens only after the search, so the trial comparisons used the full
            ' value; e.g. 0.33333 with MaxDecimalPlaces 2 becomes 0.33.
            SolutionValue = Math.Round(SolutionValue, MaxDecimalPlaces)
        End If
        Solution = Utilities.NumberToCurrentCultureFormat(SolutionValue)
        Return True
    End Function

    'Set the display groups and enclosing expression for the display groups
    Public Sub SetDisplayValue()
        'Set display groups (the fractional or non-fractional components)
        _solutionGroup = New ComponentGroup
        ' A fresh solution group replaces the old one on each call; Refresh, CalculateWidth,
        ' CalculateHeight, Draw, Clone and the location methods all use _solutionGroup, so this
        ' must run before them.
        AddDisplayComponents()

        'Set solution component
        Dim dispComponent As New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
        ' Solution must already be set by CalculateSolution, since its text becomes the only
        ' component of the solution group.
        _solutionGroup.NonFractionalComponents.Add(dispComponent)
    End Sub

    'Add the display groups
    Public Sub AddDisplayComponents()
        ' Collects the index of every division token, then picks a layout: fraction groups if any
        ' division directly follows '}', otherwise one flat group.
        Dim divisionCount, divisionIndex As Integer
        Dim divisionIndexes() As Integer = Nothing
        DisplayGroups.Clear()
        ' Reset so the first fraction's left multiplicand starts at component 0.
        _fractionScanStart = 0
        Dim hasDivision, hasFractionalMultiplicand As Boolean
        For i As Integer = 0 To ParseComponents.Count - 1
            If ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Then
                hasDivision = True
                ' The array grows by one slot per division found; it stays Nothing when there are
                ' none, which hasDivision guards against.
                ReDim Preserve divisionIndexes(divisionCount)
                divisionIndexes(divisionCount) = i
                divisionCount += 1
            End If
        Next

        'Is there a fractional multiplicand?
        If hasDivision Then
            For i As Integer = 0 To divisionIndexes.Length - 1
                divisionIndex = divisionIndexes(i)
                ' Only a division whose left neighbour is '}' counts as a fraction; e.g. in the
                ' tokens {, x, +, 1, }, /, {, 3, } the '/' at index 5 follows '}' at index 4.
                If divisionIndex > 0 AndAlso
                    ParseComponents(divisionIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                    hasFractionalMultiplicand = True
                    Exit For
                End If
            Next
        End If

        If hasFractionalMultiplicand Then
            ' Fractions are processed left to right, so each call continues from the
            ' _fractionScanStart left by the previous one; divisions not preceded by '}' stay
            ' inside the surrounding plain groups.
            For i As Integer = 0 To divisionIndexes.Length - 1
                divisionIndex = divisionIndexes(i)
                If divisionIndex > 0 AndAlso
                    ParseComponents(divisionIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                    ProcessFractionalComponents(divisionIndex)
                End If
            Next
        Else
            ' With no braced fraction, the whole component list becomes one group, even when it
            ' contains divisions.
            ProcessNonFractionalComponents()
        End If
    End Sub

    'Add components when division (a fraction) is not involved
    Private Sub ProcessNonFractionalComponents()
        'Add equation and answer directly
        Dim group As New ComponentGroup
        ' Covers every component inclusively; an empty list gives an empty group, because the
        ' range 0 to -1 runs no iterations.
        AddComponents(0, ParseComponents.Count - 1, group.NonFractionalComponents)
        DisplayGroups.Add(group)
    End Sub

    'Add components when division (a fraction) is involved
    Private Sub ProcessFractionalComponents(ByVal divisionIndex As Integer)
        'Set indexes
        Dim rightMultiplicandStartIndex, leftMultiplicandEndIndex As Integer
        ' Example: tokens 2, *, {, x, +, 1, }, /, {, 3, } with the division at 7 give a left group
        ' 0..1, a numerator 3..5, a denominator 9..9 and a _fractionScanStart of 11; the braces
        ' themselves are left out of every group.
        Dim numeratorStartIndex, numeratorEndIndex As Integer
        Dim denominatorStartIndex, denominatorEndIndex As Integer

        'Set start and end indexes: Needs to be bracketed in curly braces
        For i As Integer = _fractionScanStart To divisionIndex - 1
            ' Scans the span before the division: a '{' not followed by another '{' sets the
            ' numerator start, the latest such one winning, and the first '}' not preceded by
            ' another '}' sets the numerator end and stops the scan.
            Select Case ParseComponents(i).ParseType
                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                    ' The Count check keeps the look-ahead inside the list; in a run "{{" only the
                    ' inner brace sets the start.
                    If ParseComponents.Count - 1 >= (i + 1) Then
                        If ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            Continue For
                        End If
                    End If
                    numeratorStartIndex = i + 1
                Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                    If i > 0 Then
                        If ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            Continue For
                        End If
                    End If
                    numeratorEndIndex = i - 1
                    Exit For
            End Select
        Next

        ' The same rules, applied after the division, find the denominator's start and end.
        For i As Integer = divisionIndex + 1 To ParseComponents.Count - 1
            Select Case ParseComponents(i).ParseType
                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                    If ParseComponents.Count - 1 >= (i + 1) Then
                        If ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            Continue For
                        End If
                    End If
                    denominatorStartIndex = i + 1
                Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                    If i > 0 Then
                        If ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            Continue For
                        End If
                    End If
                    denominatorEndIndex = i - 1
                    Exit For
            End Select
        Next

        'Set indexes for multiplicands components
        If numeratorStartIndex >= _fractionScanStart + 2 Then
            rightMultiplicandStartIndex = _fractionScanStart
            leftMultiplicandEndIndex = numeratorStartIndex - 2
            Dim nonFractionalGroup As New ComponentGroup
            AddComponents(rightMultiplicandStartIndex, leftMultiplicandEndIndex, nonFractionalGroup.NonFractionalComponents)
            DisplayGroups.Add(nonFractionalGroup)
        End If

        'Does a fractional multiplicand exist?
        If numeratorStartIndex > 0 Then
            Dim fractionalGroup As New ComponentGroup
            AddComponents(numeratorStartIndex, numeratorEndIndex, fractionalGroup.NumeratorComponents)
            AddComponents(denominatorStartIndex, denominatorEndIndex, fractionalGroup.DenominatorComponents)
            DisplayGroups.Add(fractionalGroup)
        End If

        'Does a right multiplicand exist? Only after the last fraction.
        _fractionScanStart = denominatorEndIndex + 2
        Dim lastFraction As Boolean = True
        For i As Integer = denominatorEndIndex + 2 To ParseComponents.Count - 1
            ' A later division preceded by '}' means another fraction call will claim the
            ' remaining components, so only the last fraction's call adds a right multiplicand.
            If ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                lastFraction = False
            End If
        Next
        ' A right multiplicand exists only when at least one component follows the closing brace,
        ' e.g. with 13 components and denominatorEndIndex 9 the group covers 11..12.
        If lastFraction AndAlso denominatorEndIndex < (ParseComponents.Count - 2) Then
            Dim rightMultiplicandLength As Integer
            rightMultiplicandStartIndex = denominatorEndIndex + 2
            ' Holds the last component index, passed to AddComponents as the inclusive end.
            rightMultiplicandLength = ParseComponents.Count - 1
            Dim nonFractionalGroup As New ComponentGroup
            AddComponents(rightMultiplicandStartIndex, rightMultiplicandLength, nonFractionalGroup.NonFractionalComponents)
            DisplayGroups.Add(nonFractionalGroup)
        End If
    End Sub

    Private Sub AddComponents(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal components As TCollection(Of DisplayComponent))
        ' Converts the inclusive range startIndex..endIndex into display components appended to
        ' the given collection; a start past the end adds nothing.
        Dim requireParenthesis As Boolean
        For i As Integer = startIndex To endIndex
            Dim pc As ParseComponent = ParseComponents(i)
            'Ignore a coefficient of 1 preceding a variable
            If (pc.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Or pc.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal) AndAlso pc.Value = "1" _
                AndAlso i < ParseComponents.Count - 1 AndAlso ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.Variable Then
                ' Only the exact text "1" is dropped, so "1.0" before a variable still shows; the
                ' look-ahead checks the next component even when it lies past endIndex.
                Continue For
            End If

            'Adjust for consecutive symbols
            If PreventConsecutiveSymbols AndAlso i > 0 AndAlso (pc.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Or pc.ParseType = AlgebraComponentTypeEnumeration.NumberInteger) AndAlso pc.Value.Substring(0, 1) = "-" _
            AndAlso (ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolAddition Or
                ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Or
                ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolMultiply Or
                ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolSubtraction) Then

                ' Example: tokens 3, +, -2 display as 3 + (-2). The value's first character is
                ' read here, so number tokens must have non-empty text.
                Dim componentParen = New DisplayComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, "(")
                components.Add(componentParen)
                requireParenthesis = True
            End If

            Dim component As DisplayComponent = GetDisplayComponent(pc)
            components.Add(component)
            ' The closing parenthesis follows at once, so only that one number is enclosed, and
            ' the flag is cleared for the next token.
            If requireParenthesis Then
                Dim componentParen = New DisplayComponent(AlgebraComponentTypeEnumeration.RightParenthesis, ")")
                components.Add(componentParen)
                requireParenthesis = False

            End If
        Next
        ' Set on every call with the same resource text; Refresh later gives it its font and
        ' dimensions.
        _equalsLabel.Text = My.Resources.SymbolEquivalent
 
    End Sub

    'Convert the ParseComponent to a DisplayComponent
    Private Function GetDisplayComponent(ByVal component As ParseComponent) As DisplayComponent
        ' Operators map to resource glyphs and are flagged Symbol; a Variable shows VariableLetter
        ' instead of its stored value; every other type shows its Value text unchanged.
        Dim dispComponent As DisplayComponent
        Select Case component.ParseType
            Case AlgebraComponentTypeEnumeration.Variable
                dispComponent = New DisplayComponent(component.ParseType, VariableLetter)
            Case AlgebraComponentTypeEnumeration.SymbolAddition
                dispComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolAddition)
                dispComponent.Symbol = True
            Case AlgebraComponentTypeEnumeration.SymbolSubtraction
                dispComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolSubtraction)
                dispComponent.Symbol = True
            Case AlgebraComponentTypeEnumeration.SymbolDivision
                ' Division shows whatever Utilities.GetHorizontalDivisionFormat returns, not a
                ' fixed resource string.
                dispComponent = New DisplayComponent(component.ParseType, Utilities.GetHorizontalDivisionFormat())
                dispComponent.Symbol = True
            Case AlgebraComponentTypeEnumeration.SymbolMultiply
                If DotForMultiplication Then
                    dispComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplicationDot)
                Else
                    dispComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplication)
                End If
                dispComponent.Symbol = True
            Case Else
                dispComponent = New DisplayComponent(component.ParseType, component.Value)
        End Select
        Return dispComponent
    End Function

    'Refresh the variable display value and calculate dimensions
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Expression groups take the normal color while the solution group takes keyColor;
        ' _solutionGroup is created by SetDisplayValue, which must run first.
        For Each group As ComponentGroup In DisplayGroups
            group.Refresh(font, color)
        Next
        _solutionGroup.Refresh(font, keyColor)

        'Set label font
        _equalsLabel.Font = font
        _equalsLabel.Color = color
        ' Called after the font and color are set, so the label's measured dimensions reflect them
        ' before the width and location methods read _equalsLabel.Width.
        _equalsLabel.CalculateDimensions()
    End Sub

    'Calculate the width of the second column
    Public Function CalculateWidth() As Integer
        ' Sums the widths of every display group, the equals label and the solution group, in the
        ' same order that SetLocationLeft places them.
        Dim width As Integer
        'Add display group width
        For Each group As ComponentGroup In DisplayGroups
            width += group.CalculateWidth()
        Next

        'Add equals label
        width += _equalsLabel.Width

        'Add solution component
        width += _solutionGroup.CalculateWidth()
        Return width
    End Function

    'Calculate expression height
    Public Function CalculateHeight() As Integer
        ' Takes the tallest element, not the sum, because SetLocationTop puts all of them on one
        ' row; e.g. groups 20 and 45 high with a solution 18 high give 45.
        Dim i, maxHeight As Integer
        For Each group As ComponentGroup In DisplayGroups
            i = group.CalculateHeight
            If i > maxHeight Then
                maxHeight = i
            End If
        Next

        'Calculate the height of the solution
        i = _solutionGroup.CalculateHeight
        If i > maxHeight Then
            maxHeight = i
        End If
        Return maxHeight
    End Function

    'Set location of groups
    Public Sub SetLocationLeft(ByVal left As Integer, ByVal numberingWidth As Integer, ByVal spacing As Integer, ByVal columnWidth As Integer)
        ' Example: left 10, numberingWidth 20, spacing 5 and groups 30 and 40 wide place the
        ' groups at 35 and 67 and the label at 111; with a label 8 wide, the solution goes at 121.
        Dim currentLeft As Integer

        'Set left of groups
        currentLeft = left + numberingWidth + spacing
        For Each group As ComponentGroup In DisplayGroups
            group.SetLocationLeft(currentLeft)
            currentLeft += group.Width
            ' Each group is followed by a gap of 2, and the label gets a further 2, so 4 separate
            ' it from the last group.
            currentLeft += 2
        Next

        'Set left of equals label
        currentLeft += 2
        _equalsLabel.Left = currentLeft
        currentLeft += _equalsLabel.Width

        'Set left of solution
        currentLeft += 2
        _solutionGroup.SetLocationLeft(currentLeft)
        _answerLine.X1 = currentLeft
        ' The answer line runs from the solution's left edge to the column's right edge, not only
        ' under the solution text.
        _answerLine.X2 = left + columnWidth
        currentLeft += _solutionGroup.Width
    End Sub

    'Set the top
    Public Sub SetLocationTop(ByVal top As Integer)
        For Each group As ComponentGroup In DisplayGroups
            ' All groups share one top; the equals label then copies the solution group's top
            ' after that group has been placed.
            group.SetLocationTop(top)
        Next
        _solutionGroup.SetLocationTop(top)
        _equalsLabel.Top = _solutionGroup.Top
        ' Both ends share the same y, so the answer line is horizontal and sits along the bottom
        ' of the solution group.
        _answerLine.Y1 = top + _solutionGroup.Height
        _answerLine.Y2 = top + _solutionGroup.Height
    End Sub

    'Adjust location left for all components
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        'Adjust left of groups
        For Each group As ComponentGroup In DisplayGroups
            ' Every drawn element moves by the same amount, both answer-line ends included, so the
            ' spacing set by SetLocationLeft is kept.
            group.AdjustLocationLeft(leftAdjustment)
        Next

        'Move equals label
        _equalsLabel.Left += leftAdjustment

        'Move solution
        _solutionGroup.AdjustLocationLeft(leftAdjustment)

        'Move answer line
        _answerLine.X1 += leftAdjustment
        _answerLine.X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft: every group, the label, the solution and both
    ''' answer-line ends move by topAdjustment.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        For Each group As ComponentGroup In DisplayGroups
            group.AdjustLocationTop(topAdjustment)
        Next

        'Move equals label
        _equalsLabel.Top += topAdjustment

        'Move solution
        _solutionGroup.AdjustLocationTop(topAdjustment)

        'Move answer line
        _answerLine.Y1 += topAdjustment
        _answerLine.Y2 += topAdjustment
    End Sub

    'Acquire the answer width
    Public Function AcquireAnswerWidth() As Integer
        ' Returns the solution group's stored Width rather than calling CalculateWidth, so it
        ' reflects the last sizing of that group.
        Return _solutionGroup.Width
    End Function

    'Change component group's color
    Public Sub ApplyFontColorChange(ByVal color As Color)
        ' Unlike Refresh, this gives the solution the same color as the expression;
        ' RefreshKeyColor can set a separate color for it afterwards.
        For Each group As ComponentGroup In DisplayGroups
            group.ApplyFontColorChange(color)
        Next
        'Set equal label's color
        _equalsLabel.Color = color

        'Set answer's color
        _solutionGroup.ApplyFontColorChange(color)

        'Set line color
        _answerLine.Color = color
    End Sub

    'Refresh key color
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        ' Recolors only the solution group's non-fractional components, where SetDisplayValue
        ' placed the solution text.
        For Each dc As DisplayComponent In _solutionGroup.NonFractionalComponents
            dc.Color = keyColor
        Next
    End Sub

    'Set answer line visibility
    Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' Only the line's visibility changes; its position stays as last set.
        _answerLine.Visible = visible
    End Sub

    'Clone this object
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim iExpr As EquationsDefinedVariableExpression
        ' MemberwiseClone leaves the reference fields pointing at the original's objects, so each
        ' collection, group, line and label is then reassigned from its own Clone; _solutionGroup
        ' must exist, so SetDisplayValue must have run, or this throws NullReferenceException.
        iExpr = CType(MemberwiseClone(), EquationsDefinedVariableExpression)
        iExpr._parseComponents = CType(ParseComponents.Clone, TCollection(Of ParseComponent))
        iExpr._displayGroups = CType(DisplayGroups.Clone, TCollection(Of ComponentGroup))
        iExpr._solutionGroup = CType(_solutionGroup.Clone, ComponentGroup)
        iExpr._answerLine = CType(_answerLine.Clone, XLine)
        iExpr._equalsLabel = CType(_equalsLabel.Clone, XLabel)
        Return iExpr
    End Function

    'Draw expression
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        For Each group As ComponentGroup In DisplayGroups
            group.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        _equalsLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        ' The solution appears only when drawKey is True, while the groups, the equals sign and
        ' the answer line are drawn either way.
        If drawKey Then
            _solutionGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer is returned as is, with nothing written.
        If writer Is Nothing Then

        Else
            writer.WriteStartElement("Expression")

            ' Attribute order matters: ReadXml reads these four back by position, not by name.
            writer.WriteAttributeString("parseValue", ParseValue)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteAttributeString("variableLetter", VariableLetter)
            writer.WriteAttributeString("answer", Answer)

            For i As Integer = 0 To ParseComponents.Count - 1
                writer.WriteStartElement("ParseComponent")
                ' CDec parses the stored text with the current culture and the result is written
                ' invariant, so "1,5" under a comma-decimal culture is saved as "1.5".
                If ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                    writer.WriteAttributeString("value", CDec(ParseComponents(i).Value).ToString(CultureInfo.InvariantCulture))
                ElseIf ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                    writer.WriteAttributeString("value", CInt(ParseComponents(i).Value).ToString(CultureInfo.InvariantCulture))
                Else
                    writer.WriteAttributeString("value", ParseComponents(i).Value)
                End If
                ' The type is stored as the enum's integer value, which ReadXml casts back.
                writer.WriteAttributeString("type", CStr(CInt(ParseComponents(i).ParseType)))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        ' A Nothing iterator leaves the object unchanged.
        If iterator Is Nothing Then

        Else

            Dim iteratorChild As XPath.XPathNodeIterator
            Dim component As ParseComponent
            Dim valueText, parseType As String

            ' Attributes are taken by position, in the order WriteXml writes them: parseValue,
            ' solution, variableLetter, answer.
            iterator.Current.MoveToFirstAttribute()
            ParseValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            VariableLetter = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Answer = iterator.Current.Value
            ' Moves the navigator from the attribute axis back to the element before the child
            ' components are selected.
            iterator.Current.MoveToParent()

            valueText = String.Empty
            parseType = String.Empty

            iterator.MoveNext()
            Dim iteratorParseComponent As XPath.XPathNodeIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If iteratorParseComponent.Count > 0 Then
                Do While iteratorParseComponent.MoveNext()
                    iteratorChild = iteratorParseComponent.Current.SelectChildren(XPath.XPathNodeType.Element)
                    ' Each component's value attribute must come before its type attribute,
                    ' matching the order WriteXml writes them.
                    iteratorChild.Current.MoveToFirstAttribute()
                    valueText = iteratorChild.Current.Value
                    iteratorChild.Current.MoveToNextAttribute()
                    parseType = iteratorChild.Current.Value
                    component = New ParseComponent
                    'Convert the string to a decimal, then return an invariant decimal.
                    If parseType = "1" Then
                        component.Value = CStr(Utilities.DecimalStringToInvariantDecimal(valueText))
                    Else
                        component.Value = valueText
                    End If
                    component.ParseType = CType(CInt(parseType), AlgebraComponentTypeEnumeration)
                    ' Components are appended without clearing the list, so reading into an object
                    ' that already has components keeps the old ones; ParseTrial and VariableValue
                    ' are not stored, and SetParseValue rebuilds them from these components.
                    ParseComponents.Add(component)
                Loop
            End If
        End If

    End Sub
    '*****************************************************************************************************************
End Class
End Namespace
