' Builds, lays out, saves and reloads a worksheet of algebra exercises in which one variable takes
' a single random value and each exercise is built from a text pattern. The constructor loads
' patterns from a settings file, or from defaults. GenerateNewData turns a randomly chosen active
' pattern into parse components for each exercise, retrying until the solution passes the negative
' and fractional limits and differs from earlier expressions. CreateExercises wraps each
' expression in an exercise item, UpdateExerciseValues and LoadExpressionsDisplay push display
' options and rendered values into them, and RefreshStructure sizes them. Expressions and Items
' are paired by index, so Items must be rebuilt whenever Expressions is regenerated or read.
#Region "Imports"
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports System.ComponentModel


#End Region

Namespace Algebra

    ''' <summary>
    ''' Exercise set whose exercises share one variable value; each instance owns its own pattern
    ''' and expression collections, and Clone gives the copy separate ones.
    ''' </summary>
    Public Class EquationsDefinedVariable
        Inherits ExerciseSet


#Region "Declarations"

        ''' <summary>
        ''' Generated or read expressions; entry i is attached to the i-th item in Items by
        ''' LoadExpressionsDisplay, so the two lists must stay in the same order.
        ''' </summary>
        Private _expressions As New TCollection(Of EquationsDefinedVariableExpression)

#End Region

#Region "Constants"


#End Region

#Region "Properties"

        ''' <summary>
        ''' Patterns with an active flag; the whole collection is replaced by
        ''' LoadPatternsCollection, the patterns editor and reading, and only active entries feed
        ''' generation.
        ''' </summary>
        Private _patterns As TCollection(Of PatternItem) = New TCollection(Of PatternItem)
        Public ReadOnly Property Expressions() As TCollection(Of EquationsDefinedVariableExpression)
            Get
                Return _expressions
            End Get
        End Property

        Public ReadOnly Property Patterns As TCollection(Of PatternItem)
            Get
                Return _patterns
            End Get
        End Property

        ''' <summary>
        ''' Inclusive high end of the random draws; GenerateNewData passes rh + 1 to MyRandom.Next
        ''' so that this value itself can be drawn.
        ''' </summary>
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
        Public Property RangeHigh As Integer = 9
        ''' <summary>
        ''' Low end of the random draws; it is passed through Utilities.CheckMinValue together with
        ''' RangeHigh before any draw.
        ''' </summary>
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
        Public Property RangeLow As Integer = 1
        ''' <summary>
        ''' Choice text expanded by Utilities.GetDecimalPlaces into a 100-entry list of place
        ''' counts; the integer default is converted to the string "0".
        ''' </summary>
        <Browsable(True), _
        Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor)), _
        TypeConverter(GetType(ConverterGeneric))> _
        Public Property DecimalPlaces As String = 0
        ''' <summary>
        ''' Copied into every expression at generation, before rendering and when reading, so
        ''' changing it affects how existing solutions are displayed.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9), _
         Browsable(True)> _
        Public Property MaxDecimalPlaces As Integer = 3
        ''' <summary>
        ''' Choice text expanded by Utilities.GetExponents into a 100-entry list consumed by the "e"
        ''' pattern token.
        ''' </summary>
        <Browsable(True), _
        Editor(GetType(EditorExponents), GetType(UITypeEditor)), _
        TypeConverter(GetType(ConverterGeneric))> _
        Public Property Exponents As String = 2

        Private _editPatterns As String = String.Empty
        ''' <summary>
        ''' Backs the grid's edit button row; the setter stores String.Empty whatever is assigned,
        ''' so the row never holds text and the editor is reached through EditElement1.
        ''' </summary>
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property EditPatterns As String
            Get
                Return _editPatterns
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _editPatterns = value
            End Set
        End Property

        ''' <summary>
        ''' When set, generation retries until a solution is not below zero, giving up after the
        ''' retry limit.
        ''' </summary>
        <Browsable(True), _
         PropertyValueDisplayedAs("", "")> _
        Public Property LimitNegativeSolutions As Boolean
        <Browsable(True), _
       PropertyValueDisplayedAs("", "")> _
        Public Property LimitFractionalSolutions As Boolean
        ''' <summary>
        ''' One of the listed letters; it appears in the instruction text and is copied into each
        ''' expression by UpdateExerciseValues.
        ''' </summary>
        <Browsable(True), _
        PropertyValueDisplayedAs("a", "b", "k", "n", "x", "y", "z")> _
        Public Property VariableLetter As String = "y"
        <Browsable(True), _
         PropertyValueDisplayedAs("", "")> _
        Public Property DotForMultiplication As Boolean
        <Browsable(True), _
        PropertyValueDisplayedAs("", "")> _
        Public Property PreventConsecutiveSymbols As Boolean

