' Builds, solves and lays out one algebra equation from an ordered list of parse components.
' SetParseValue turns the components into two strings: one that can be evaluated, holding the
' variable's numeric value, and a trial copy with an "x" placeholder. CalculateSolution evaluates
' the first with MathParser, then puts each integer from -199 to 200 into the trial string to find
' other values that give the same result, and writes the Solution and Answer text. SetDisplayValue
' turns the components, solution and answer into component groups, and splits out fractions
' written as {numerator}/{denominator}. SetDisplayValue must run before Refresh, the size,
' location, color, Clone and Draw methods, because it creates the solution and answer groups they
' all use. WriteXml and ReadXml store and restore the parse components and the text results.
#Region "Imports"

Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports Bestcode.MathParser
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components

#End Region

Namespace Algebra
Public Class EquationsExpression
    Implements ICloneable

#Region "Private Variables"

    ''' <summary>
    ''' Holds the "=" symbol and the Solution text, placed before or after the display groups
    ''' depending on VariableSide; it is created only by SetDisplayValue.
    ''' </summary>
    Private _solutionGroup As ComponentGroup
    ''' <summary>
    ''' Holds the single "letter = answer" component, which Refresh colors with the key color and
    ''' Draw shows only when drawKey is set.
    ''' </summary>
    Private _answerGroup As ComponentGroup
    ''' <summary>
    ''' Line drawn under the answer. SetLocationLeft sets its horizontal span and SetLocationTop
    ''' sets its vertical position.
    ''' </summary>
    Private _answerLine As New XLine

    Private _pattern As String
    ''' <summary>
    ''' Expression text passed to MathParser. Each Variable component adds its numeric value here,
    ''' so it evaluates to the equation's solution value.
    ''' </summary>
    Private _parseValue As String
    ''' <summary>
    ''' Same text as ParseValue, except each Variable component is written as "x" (or "(x)" when
    ''' negative), so CalculateSolution can substitute trial integers for it.
    ''' </summary>
    Private _parseTrial As String
    Private _parseComponents As New TCollection(Of ParseComponent)
    Private _displayGroups As New TCollection(Of ComponentGroup)
    ''' <summary>
    ''' Decimal result of evaluating ParseValue. Trial results are compared with it before it is
    ''' rounded to MaxDecimalPlaces.
    ''' </summary>
    Private _solutionValue As Decimal
    Private _solution As String
    Private _maxDecimalPlaces As Integer
    ''' <summary>
    ''' Text listing every value found for the variable, joined with " or ", such as "2 or -2".
    ''' </summary>
    Private _answer As String
    ''' <summary>
    ''' 0 puts the solution after the expression and 1 puts it before. Any other value leaves both
    ''' the display groups and the solution group empty.
    ''' </summary>
    Private _variableSide As Integer
    Private _variableLetter As String
    ''' <summary>
    ''' Set by SetParseValue from the last Variable component. It is always the first entry in the
    ''' Answer list.
    ''' </summary>
    Private _variableValue As Decimal
    ''' <summary>
    ''' Chooses between the dot and the other multiplication resource symbol when a SymbolMultiply
    ''' component is displayed.
    ''' </summary>
    Private _dotForMultiplication As Boolean = True
    ''' <summary>
    ''' When set, AddComponents wraps a negative number in parentheses if it directly follows +, -,
    ''' × or ÷.
    ''' </summary>
    Private _preventConsecutiveSymbols As Boolean
    ''' <summary>
    ''' First part index not yet placed in a group while fraction groups are built.
    ''' </summary>
    Private _fractionScanStart As Integer

#End Region

#Region "Properties"

    Public Property Pattern() As String
        Get
            Return _pattern
        End Get

        Set(ByVal value As String)
            _pattern = value
        End Set
    End Property

    Public Property ParseValue() As String
        Get
            Return _parseValue
        End Get

        Set(ByVal value As String)
            _parseValue = value
        End Set
    End Property

    Public Property ParseTrial() As String
        Get
            Return _parseTrial
        End Get

        Set(ByVal value As String)
            _parseTrial = value
        End Set
    End Property

    Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property

    Public ReadOnly Property DisplayGroups() As TCollection(Of ComponentGroup)
        Get
            Return _displayGroups
        End Get
    End Property

    Public Property SolutionValue() As Decimal
        Get
            Return _solutionValue
        End Get

        Set(ByVal value As Decimal)
            _solutionValue = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get

        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get

        Set(ByVal value As Integer)
            _maxDecimalPlaces = value
        End Set
    End Property

    Public Property Answer() As String
        Get
            Return _answer
        End Get

        Set(ByVal value As String)
            _answer = value
        End Set
    End Property

    Public Property VariableSide() As Integer
        Get
            Return _variableSide
        End Get

        Set(ByVal value As Integer)
            _variableSide = value
        End Set
    End Property

    Public Property VariableLetter() As String
        Get
            Return _variableLetter
        End Get

        Set(ByVal value As String)
            _variableLetter = value
        End Set
    End Property

    Public Property VariableValue() As Decimal
        Get
            Return _variableValue
        End Get

        Set(ByVal value As Decimal)
            _variableValue = value
        End Set
    End Property

    Public Property DotForMultiplication() As Boolean
        Get
            Return _dotForMultiplication
        End Get

        Set(ByVal value As Boolean)
            _dotForMultiplication = value
        End Set
    End Property

    Public Property PreventConsecutiveSymbols() As Boolean
        Get
            Return _preventConsecutiveSymbols
        End Get

        Set(ByVal value As Boolean)
            _preventConsecutiveSymbols = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Walks ParseComponents once and rebuilds ParseValue and ParseTrial from empty. A "*" is
    ''' inserted wherever juxtaposition implies a product, and the five flags below record what kind
    ''' of item was appended last. Example: Number 3 followed by Variable 2 gives ParseValue "3*2"
    ''' and ParseTrial "3*x".
    ''' </summary>
    Public Sub SetParseValue()
        ParseValue = String.Empty
        ParseTrial = String.Empty

        ' Every branch resets the flags it does not set, so each flag describes only the item just
        ' appended.
        Dim justDisplayedExponent As Boolean
        Dim justDisplayedRightParenthesisWithoutComma As Boolean
        Dim justDisplayedRightBracketWithoutComma As Boolean
        Dim justDisplayedRightCurlyBraceWithoutComma As Boolean
        Dim justDisplayedVariableWithCoefficient As Boolean

        Dim value As Decimal
        For Each parseItem As ParseComponent In ParseComponents
            Select Case parseItem.ParseType
                ' The exponent value is appended straight after "^". A following Variable gets a
                ' "*", but a following number does not, because the number branch does not check
                ' justDisplayedExponent.
                Case AlgebraComponentTypeEnumeration.Exponent
                    ParseValue &= "^"
                    ParseValue &= parseItem.Value
                    ParseTrial &= "^"
                    ParseTrial &= parseItem.Value
                    justDisplayedExponent = True
                    justDisplayedVariableWithCoefficient = False
                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False

                ' Closing items add no "*" of their own. They only set their flag so that a
                ' following number, variable, or opening item of the same kind is multiplied.
                Case AlgebraComponentTypeEnumeration.RightParenthesis
                    justDisplayedRightParenthesisWithoutComma = True
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False

                    ParseValue &= parseItem.Value
                    ParseTrial &= parseItem.Value

                Case AlgebraComponentTypeEnumeration.RightBracket
                    justDisplayedRightBracketWithoutComma = True
                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False

                    ParseValue &= parseItem.Value
                    ParseTrial &= parseItem.Value

                Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                    justDisplayedRightCurlyBraceWithoutComma = True
                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedExponent = False

                    ParseValue &= parseItem.Value
                    ParseTrial &= parseItem.Value

                ' A "*" goes in before "(" only after ")" or after a number/variable coefficient.
                ' A "]" or "}" before "(" does not trigger it, because each opening kind checks
                ' only its own closing flag.
                Case AlgebraComponentTypeEnumeration.LeftParenthesis
                    If justDisplayedRightParenthesisWithoutComma Or justDisplayedVariableWithCoefficient Then
                        ParseValue &= "*"
                        ParseValue &= parseItem.Value
                        ParseTrial &= "*"
                        ParseTrial &= parseItem.Value
                    Else
                        ParseValue &= parseItem.Value
                        ParseTrial &= parseItem.Value
                    End If

                    justDisplayedVariableWithCoefficient = False

                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False

                Case AlgebraComponentTypeEnumeration.LeftBracket
                    If justDisplayedRightBracketWithoutComma Or justDisplayedVariableWithCoefficient Then
                        ParseValue &= "*"
                        ParseValue &= parseItem.Value
                        ParseTrial &= "*"
                        ParseTrial &= parseItem.Value
                    Else
                        ParseValue &= parseItem.Value
                        ParseTrial &= parseItem.Value
                    End If

                    justDisplayedVariableWithCoefficient = False

                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False

                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                    If justDisplayedRightCurlyBraceWithoutComma Or justDisplayedVariableWithCoefficient Then
                        ParseValue &= "*"
                        ParseValue &= parseItem.Value
                        ParseTrial &= "*"
                        ParseTrial &= parseItem.Value
                    Else
                        ParseValue &= parseItem.Value
                        ParseTrial &= parseItem.Value
                    End If

                    justDisplayedVariableWithCoefficient = False

                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False

                ' Negative numbers are parenthesized so that an operator before them stays valid,
                ' e.g. "2*(-3)" rather than "2*-3".
                Case AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.NumberDecimal
                    ' After an implicit "*" the coefficient flag is cleared rather than set. So in
                    ' a run of three juxtaposed numbers "2 3 4", only the first gap gets a "*" and
                    ' the text becomes "2*34".
                    If justDisplayedVariableWithCoefficient Or justDisplayedRightParenthesisWithoutComma Or justDisplayedRightBracketWithoutComma Or justDisplayedRightCurlyBraceWithoutComma Then
                        ParseValue &= "*"
                        ParseTrial &= "*"

                        value = CDec(parseItem.Value)
                        If value < 0 Then
                            ParseValue &= "(" & parseItem.Value & ")"
                            ParseTrial &= "(" & parseItem.Value & ")"
                        Else
                            ParseValue &= parseItem.Value
                            ParseTrial &= parseItem.Value
                        End If

                        justDisplayedVariableWithCoefficient = False
                    Else
                        value = CDec(parseItem.Value)
                        If value < 0 Then
                            ParseValue &= "(" & parseItem.Value & ")"
                            ParseTrial &= "(" & parseItem.Value & ")"
                        Else
                            ParseValue &= parseItem.Value
                            ParseTrial &= parseItem.Value
                        End If

                        ' A number with no implied product before it becomes a coefficient, so a
                        ' following variable, number or opening item is multiplied by it.
                        justDisplayedVariableWithCoefficient = True
                    End If

                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False

                ' The variable's Value is numeric, and CDec needs it to be. ParseValue receives
                ' that number while ParseTrial receives "x", so both strings keep the same
                ' structure.
                Case AlgebraComponentTypeEnumeration.Variable
                    If justDisplayedVariableWithCoefficient Or justDisplayedRightParenthesisWithoutComma Or justDisplayedRightBracketWithoutComma Or justDisplayedRightCurlyBraceWithoutComma Or justDisplayedExponent Then
                        ParseValue &= "*"
                        ParseTrial &= "*"

                        value = CDec(parseItem.Value)
                        If value < 0 Then
                            ParseValue &= "(" & parseItem.Value & ")"
                            ParseTrial &= "(x)"
                        Else
                            ParseValue &= parseItem.Value
                            ParseTrial &= "x"
                        End If

                        justDisplayedVariableWithCoefficient = False
                    Else
                        value = CDec(parseItem.Value)
                        If value < 0 Then
                            ParseValue &= "(" & parseItem.Value & ")"
                            ParseTrial &= "(x)"
                        Else
                            ParseValue &= parseItem.Value
                            ParseTrial &= "x"
                        End If

                        justDisplayedVariableWithCoefficient = True
                    End If

                    ' With more than one Variable component, the last one processed decides
                    ' VariableValue.
                    VariableValue = CDec(parseItem.Value)

                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False

                ' Operators and any other types are copied unchanged into both strings and clear
                ' every flag, so nothing after them gets an implicit "*".
                Case Else
                    ParseValue &= parseItem.Value
                    ParseTrial &= parseItem.Value
                    justDisplayedVariableWithCoefficient = False
                    justDisplayedRightParenthesisWithoutComma = False
                    justDisplayedRightBracketWithoutComma = False
                    justDisplayedRightCurlyBraceWithoutComma = False
                    justDisplayedExponent = False
            End Select
        Next parseItem
    End Sub

    ''' <summary>
    ''' Returns False and sets Solution to "Invalid Expression" when ParseValue cannot be evaluated;
    ''' in that case Answer is left unchanged. Otherwise it finds up to three more integers that
    ''' reproduce the result, builds Answer, rounds SolutionValue to MaxDecimalPlaces and formats
    ''' Solution. SetParseValue must have run first.
    ''' </summary>
    Public Function CalculateSolution() As Boolean
        Dim parser As New MathParser()
        Dim trialEx As String
        Dim mpTrial As String = ParseTrial
        Dim d As Decimal
        Dim solutions As ArrayList

        Try
            ' MathParser is given "." as the decimal mark. When the parser's culture uses "," as
            ' the separator, commas written by the current culture are turned into dots first.
            If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                ParseValue = ParseValue.Replace(",", ".")
            End If

            parser.Expression = ParseValue
            Dim sD As String = parser.ValueAsString
            ' The result is read back as a string and parsed as Decimal. A value that will not fit
            ' a Decimal is treated like a parse failure.
            If Not Decimal.TryParse(sD, d) Then
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            End If

            SolutionValue = d
        Catch pEx As ParserException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        Catch ofEx As OverflowException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        Catch icEx As InvalidCastException
            Solution = "Invalid Expression"
            SolutionValue = 0
            Return False
        End Try

        trialEx = String.Empty
        solutions = New ArrayList()
        ' The known variable value is listed first, so Answer always starts with it even if no
        ' other trial matches.
        solutions.Add(VariableValue)

        ' Each candidate integer replaces every "x" in the trial string. Negative candidates are
        ' wrapped in parentheses so "3*x" becomes "3*(-5)" rather than "3*-5".
        For i As Integer = -199 To 200
            ' The variable's own value is skipped so it is not listed twice.
            If i = VariableValue Then
                Continue For
            End If

            If i < 0 Then
                trialEx = mpTrial.Replace("x", "(" & i & ")")
            Else
                trialEx = mpTrial.Replace("x", CStr(i))
            End If

            If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                trialEx = trialEx.Replace(",", ".")
            End If
            parser.Expression = trialEx
            Try
                ' The trial result comes back as a Double and is converted to Decimal. A candidate
                ' that fails to parse or overflows is simply passed over.
                d = CDec(parser.ValueAsDouble)
            Catch pEx As ParserException
                Continue For
            Catch ofEx As OverflowException
                Continue For
            End Try

            ' Matches need exact equality with the unrounded SolutionValue. A Double result that
            ' only approximates it is not counted.
            If d = SolutionValue Then
                solutions.Add(i)
                ' The search stops when the list holds four values: the variable value plus three
                ' matches.
                If solutions.Count > 3 Then
                    Exit For
                End If
            End If
        Next i

        Answer = String.Empty
        For i As Integer = 0 To solutions.Count - 1
            If i = solutions.Count - 1 Then
                Answer &= solutions(i).ToString()
            Else
                Answer &= solutions(i).ToString() & " or "
            End If
        Next i
        ' With four values, the trailing " or..." shows that more solutions may exist beyond those
        ' listed, e.g. "2 or -2 or 5 or 7 or...".
        If solutions.Count > 3 Then
            Answer &= " or..."
        End If

        'Solve each decimal to necessary number of decimal places
        If Utilities.GetNumberOfDecimalPlaces(SolutionValue) > MaxDecimalPlaces Then
            ' Rounding happens only after the trial search. Example: 2.345 with MaxDecimalPlaces 2
            ' becomes 2.35, because midpoints round away from zero.
            SolutionValue = Math.Round(SolutionValue, MaxDecimalPlaces, MidpointRounding.AwayFromZero)
        End If

        Solution = Utilities.NumberToCurrentCultureFormat(SolutionValue)

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the solution and answer groups from Solution, Answer and VariableLetter, so
    ''' CalculateSolution should run first. The display groups are rebuilt through
    ''' AddDisplayComponents only when VariableSide is 0 or 1.
    ''' </summary>
    Public Sub SetDisplayValue()
        _solutionGroup = New ComponentGroup()
        _answerGroup = New ComponentGroup()

        Dim displayItem As DisplayComponent

        ' VariableSide decides which side of "=" the computed solution sits on. The expression
        ' groups themselves are the same in both cases.
        Select Case VariableSide
            Case 0
                'Solution in back
                AddDisplayComponents()
                displayItem = New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolEquivalent, "=")
                displayItem.Symbol = True
                _solutionGroup.NonFractionalComponents.Add(displayItem)
                displayItem = New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
                _solutionGroup.NonFractionalComponents.Add(displayItem)
                Exit Select

            Case 1
                'Solution in front
                displayItem = New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
                _solutionGroup.NonFractionalComponents.Add(displayItem)
                displayItem = New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolEquivalent, "=")
                displayItem.Symbol = True
                _solutionGroup.NonFractionalComponents.Add(displayItem)
                AddDisplayComponents()
                Exit Select
        End Select

        ' The answer always shows the variable letter and the full Answer list, e.g. "x = 2 or
        ' -2", whatever VariableSide is.
        displayItem = New DisplayComponent(AlgebraComponentTypeEnumeration.Answer, VariableLetter & " = " & Answer)
        _answerGroup.NonFractionalComponents.Add(displayItem)
    End Sub

    ''' <summary>
    ''' Rebuilds DisplayGroups from ParseComponents. A division counts as a fraction only when the
    ''' component just before it is "}", as in {3}/{4}. If any such division exists, each one is cut
    ''' into before, fraction and after groups; otherwise everything forms one inline group.
    ''' </summary>
    Public Sub AddDisplayComponents()
        Dim divisionIndex As Integer
        Dim divisionIndices() As Integer = Nothing

        DisplayGroups.Clear()
        ' The scan start must go back to 0, because ProcessFractionalComponents advances it past
        ' each fraction in turn.
        _fractionScanStart = 0

        Dim fractional As Boolean
        Dim i As Integer = 0
        ' Records the index of every division symbol in order. ReDim Preserve grows the array by
        ' one per division found.
        For j As Integer = 0 To ParseComponents.Count - 1
            If ParseComponents(j).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Then
                fractional = True
                ReDim Preserve divisionIndices(i)
                divisionIndices(i) = j
                i += 1
            End If
        Next j

        Dim fraction As Boolean
        ' A division not preceded by "}" stays an inline ÷ symbol and does not make the expression
        ' fractional.
        If fractional Then

            For i = 0 To divisionIndices.Length - 1
                divisionIndex = divisionIndices(i)
                If divisionIndex > 0 Then
                    If ParseComponents(divisionIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        fraction = True
                        Exit For
                    End If
                End If
            Next i
        End If

        If fraction Then
            'Create display groups with fractions
            For i = 0 To divisionIndices.Length - 1
                ' Fractions are processed left to right. Each call starts scanning where the
                ' previous fraction's denominator ended.
                divisionIndex = divisionIndices(i)
                If divisionIndex > 0 Then
                    If ParseComponents(divisionIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        ProcessFractionalComponents(divisionIndex)
                    End If
                End If
            Next i
        Else
            'Create display groups without fractions
            ProcessNonFractionalComponents()
        End If
    End Sub

    ''' <summary>
    ''' With no fractions, every component from the first to the last goes into one non-fractional
    ''' group.
    ''' </summary>
    Private Sub ProcessNonFractionalComponents()
        Dim displayGroup As New ComponentGroup()
        AddComponents(0, ParseComponents.Count - 1, displayGroup.NonFractionalComponents)
        DisplayGroups.Add(displayGroup)
    End Sub

    ''' <summary>
    ''' Splits the components around one {numerator}/{denominator} division into up to three groups:
    ''' the inline text before the fraction, the fraction itself, and (for the last fraction only)
    ''' the inline text after it. Example: 2 + { 3 } / { 4 } - 1 (indices 0 to 10, division at 5)
    ''' gives a before group of 0..1, a numerator of 3..3, a denominator of 7..7 and an after group
    ''' of 9..10.
    ''' </summary>
    Private Sub ProcessFractionalComponents(ByVal divisionIndex As Integer)
        Dim beforeEndIndex As Integer
        Dim beforeStartIndex As Integer

        Dim numeratorEndIndex As Integer
        Dim numeratorStartIndex As Integer


        Dim denominatorEndIndex As Integer
        Dim denominatorStartIndex As Integer

        Dim afterEndIndex As Integer
        Dim afterStartIndex As Integer

        Dim displayGroup As ComponentGroup

        ' Finds the numerator between the scan start and the division. Consecutive "{" are skipped
        ' so the start is the innermost brace, and the first "}" not directly after another "}"
        ' ends the numerator.
        For i As Integer = _fractionScanStart To divisionIndex - 1
            Select Case ParseComponents(i).ParseType
                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace

                    ' In "{{", the outer brace is passed over, so numeratorStartIndex ends up just
                    ' after the last "{" in the run.
                    If ParseComponents.Count - 1 >= i + 1 AndAlso ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                        Continue For
                    End If
                    numeratorStartIndex = i + 1

                Case AlgebraComponentTypeEnumeration.RightCurlyBrace

                    If i > 0 AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        Continue For
                    End If
                    numeratorEndIndex = i - 1
                    Exit For
            End Select
        Next i

        ' The denominator is found the same way, scanning right of the division up to its closing
        ' "}".
        For i As Integer = divisionIndex + 1 To ParseComponents.Count - 1
            Select Case ParseComponents(i).ParseType

                Case AlgebraComponentTypeEnumeration.LeftCurlyBrace

                    If ParseComponents.Count - 1 >= i + 1 AndAlso ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                        Continue For
                    End If
                    denominatorStartIndex = i + 1

                Case AlgebraComponentTypeEnumeration.RightCurlyBrace

                    If i > 0 AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        Continue For
                    End If
                    denominatorEndIndex = i - 1
                    Exit For
            End Select
        Next i

        ' The "{" sits at numeratorStartIndex - 1, so the before group ends at numeratorStartIndex
        ' - 2. It exists only if at least one component lies between the scan start and that
        ' brace.
        If numeratorStartIndex >= _fractionScanStart + 2 Then
            beforeStartIndex = _fractionScanStart
            beforeEndIndex = numeratorStartIndex - 2

            displayGroup = New ComponentGroup()
            AddComponents(beforeStartIndex, beforeEndIndex, displayGroup.NonFractionalComponents)
            DisplayGroups.Add(displayGroup)
        End If

        ' If no "{" was found, numeratorStartIndex stays 0 and no fraction group is made.
        If numeratorStartIndex > 0 Then
            displayGroup = New ComponentGroup()
            AddComponents(numeratorStartIndex, numeratorEndIndex, displayGroup.NumeratorComponents)
            AddComponents(denominatorStartIndex, denominatorEndIndex, displayGroup.DenominatorComponents)
            DisplayGroups.Add(displayGroup)
        End If

        ' Skips the denominator's closing "}". The next fraction's before group then starts at the
        ' component after it.
        _fractionScanStart = denominatorEndIndex + 2
        Dim lastFraction As Boolean = True
        ' Any later "}" followed by a division means another fraction follows. The text up to it
        ' is then left for that call's before group instead of being emitted here.
        For i As Integer = denominatorEndIndex + 2 To ParseComponents.Count - 1
            If ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                lastFraction = False
            End If
        Next i

        ' The after group is made only when at least one component lies past the closing "}" at
        ' denominatorEndIndex + 1.
        If lastFraction AndAlso denominatorEndIndex < ParseComponents.Count - 2 Then
            afterStartIndex = denominatorEndIndex + 2
            afterEndIndex = ParseComponents.Count - 1

            displayGroup = New ComponentGroup()
            AddComponents(afterStartIndex, afterEndIndex, displayGroup.NonFractionalComponents)
            DisplayGroups.Add(displayGroup)
        End If
    End Sub

    ''' <summary>
    ''' Appends display components for ParseComponents from startIndex to endIndex inclusive. It
    ''' hides a coefficient of 1 before a variable and, when PreventConsecutiveSymbols is set,
    ''' brackets negative numbers that follow an operator.
    ''' </summary>
    Private Sub AddComponents(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal components As TCollection(Of DisplayComponent))
        Dim parseItem As ParseComponent
        Dim addParentheses As Boolean
        Dim displayItem As DisplayComponent

        For i As Integer = startIndex To endIndex
            parseItem = ParseComponents(i)

            ' A number equal to "1" directly followed by a Variable is dropped, so "1x" displays
            ' as "x". The check looks at the next component in the whole list, even when that
            ' component lies outside the range being added.
            If (parseItem.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Or parseItem.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal) AndAlso parseItem.Value = "1" AndAlso i < ParseComponents.Count - 1 AndAlso ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.Variable Then
                Continue For
            End If

            ' Example: the components 3, -, -2 display as "3 - (-2)". Only the number itself is
            ' wrapped, and the flag resets straight after the closing parenthesis.
            If PreventConsecutiveSymbols AndAlso i > 0 AndAlso (parseItem.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Or parseItem.ParseType = AlgebraComponentTypeEnumeration.NumberInteger) AndAlso parseItem.Value.Substring(0, 1) = "-" AndAlso (ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolAddition Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolMultiply Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolSubtraction) Then
                displayItem = New DisplayComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, "(")
                components.Add(displayItem)
                addParentheses = True
            End If

            displayItem = GetDisplayComponent(parseItem)

            components.Add(displayItem)

            If addParentheses Then
                displayItem = New DisplayComponent(AlgebraComponentTypeEnumeration.RightParenthesis, ")")
                components.Add(displayItem)
                addParentheses = False
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Converts one parse component to its display form. Operators take their display text from
    ''' resources and are marked as symbols. A variable shows VariableLetter instead of its numeric
    ''' value, and other types show their stored value unchanged.
    ''' </summary>
    Private Function GetDisplayComponent(ByVal component As ParseComponent) As DisplayComponent
        Dim displayItem As DisplayComponent

        Select Case component.ParseType
            Case AlgebraComponentTypeEnumeration.Variable
                displayItem = New DisplayComponent(component.ParseType, VariableLetter)
                Exit Select

            Case AlgebraComponentTypeEnumeration.SymbolAddition
                displayItem = New DisplayComponent(component.ParseType, My.Resources.SymbolAddition)
                displayItem.Symbol = True
                Exit Select

            Case AlgebraComponentTypeEnumeration.SymbolSubtraction
                displayItem = New DisplayComponent(component.ParseType, My.Resources.SymbolSubtraction)
                displayItem.Symbol = True
                Exit Select

            Case AlgebraComponentTypeEnumeration.SymbolDivision
                ' The division symbol text comes from Utilities.GetHorizontalDivisionFormat
                ' instead of a resource string.
                displayItem = New DisplayComponent(component.ParseType, Utilities.GetHorizontalDivisionFormat())
                displayItem.Symbol = True
                Exit Select

            Case AlgebraComponentTypeEnumeration.SymbolMultiply
                If DotForMultiplication Then
                    displayItem = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplicationDot)
                Else
                    displayItem = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplication)
                End If
                displayItem.Symbol = True
                Exit Select

            Case Else
                displayItem = New DisplayComponent(component.ParseType, component.Value)
                Exit Select
        End Select

        Return displayItem
    End Function

    ''' <summary>
    ''' Display groups and the solution group use the normal color, while the answer group uses
    ''' keyColor.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim component As ComponentGroup
        For Each component In DisplayGroups
            component.Refresh(font, color)
        Next component

        _solutionGroup.Refresh(font, color)
        _answerGroup.Refresh(font, keyColor)
    End Sub

    ''' <summary>
    ''' The sum of all group widths. It does not include the 2-unit gaps or the 10-unit answer
    ''' offset that SetLocationLeft adds.
    ''' </summary>
    Public Function CalculateWidth() As Integer
        Dim width As Integer
        Dim component As ComponentGroup
        For Each component In DisplayGroups
            width += component.CalculateWidth()
        Next component

        width += _solutionGroup.CalculateWidth()
        width += _answerGroup.CalculateWidth()

        Return width
    End Function

    ''' <summary>
    ''' The row height is the tallest of the display, solution and answer groups.
    ''' </summary>
    Public Function CalculateHeight() As Integer
        Dim height As Integer
        Dim objHeight As Integer

        Dim component As ComponentGroup
        For Each component In DisplayGroups
            objHeight = component.CalculateHeight()
            If objHeight > height Then
                height = objHeight
            End If
        Next component

        objHeight = _solutionGroup.CalculateHeight()
        If objHeight > height Then
            height = objHeight
        End If

        objHeight = _answerGroup.CalculateHeight()
        If objHeight > height Then
            height = objHeight
        End If

        Return height
    End Function

    ''' <summary>
    ''' Places groups left to right starting after the numbering column. There is a 2-unit gap after
    ''' each display group, none around the solution group, and 10 units before the answer. Example:
    ''' left 0, numberingWidth 20, spacing 5, display widths 30 and 40, solution width 15,
    ''' VariableSide 0 gives display groups at 25 and 57, the solution at 99 and the answer at 124.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer, ByVal numberingWidth As Integer, ByVal spacing As Integer, ByVal columnWidth As Integer)
        Dim componentX As Integer = left + numberingWidth + spacing
        Select Case VariableSide
            Case 0
                For Each component As ComponentGroup In DisplayGroups
                    'Set location for each display group
                    component.SetLocationLeft(componentX)
                    componentX += component.Width
                    componentX += 2
                Next component

                'Set location for solution group
                _solutionGroup.SetLocationLeft(componentX)
                componentX += _solutionGroup.Width
                Exit Select

            Case 1
                'Set location for solution group
                _solutionGroup.SetLocationLeft(componentX)
                componentX += _solutionGroup.Width

                For Each component As ComponentGroup In DisplayGroups
                    'Set location for each display group
                    component.SetLocationLeft(componentX)
                    componentX += component.Width
                    componentX += 2
                Next component
                Exit Select
        End Select

        'Set location for answer group
        componentX += 10
        _answerGroup.SetLocationLeft(componentX)

        'Set location for answer line
        _answerLine.X1 = componentX
        ' The answer line runs from the start of the answer to the right edge of the column, so
        ' its length depends on columnWidth rather than on the answer's width.
        _answerLine.X2 = left + columnWidth
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        For Each component As ComponentGroup In DisplayGroups
            component.SetLocationTop(top)
        Next component

        _solutionGroup.SetLocationTop(top)
        ' All groups share one top. The answer line is then set at the answer group's bottom edge,
        ' top plus its Height.
        _answerGroup.SetLocationTop(top)

        'Set location for answer line
        _answerLine.Y1 = top + _answerGroup.Height
        _answerLine.Y2 = top + _answerGroup.Height
    End Sub

    ''' <summary>
    ''' Shifts every part by the same amount, the answer line's two ends included, so relative
    ''' positions stay as SetLocationLeft set them.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        For Each component As ComponentGroup In DisplayGroups
            component.AdjustLocationLeft(leftAdjustment)
        Next component

        _solutionGroup.AdjustLocationLeft(leftAdjustment)
        _answerGroup.AdjustLocationLeft(leftAdjustment)
        _answerLine.X1 += leftAdjustment
        _answerLine.X2 += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        For Each component As ComponentGroup In DisplayGroups
            component.AdjustLocationTop(topAdjustment)
        Next component

        _solutionGroup.AdjustLocationTop(topAdjustment)
        _answerGroup.AdjustLocationTop(topAdjustment)
        _answerLine.Y1 += topAdjustment
        _answerLine.Y2 += topAdjustment
    End Sub

    Public Function AcquireAnswerWidth() As Integer
        Return _answerGroup.Width
    End Function

    ''' <summary>
    ''' Sends the same color to the answer group and the line. Refresh, by contrast, gives the
    ''' answer group keyColor.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
        For Each component As ComponentGroup In DisplayGroups
            component.ApplyFontColorChange(color)
        Next component

        _solutionGroup.ApplyFontColorChange(color)
        _answerGroup.ApplyFontColorChange(color)
        _answerLine.Color = color
    End Sub

    ''' <summary>
    ''' Recolors only the answer group's components, leaving the display groups, the solution group
    ''' and the answer line as they are.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each displayItem As DisplayComponent In _answerGroup.NonFractionalComponents
            displayItem.Color = keyColor
        Next displayItem
    End Sub

    Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _answerLine.Visible = visible
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the strings and value fields. The collections, groups and answer line
    ''' are then replaced with the results of their own Clone methods, rather than the copy holding
    ''' the originals' references. _solutionGroup and _answerGroup must already exist, so
    ''' SetDisplayValue must have run.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim propertySet As EquationsExpression = DirectCast(MemberwiseClone(), EquationsExpression)
        propertySet._parseComponents = DirectCast(ParseComponents.Clone(), TCollection(Of ParseComponent))
        propertySet._displayGroups = DirectCast(DisplayGroups.Clone(), TCollection(Of ComponentGroup))
        propertySet._solutionGroup = DirectCast(_solutionGroup.Clone(), ComponentGroup)
        propertySet._answerGroup = DirectCast(_answerGroup.Clone(), ComponentGroup)
        propertySet._answerLine = DirectCast(_answerLine.Clone(), XLine)
        Return propertySet
    End Function

    ''' <summary>
    ''' Display groups, solution group and answer line are drawn on every call. The answer group is
    ''' drawn only when drawKey is True.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        For Each component As ComponentGroup In DisplayGroups
            component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next component

        _solutionGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)

        If drawKey Then
            _answerGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If
    End Sub

#Region "Xml Methods"

    ''' <summary>
    ''' Writes one "Expression" element with its attributes and one "ParseComponent" child per
    ''' component, and returns the same writer. Nothing is written when writer is Nothing.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            ' ReadXml reads these attributes by position, not by name, so their order here must
            ' not change.
            writer.WriteStartElement("Expression")

            'Write properties
            writer.WriteAttributeString("parseValue", ParseValue)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteAttributeString("variableLetter", VariableLetter)
            writer.WriteAttributeString("variableSide", CStr(VariableSide))
            writer.WriteAttributeString("answer", Answer)

            'Write Parse Components
            For i As Integer = 0 To ParseComponents.Count - 1
                writer.WriteStartElement("ParseComponent")
                ' Numbers are written in invariant culture, so a file saved under one culture
                ' reads back under another.
                If ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                    writer.WriteAttributeString("value", CDec(ParseComponents(i).Value).ToString(CultureInfo.InvariantCulture))
                ElseIf ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                    writer.WriteAttributeString("value", CInt(ParseComponents(i).Value).ToString(CultureInfo.InvariantCulture))
                Else
                    writer.WriteAttributeString("value", ParseComponents(i).Value)
                End If
                ' The component type is stored as its integer enum value, and ReadXml casts it
                ' back the same way.
                writer.WriteAttributeString("type", CStr(CInt(ParseComponents(i).ParseType)))
                writer.WriteEndElement()
            Next i
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Restores the Expression attributes by position, in the order WriteXml writes them, then
    ''' appends one ParseComponent per child element. Existing entries in ParseComponents are not
    ''' cleared first.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            'Read attributes
            ParseValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            VariableLetter = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            VariableSide = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Answer = iterator.Current.Value
            ' After the attributes, the navigator returns to the element so the child
            ' ParseComponent elements can be selected.
            iterator.Current.MoveToParent()

            Dim childrenIterator As XPathNodeIterator
            Dim parseItem As ParseComponent
            Dim value As String = String.Empty
            Dim typeValue As String = String.Empty
            iterator.MoveNext()
            Dim grandChildrenIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If grandChildrenIterator.Count > 0 Then
                Do While grandChildrenIterator.MoveNext()
                    childrenIterator = grandChildrenIterator.Current.SelectChildren(XPathNodeType.Element)
                    ' Each child's first attribute is taken as its value and the second as its
                    ' type code, matching the order WriteXml uses.
                    childrenIterator.Current.MoveToFirstAttribute()
                    value = childrenIterator.Current.Value
                    childrenIterator.Current.MoveToNextAttribute()
                    typeValue = childrenIterator.Current.Value

                    parseItem = New ParseComponent()
                    ' Only type code "1" has its value re-parsed through invariant decimal
                    ' conversion before being stored back as a string.
                    If typeValue = "1" Then
                        parseItem.Value = CStr(Utilities.DecimalStringToInvariantDecimal(value))
                    Else
                        parseItem.Value = value
                    End If
                    parseItem.ParseType = CType(CInt(typeValue), AlgebraComponentTypeEnumeration)
                    ' Components are appended in document order, which matters because every
                    ' parsing and layout method relies on that order.
                    ParseComponents.Add(parseItem)
                Loop
            End If
        End If
    End Sub

#End Region

#End Region

End Class

End Namespace