#End Region

#Region "MS Methods"
        ''' <summary>
        ''' Appends this set's rows between the base class's initial and final rows. Each row's Tag
        ''' is a PropertyTagEnumeration value: rows that change generated numbers use
        ''' ExerciseSetGenerate, while dot and consecutive-symbol options use ExerciseSetUpdate
        ''' because UpdateExerciseValues only copies them into expressions.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim penumerator As PropertyEnumerator = Nothing
            Dim pItem As PropertyEnumerator = Nothing
            penumerator = MyBase.GetInitialProperties(propGrid)
            pItem = propGrid.AppendProperty(penumerator, 2, "Answer Lines", Me, "AnswerLine", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pItem.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pItem.Property.Comment = "Determines whether an answer line is provided for each exercise."
            ' The range text repeats the validator bounds -99 and 99, formatted for the current
            ' culture, so it reads "-99 to 99".
            Dim rangeLowText As String = (-99).ToString("N0", CultureInfo.CurrentCulture)
            Dim orLabel As String = " to "
            Dim rangeHighText As String = (99).ToString("N0", CultureInfo.CurrentCulture)
            Dim range As String = rangeLowText & orLabel & rangeHighText
            pItem = propGrid.AppendProperty(penumerator, 1, "Range High", Me, "RangeHigh", "")
            pItem.Property.Comment = "Sets the high end of the value range. Valid values: " & range
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem = propGrid.AppendProperty(penumerator, 1, "Range Low", Me, "RangeLow", "")
            pItem.Property.Comment = "Sets the low end of the value range. Valid values: " & range
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem = propGrid.AppendProperty(penumerator, 8001, "Decimals", Me, "DecimalPlaces", "")
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem.Property.Comment = "Sets the number of decimal places in the decimal values."
            pItem = propGrid.AppendProperty(penumerator, 4, "Decimals in Solution", Me, "MaxDecimalPlaces", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pItem.Property.Comment = "Limits the number of decimal places appearing in the solution. Valid values: 1 to 9"
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem = propGrid.AppendProperty(penumerator, 1, "Exponents", Me, "Exponents", "")
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem.Property.Comment = "Sets the number of exponents."
            pItem = propGrid.AppendProperty(penumerator, 12, "Edit Patterns", Me, "EditPatterns", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pItem.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pItem.Property.Comment = "Opens the patterns editor."
            pItem = propGrid.AppendProperty(penumerator, 2, "Limit Negative Solutions", Me, "LimitNegativeSolutions", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem.Property.Comment = "Limits negative solutions where possible."
            pItem = propGrid.AppendProperty(penumerator, 2, "Limit Fractional Solutions", Me, "LimitFractionalSolutions", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem.Property.Comment = "Limits fractional solutions where possible."
            pItem = propGrid.AppendProperty(penumerator, 1, "Variable Letter", Me, "VariableLetter", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("list")
            pItem.Property.Comment = "Sets the letter to represent the variable."
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pItem = propGrid.AppendProperty(penumerator, 2, "Use Dot for Multiplication", Me, "DotForMultiplication", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            pItem.Property.Comment = "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."
            pItem = propGrid.AppendProperty(penumerator, 2, "Prevent Consecutive Symbols", Me, "PreventConsecutiveSymbols", "")
            pItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pItem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pItem.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            pItem.Property.Comment = "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"
            MyBase.GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' Patterns are loaded here, so every new set already holds file or default patterns before
        ''' its first generate call.
        ''' </summary>
        Public Sub New()
            ElementName = "Algebra.EquationsDefinedVariable"
            Name = "Equations - Defined Variable"
            Instructions.Text = "Solve for the variable."
            HasAnswerBank = True
            LoadPatternsCollection()
        End Sub

        Private Sub LoadPatternsCollection()
            ' An empty path from VerifyFilePath, a document that fails to load, or a root that is
            ' not an EquationsIPatterns file all fall back to the default patterns.
            Dim path As String = EquationsIUtilities.VerifyFilePath(FormWorkspace.AppSettings.DefinedVariablePatternsFilePath)
            Dim patternsFile As New XmlDocument
            If path = String.Empty Then
                _patterns = EquationsIUtilities.GetDefaultPatterns
            Else
                patternsFile = EquationsIUtilities.GetXmlDocument(path)
                If patternsFile Is Nothing Then
                    _patterns = EquationsIUtilities.GetDefaultPatterns
                Else
                    Dim navigator As XPathNavigator = patternsFile.CreateNavigator()
                    If EquationsIUtilities.FileIsMatch(navigator, "EquationsIPatterns") = False Then
                        _patterns = EquationsIUtilities.GetDefaultPatterns
                    Else
                        ' Moves to the first Patterns element, then iterates its child elements;
                        ' each child is read by attribute position, first the active flag and then
                        ' the value, the same order WritePatternsCollection writes.
                        Dim iPatternsIterator As XPathNodeIterator = navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
                        iPatternsIterator.MoveNext()
                        iPatternsIterator = iPatternsIterator.Current.SelectChildren(XPathNodeType.Element)
                        If iPatternsIterator.Count > 0 Then
                            Do While iPatternsIterator.MoveNext
                                Dim pi As New PatternItem
                                iPatternsIterator.Current.MoveToFirstAttribute()
                                ' The attribute text is converted implicitly to the Active
                                ' property's type, so it must be text that conversion accepts,
                                ' such as the True or False written on save.
                                pi.Active = iPatternsIterator.Current.Value
                                iPatternsIterator.Current.MoveToNextAttribute()
                                pi.Value = iPatternsIterator.Current.Value
                                Patterns.Add(pi)
                                ' Moves the navigator from the attribute back to the pattern
                                ' element before the iterator advances to the next sibling.
                                iPatternsIterator.Current.MoveToParent()
                            Loop
                        End If
                        ' A matching file with no pattern children still ends up with the
                        ' defaults.
                        If _patterns.Count = 0 Then
                            _patterns = EquationsIUtilities.GetDefaultPatterns
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Order matters: new expressions are built, Items is rebuilt from them, display options
        ''' are applied, and then values are rendered and paired with items by index before the base
        ''' class finishes.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            UpdateExerciseValues()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Reuses the existing expressions and numbers and reapplies only display options, so
        ''' settings tagged ExerciseSetUpdate never change the values.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateExerciseValues()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Expressions are already filled by ReadElement at this point, so only items, rendered
        ''' values and layout need rebuilding.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            LoadExpressionsDisplay()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Creates one expression per exercise from the active patterns and fills in random
        ''' numbers. The variable value is chosen once and shared by all expressions, and the
        ''' instruction text is rewritten to show it.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            'DEFS
            Dim decimalPlacesList As Integer()
            Dim exponentList As Integer()
            Dim number As Integer
            Dim decimalValue As String = String.Empty
            Dim exponent As String = String.Empty
            Dim decimalCount As Integer
            Dim component As ParseComponent
            Dim token As String = String.Empty
            Dim pointer As Integer
            Dim rl As Integer = RangeLow
            Dim rh As Integer = RangeHigh
            Dim decimalCheck As Boolean
            Dim d As Integer
            Dim correctValue As Integer
            Dim duplicateCheck As Boolean
            Dim ex As EquationsDefinedVariableExpression
            ' Later draws use this adjusted low end rather than RangeLow directly.
            rl = Utilities.CheckMinValue(rl, rh)
            Dim patternList As New ArrayList
            Dim p As PatternItem
            For Each p In Patterns
                If p.Active Then
                    patternList.Add(p.Value)
                End If
            Next
            ' With no active pattern, every exercise uses "n + v", a random integer plus the
            ' variable; spaces are skipped by the tokenizer.
            If patternList.Count = 0 Then patternList.Add("n + v")
            ' Items still refer to the old expressions until CreateExercises runs after this
            ' method.
            Expressions.Clear()
            'MAIN
            For i = 0 To NumberOfExercises - 1
                Dim exercise As New EquationsDefinedVariableExpression
                exercise.MaxDecimalPlaces = MaxDecimalPlaces
                ' Each exercise takes a random active pattern independently, so a pattern can
                ' repeat and another can be left unused.
                pointer = MyRandom.Next(patternList.Count)
                exercise.Pattern = patternList(pointer)
                Expressions.Add(exercise)
            Next
            ' Both lists hold 100 entries and are indexed below by Utilities.GetDecimalCounter.
            exponentList = Utilities.GetExponents(Exponents, 100)
            decimalPlacesList = Utilities.GetDecimalPlaces(DecimalPlaces, 100)
            DuplicateCount = 0
            ' Up to 11 draws for a non-zero variable value; if every draw is zero, as with a range
            ' of 0 to 0, the value stays 0.
            For n = 0 To 10
                correctValue = MyRandom.Next(rl, rh + 1)
                If correctValue <> 0 Then
                    Exit For
                End If
            Next
            ' Replaces the constructor's instruction text with the chosen value, for example
            ' "Evaluate each expression when y = 4."
            Instructions.Text = "Evaluate each expression when " & VariableLetter & " = " & correctValue & "."
            For i = 0 To Expressions.Count - 1
                ex = Expressions(i)
                'PREP
                If ex.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
                    decimalCheck = True
                Else
                    decimalCheck = False
                End If
                'EXERCISE
                For attempt = 0 To 30
                    For tries = 0 To 20
                        ex.ParseComponents.Clear()
                        ' Reads the pattern one character at a time: v, n, d and e become values,
                        ' while brackets and operators become symbol components. "=" and spaces,
                        ' and any character without a case, add nothing.
                        For position = 0 To (ex.Pattern.Length - 1)
                            token = ex.Pattern.Substring(position, 1)
                            Select Case token
                                Case "v"
                                    'variable
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, correctValue)
                                    ex.ParseComponents.Add(component)
                                Case "n"
                                    'integer
                                    If decimalCheck Then
                                        For k = 0 To 10
                                            number = MyRandom.Next(rl, rh + 1)
                                            If number <> 0 Then
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        number = MyRandom.Next(rl, rh + 1)
                                    End If
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, number)
                                    ex.ParseComponents.Add(component)
                                Case "d"
                                    'decimal
                                    If decimalCheck Then
                                        For k = 0 To 10
                                            d = MyRandom.Next(rl, rh + 1)
                                            If d <> 0 Then
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        d = MyRandom.Next(rl, rh + 1)
                                    End If
                                    ' The integer d is scaled by the chosen place count; for
                                    ' example, d = 7 with 2 places gives 0.07.
                                    decimalCount = decimalPlacesList(Utilities.GetDecimalCounter)
                                    decimalValue = GetDecimalValue(d, decimalCount)
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, decimalValue)
                                    ex.ParseComponents.Add(component)
                                Case "e"
                                    'exponent
                                    exponent = exponentList(Utilities.GetDecimalCounter())
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, exponent)
                                    ex.ParseComponents.Add(component)
                                Case "("
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, token)
                                    ex.ParseComponents.Add(component)
                                Case ")"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, token)
                                    ex.ParseComponents.Add(component)
                                Case "*"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, token)
                                    ex.ParseComponents.Add(component)
                                Case "/"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, token)
                                    ex.ParseComponents.Add(component)
                                Case "+"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, token)
                                    ex.ParseComponents.Add(component)
                                Case "-"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, token)
                                    ex.ParseComponents.Add(component)
                                Case "["
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, token)
                                    ex.ParseComponents.Add(component)
                                Case "]"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, token)
                                    ex.ParseComponents.Add(component)
                                Case "{"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, token)
                                    ex.ParseComponents.Add(component)
                                Case "}"
                                    component = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, token)
                                    ex.ParseComponents.Add(component)
                                Case "=", " "
                            End Select
                        Next
                        'NEW
                        ex.SetParseValue()
                        If ex.CalculateSolution = False Then
                            'NOT POSSIBLE
                        Else
                            'VERIFY
                            If LimitNegativeSolutions Then
                                If ex.SolutionValue < 0 Then
                                    Continue For
                                End If
                            End If
                            If LimitFractionalSolutions Then
                                ' The fractional part is the solution minus its truncated value;
                                ' 2.5 leaves 0.5 and -2.5 leaves -0.5, so both are rejected, while
                                ' 3 leaves 0.
                                Dim tempNumber As Decimal = Decimal.Truncate(ex.SolutionValue)
                                Dim tempDecimal As Decimal = ex.SolutionValue - tempNumber
                                If tempDecimal <> 0 Then
                                    Continue For
                                End If
                            End If
                            Exit For
                        End If
                    Next
                    'CHECK
                    For j = 0 To i - 1
                        If ex.ParseComponents.Count = Expressions(j).ParseComponents.Count Then
                            duplicateCheck = True
                            For k = 0 To ex.ParseComponents.Count - 1
                                If ex.ParseComponents(k).Value <> Expressions(j).ParseComponents(k).Value Then
                                    duplicateCheck = False
                                    Exit For
                                End If
                            Next
                            If duplicateCheck Then
                                Exit For
                            End If
                        Else
                            duplicateCheck = False
                        End If
                    Next
                    ' A unique expression is kept. When the range has a single value (rl = rh), a
                    ' duplicate is kept and counted after the 11th attempt, because every number
                    ' is then the same. Otherwise a duplicate is kept and counted after the 31st
                    ' attempt.
                    If duplicateCheck = False Then
                        Exit For
                    Else
                        If rl = rh And attempt = 10 Then
                            DuplicateCount += 1
                            Exit For
                        End If
                        If attempt = 30 Then
                            DuplicateCount += 1
                        Else
                            ' Clears the components before the next attempt rebuilds them.
                            ex.ParseComponents.Clear()
                        End If
                    End If
                Next
            Next
            ' DuplicateCount was reset before the loop, so ShowDuplicates reflects only duplicates
            ' kept in this generation.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Builds 0.1 raised to the place count, multiplies the integer by it and formats the
        ''' result with that many places; for example, 45 with 1 place gives 4.5.
        ''' </summary>
        Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
            Dim multiplier As New Decimal((0.1) ^ decimalPlace)
            Dim number As Decimal = Decimal.Multiply(value, multiplier)
            Return Utilities.FormatNumber(number, decimalPlace, False)
        End Function

        ''' <summary>
        ''' Rebuilds Items with one exercise per expression, in the same order, which the index
        ''' pairing in LoadExpressionsDisplay relies on.
        ''' </summary>
        Private Sub CreateExercises()
            Items.Clear()
            For Each ex In Expressions
                Dim e As New EquationsDefinedVariableExercise(ex)
                Items.Add(e)
            Next
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Copies only display options; the generated numbers and solutions are left unchanged.
        ''' </summary>
        Private Sub UpdateExerciseValues()
            For Each e In Expressions
                e.VariableLetter = VariableLetter
                e.DotForMultiplication = DotForMultiplication
                e.PreventConsecutiveSymbols = PreventConsecutiveSymbols

            Next
        End Sub


        ''' <summary>
        ''' First renders every expression with the current MaxDecimalPlaces, then attaches them to
        ''' items by position. Every item must be an EquationsDefinedVariableExercise, and Items
        ''' must not outnumber Expressions.
        ''' </summary>
        Private Sub LoadExpressionsDisplay()
            'extract exercises from items
            Dim i As Integer
            Dim ex As EquationsDefinedVariableExercise
            For Each e As EquationsDefinedVariableExpression In Expressions
                e.MaxDecimalPlaces = MaxDecimalPlaces
                e.SetDisplayValue()
            Next
            For Each ex In Items
                ex.Expression = Expressions(i)
                i += 1
            Next
        End Sub

        ''' <summary>
        ''' Fonts and numbering are applied before answer lines, because label widths depend on
        ''' them; dimensions are calculated last, after everything that affects size is set.
        ''' </summary>
        Private Sub RefreshStructure()
            Dim ex As EquationsDefinedVariableExercise
            For Each ex In Items
                ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            SetAnswerLines()
            For Each ex In Items
                ex.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Two passes: the first finds the widest answer label among all items, and the second
        ''' gives every item that width so the answer lines line up.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim w As Integer
            Dim ex As Exercise
            Dim showAnswerLine As Boolean = AnswerLine
            Dim labelWidth As Integer
            For Each ex In Items
                w = ex.AcquireAnswerLabelWidth
                If w > labelWidth Then
                    labelWidth = w
                End If
            Next
            For Each ex In Items
                ex.AnswerLineWidth = labelWidth
                ex.SetAnswerLineVisibility(showAnswerLine)
            Next
        End Sub

        ''' <summary>
        ''' Writes the set element with its General properties, its pattern list, the base content
        ''' and an Exercises element holding each item's XML. ReadElement finds Patterns and
        ''' Exercises by searching descendants.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = WritePatternsCollection(writer)
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("Exercises", "http://www.zallalor.com")
            For Each ex As EquationsDefinedVariableExercise In Items
                writer = ex.WriteXml(writer)
            Next
            ' End Exercises Element
            writer.WriteEndElement()
            'End ExercisetSet Element
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Options carry only the General properties and base options, with no patterns or
        ''' exercises.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' A null iterator is ignored. Patterns are read before exercises, and the base content is
        ''' read last.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            Dim e As XPathNodeIterator
            Dim iteratorPatterns As XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            ReadPatternsCollection(iteratorPatterns)
            e = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ReadExercises(e)
            MyBase.ReadElement(iterator)
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Writes the active attribute before the value attribute; both readers depend on that
        ''' order because they read attributes by position.
        ''' </summary>
        Private Function WritePatternsCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            For Each pi In Patterns
                writer.WriteStartElement("Pattern")
                writer.WriteAttributeString("active", pi.Active)
                writer.WriteAttributeString("value", pi.Value)
                writer.WriteEndElement()
            Next
            'End Patterns Element
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Clears the current patterns before reading them. Unlike LoadPatternsCollection, it does
        ''' not fall back to defaults when none are read.
        ''' </summary>
        Private Sub ReadPatternsCollection(ByVal iteratorPatterns As XPathNodeIterator)
            If iteratorPatterns Is Nothing Then Exit Sub
            Patterns.Clear()
            iteratorPatterns.MoveNext()
            iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
            If iteratorPatterns.Count > 0 Then
                Do While iteratorPatterns.MoveNext
                    Dim navigator As XPathNodeIterator = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                    Dim pi As New PatternItem
                    navigator.Current.MoveToFirstAttribute()
                    pi.Active = navigator.Current.Value
                    navigator.Current.MoveToNextAttribute()
                    pi.Value = navigator.Current.Value
                    Patterns.Add(pi)
                Loop
            End If
        End Sub

        ''' <summary>
        ''' Each child of the Exercises element holds expression elements; each one is read into a
        ''' new expression that is appended to Expressions without clearing it first.
        ''' </summary>
        Private Sub ReadExercises(ByVal iteratorExercises As XPathNodeIterator)
            iteratorExercises.MoveNext()
            iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
            If iteratorExercises.Count > 0 Then
                Do While iteratorExercises.MoveNext
                    Dim navigator As XPathNodeIterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                    Do While navigator.MoveNext()
                        Dim ex As New EquationsDefinedVariableExpression
                        ' Set before ReadXml so the expression reads with the set's current
                        ' decimal limit.
                        ex.MaxDecimalPlaces = MaxDecimalPlaces
                        ex.ReadXml(navigator)
                        Expressions.Add(ex)
                    Loop
                Loop
            End If
        End Sub

        ''' <summary>
        ''' Only an exercise item of this set's type whose Edit call returns True changes the answer
        ''' bank, at that exercise's index with its new solution; every other case returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As EquationsDefinedVariableExercise = TryCast(item, EquationsDefinedVariableExercise)
                If Not exercise Is Nothing AndAlso exercise.Edit Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Solution)
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' On OK, the editor's collection replaces the pattern list and the whole set is
        ''' regenerated, discarding the current numbers; any other dialog result returns False
        ''' without regenerating.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using propertiesEditor As New EquationsDefinedVariablePatternsEditor(Patterns)
            Dim result = propertiesEditor.ShowDialog()

            If result = Windows.Forms.DialogResult.OK Then
                _patterns = propertiesEditor.Patterns
                ExerciseSetGenerate()
                Return True
            End If
            End Using
            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone copies references, so both collections are replaced with their own Clone
        ''' results before the base class finishes the copy, keeping the copy from sharing those
        ''' collection objects.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim cloned As EquationsDefinedVariable = MyBase.MemberwiseClone
            cloned._expressions = _expressions.Clone()
            cloned._patterns = _patterns.Clone()
            cloned = MyBase.Clone(cloned)
            Return cloned
        End Function



#End Region

    End Class
    'End EquationsDefinedVariable Class

End Namespace
