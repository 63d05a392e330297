' Builds and maintains a worksheet set of single-variable equations. Patterns of placeholder
' characters are turned into random numeric expressions, solved by trial and error, and wrapped in
' exercise items for display and editing. Patterns come from an XML file named in the app settings
' at construction, from a saved document, or from the patterns editor, with built-in defaults when
' the file gives none. ExerciseSetGenerate draws new numbers, ExerciseSetUpdate only reapplies
' letters, sides and symbol options, and SetupAfterOpen rebuilds items from the expressions that
' ReadElement loaded. Expressions and Items stay paired by position, so every path that rebuilds
' one keeps the other in the same order.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Properties
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Algebra
    ''' <summary>
    ''' Items holds one EquationsIExercise per entry of Expressions, in the same order;
    ''' LoadExpressionsDisplay and EditItem both depend on that pairing.
    ''' </summary>
    Public Class EquationsI
        Inherits ExerciseSet

#Region " Declarations "

        ' Structure
        Private _expressions As New TCollection(Of EquationsExpression)
        ''' <summary>
        ''' The whole collection can be replaced, not just edited: by the default patterns in
        ''' LoadPatternsCollection and by the editor's list in EditElement1.
        ''' </summary>
        Private _patterns As New TCollection(Of PatternItem)

        ' Properties - General
        Private _rangeHigh As Integer = 9
        ''' <summary>
        ''' The setters don't check bounds; the -99 to 99 limit comes only from the grid validator
        ''' attribute. GenerateNewData draws every value between RangeLow and RangeHigh, so the
        ''' defaults give 1 through 9.
        ''' </summary>
        Private _rangeLow As Integer = 1
        ''' <summary>
        ''' Holds a text spec, not a count; Utilities.GetDecimalPlaces turns it into per-value place
        ''' counts. The Integer literal 0 is converted to the string "0".
        ''' </summary>
        Private _decimalPlaces As String = 0
        ''' <summary>
        ''' Copied into each expression before solving and again before display.
        ''' </summary>
        Private _maxDecimalPlaces As Integer = 3
        ''' <summary>
        ''' Holds a text spec that Utilities.GetExponents expands for the "e" placeholders.
        ''' </summary>
        Private _exponents As String = 2
        ''' <summary>
        ''' The setter discards whatever is passed, so this always holds an empty string; the grid
        ''' entry only serves as an edit button.
        ''' </summary>
        Private _editPatterns As String = String.Empty
        ''' <summary>
        ''' Applied to each expression in UpdateExerciseValues; Mixed picks a side at random for
        ''' each one.
        ''' </summary>
        Private _variableSide As VariableSideEnumeration = VariableSideEnumeration.LeftSide
        ''' <summary>
        ''' When this or the fractional limit is set, GenerateNewData rejects an attempt whose
        ''' solution is negative (or non-integer) and draws again, up to its retry limit.
        ''' </summary>
        Private _limitNegativeSolutions As Boolean
        Private _limitFractionalSolutions As Boolean
        ''' <summary>
        ''' Holds a pipe-separated list of candidate letters, e.g. "x|y|z"; each expression gets one
        ''' of them chosen at random.
        ''' </summary>
        Private _variableLetters As String = "y"
        ''' <summary>
        ''' This flag and the next are copied to every expression in UpdateExerciseValues, so
        ''' changing them needs only an update, not new numbers.
        ''' </summary>
        Private _dotForMultiplication As Boolean
        Private _preventConsecutiveSymbols As Boolean

#End Region

#Region " Properties "

#Region " Structure "

        ''' <summary>
        ''' GenerateNewData clears and refills this collection, while ReadExercises appends to it.
        ''' </summary>
        Public ReadOnly Property Expressions() As TCollection(Of EquationsExpression)
            Get
                Return _expressions
            End Get
        End Property

        ''' <summary>
        ''' GenerateNewData samples only the Active entries. WritePatternsCollection writes the list
        ''' to the document and ReadPatternsCollection reads it back.
        ''' </summary>
        Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
            Get
                Return _patterns
            End Get
        End Property

#End Region

#Region " Properties - General "

        ''' <summary>
        ''' The setter stores the value as given. The -99 to 99 range is enforced only by this
        ''' validator and is repeated in the comment text built in GetProperties, so both must
        ''' change together.
        ''' </summary>
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        ''' <summary>
        ''' Edited through a custom editor and stored as text; it is parsed only when data is
        ''' generated.
        ''' </summary>
        <Browsable(True), _
         Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor)), _
         TypeConverter(GetType(ConverterGeneric))> _
        Public Property DecimalPlaces() As String
            Get
                Return _decimalPlaces
            End Get
            Set(ByVal value As String)
                _decimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' The 1 to 9 range is enforced by the grid validator and restated in the comment text
        ''' added in GetProperties.
        ''' </summary>
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)> _
        Public Property MaxDecimalPlaces() As Integer
            Get
                Return _maxDecimalPlaces
            End Get
            Set(ByVal value As Integer)
                _maxDecimalPlaces = value
            End Set
        End Property

        <Browsable(True), _
         Editor(GetType(EditorExponents), GetType(UITypeEditor)), _
         TypeConverter(GetType(ConverterGeneric))> _
        Public Property Exponents() As String
            Get
                Return _exponents
            End Get
            Set(ByVal value As String)
                _exponents = value
            End Set
        End Property

        ''' <summary>
        ''' Not marked Browsable like its neighbours, yet it still appears in the grid because
        ''' GetProperties appends it by name with the editbutton feel.
        ''' </summary>
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property EditPatterns() As String
            Get
                Return _editPatterns
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _editPatterns = value
            End Set
        End Property

        <Browsable(True), _
         PropertyValueDisplayedAs(New String() {"Left Side", "Right Side", "Mixed"})> _
        Public Property VariableSide() As VariableSideEnumeration
            Get
                Return _variableSide
            End Get
            Set(ByVal value As VariableSideEnumeration)
                _variableSide = value
            End Set
        End Property

        <Browsable(True), _
         PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property LimitNegativeSolutions() As Boolean
            Get
                Return _limitNegativeSolutions
            End Get
            Set(ByVal value As Boolean)
                _limitNegativeSolutions = value
            End Set
        End Property

        <Browsable(True), _
         PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property LimitFractionalSolutions() As Boolean
            Get
                Return _limitFractionalSolutions
            End Get
            Set(ByVal value As Boolean)
                _limitFractionalSolutions = value
            End Set
        End Property

        <Browsable(True), _
         Editor(GetType(EditorVariableLetters), GetType(UITypeEditor)), _
         TypeConverter(GetType(ConverterGeneric))> _
        Public Property VariableLetters() As String
            Get
                Return _variableLetters
            End Get
            Set(ByVal value As String)
                _variableLetters = value
            End Set
        End Property

        <Browsable(True), _
         PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property DotForMultiplication() As Boolean
            Get
                Return _dotForMultiplication
            End Get
            Set(ByVal value As Boolean)
                _dotForMultiplication = value
            End Set
        End Property

        <Browsable(True), _
         PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property PreventConsecutiveSymbols() As Boolean
            Get
                Return _preventConsecutiveSymbols
            End Get
            Set(ByVal value As Boolean)
                _preventConsecutiveSymbols = value
            End Set
        End Property

#End Region

#End Region

#Region " Methods "

#Region " Methods - Properties "

        ''' <summary>
        ''' Adds this set's options to the property grid, between the shared entries from
        ''' GetInitialProperties and GetFinalProperties. Each entry binds to a property by its name
        ''' string, so renaming a property breaks the binding. The tags match how each value is used
        ''' in this class: ExerciseSetGenerate entries are read in GenerateNewData, and
        ''' ExerciseSetUpdate entries are read only in UpdateExerciseValues.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim category As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing

            ' The returned category is the parent of every entry appended below.
            category = GetInitialProperties(propGrid)

            ' AnswerLine is inherited; SetAnswerLines reads it when the structure refreshes.
            propEnum = propGrid.AppendProperty(category, 2, "Answer Lines", Me, "AnswerLine", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook()
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

            ' Built from the same -99 and 99 as the validator attributes on RangeHigh and
            ' RangeLow, and formatted for the current culture, e.g. "-99 to 99".
            Dim validValues As String = (-99).ToString("N0", CultureInfo.CurrentCulture) & " to " & (99).ToString("N0", CultureInfo.CurrentCulture)

            propEnum = propGrid.AppendProperty(category, 1, "Range High", Me, "RangeHigh", "")
            propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propEnum = propGrid.AppendProperty(category, 1, "Range Low", Me, "RangeLow", "")
            propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' DecimalPlaces and Exponents use the custom editors declared on the properties
            ' themselves.
            propEnum = propGrid.AppendProperty(category, 8001, "Decimals", Me, "DecimalPlaces", "")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Sets the number of decimal places in the decimal values."

            propEnum = propGrid.AppendProperty(category, 4, "Decimals in Solution", Me, "MaxDecimalPlaces", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Comment = "Limits the number of decimal places appearing in the solution. Valid values: 1 to 9"
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propEnum = propGrid.AppendProperty(category, 1, "Exponents", Me, "Exponents", "")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Sets the number of exponents."

            ' EditPatterns holds no data, because its setter keeps it empty; the entry exists to
            ' show an edit button for the patterns editor.
            propEnum = propGrid.AppendProperty(category, 12, "Edit Patterns", Me, "EditPatterns", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Opens the patterns editor."

            ' Tagged ExerciseSetUpdate because side, letters, dot and parentheses are applied in
            ' UpdateExerciseValues without drawing new numbers.
            propEnum = propGrid.AppendProperty(category, 1, "Variable Side", Me, "VariableSide", "")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "Sets the side of the equation that the variable will be placed."

            ' Both limit options are tagged ExerciseSetGenerate because they take effect only
            ' while GenerateNewData searches for solutions.
            propEnum = propGrid.AppendProperty(category, 2, "Limit Negative Solutions", Me, "LimitNegativeSolutions", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook()
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Limits negative solutions where possible."

            propEnum = propGrid.AppendProperty(category, 2, "Limit Fractional Solutions", Me, "LimitFractionalSolutions", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook()
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Limits fractional solutions where possible."

            propEnum = propGrid.AppendProperty(category, 1, "Variable Letters", Me, "VariableLetters", "")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "Sets the letters to represent the variables."

            propEnum = propGrid.AppendProperty(category, 2, "Use Dot for Multiplication", Me, "DotForMultiplication", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook()
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."

            propEnum = propGrid.AppendProperty(category, 2, "Prevent Consecutive Symbols", Me, "PreventConsecutiveSymbols", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook()
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"

            ' Comes last so the shared closing entries follow this set's own.
            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region " Methods - Constructor / Destructor "

        ''' <summary>
        ''' Sets the set's identity, default instructions and answer bank support, then loads
        ''' patterns from the file in the app settings so a new set starts with them.
        ''' </summary>
        Public Sub New()
            ElementName = "Algebra.EquationsI"
            Name = "Equations - Single Variable (One Side)"
            Instructions.Text = "Solve for the variable."
            HasAnswerBank = True

            ' Runs before any generation; GenerateNewData samples only from what this leaves in
            ' Patterns.
            LoadPatternsCollection()
        End Sub

#End Region

#Region " Methods - Methods "

#Region " Methods - Methods - Patterns "

        ''' <summary>
        ''' Falls back to EquationsIUtilities.GetDefaultPatterns in four cases: the path check
        ''' returns empty, the document can't be loaded, the file isn't an EquationsIPatterns file,
        ''' or the file yields no patterns. Each Pattern element is read by attribute position, the
        ''' first attribute being the active flag and the second the pattern text, which is the
        ''' order WritePatternsCollection writes them.
        ''' </summary>
        Private Sub LoadPatternsCollection()
            Dim _filePath As String = EquationsIUtilities.VerifyFilePath(FormWorkspace.AppSettings.EquationsIPatternsFilePath)
            If _filePath = String.Empty Then
                _patterns = EquationsIUtilities.GetDefaultPatterns()
            Else
                Dim _xmlDocument As New XmlDocument
                ' The New XmlDocument above is replaced by this result, which may be Nothing.
                _xmlDocument = EquationsIUtilities.GetXmlDocument(_filePath)
                If _xmlDocument Is Nothing Then
                    _patterns = EquationsIUtilities.GetDefaultPatterns()
                Else
                    Dim _navigator As XPathNavigator = _xmlDocument.CreateNavigator()
                    If EquationsIUtilities.FileIsMatch(_navigator, "EquationsIPatterns") Then
                        Dim _iterator As XPathNodeIterator
                        ' Takes the first Patterns element in the namespace; its element children
                        ' are the individual patterns.
                        _iterator = _navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
                        _iterator.MoveNext()
                        _iterator = _iterator.Current.SelectChildren(XPathNodeType.Element)
                        Dim pattern As PatternItem
                        If _iterator.Count > 0 Then
                            Do While _iterator.MoveNext()
                                pattern = New PatternItem
                                _iterator.Current.MoveToFirstAttribute()
                                ' The attribute text is converted to Boolean on assignment, so it
                                ' must read like "True" or "False".
                                pattern.Active = _iterator.Current.Value
                                _iterator.Current.MoveToNextAttribute()
                                pattern.Value = _iterator.Current.Value
                                ' Adds to the collection created with the field, which is still
                                ' empty on this path.
                                Patterns.Add(pattern)
                                ' Moves Current from the attribute back to its element before the
                                ' iterator advances to the next sibling.
                                _iterator.Current.MoveToParent()
                            Loop
                        End If
                        ' A Patterns element with no children leaves the collection empty, so the
                        ' defaults replace it.
                        If Patterns.Count = 0 Then
                            _patterns = EquationsIUtilities.GetDefaultPatterns()
                        End If
                    Else
                        _patterns = EquationsIUtilities.GetDefaultPatterns()
                    End If
                End If
            End If
        End Sub

#End Region

#Region " Methods - Methods - Generation "

        ''' <summary>
        ''' Order matters: new random expressions, then new items wrapping them, then letters and
        ''' sides, then display text, then the base step. CreateExercises must come before
        ''' LoadExpressionsDisplay, which pairs items with expressions by index.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            UpdateExerciseValues()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Keeps the current numbers and items and only reapplies letters, sides and symbol options
        ''' before rebuilding the display. Letters and Mixed sides are drawn again, so they can
        ''' change on each update.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateExerciseValues()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Runs after a document is read. ReadExercises has already filled Expressions, so items
        ''' are rebuilt from them without drawing new numbers or reassigning letters and sides; then
        ''' formatting and dimensions are refreshed.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            LoadExpressionsDisplay()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

#Region " Methods - Methods - Generation - GenerateNewData "

        ''' <summary>
        ''' Builds NumberOfExercises expressions from randomly chosen active patterns and fills each
        ''' one by trial and error. Each pattern character becomes a parse component: "v" the
        ''' variable, "n" an integer, "d" a decimal, "e" an exponent, and symbols and brackets their
        ''' own types, while "=" and spaces add nothing. An attempt is kept once CalculateSolution
        ''' succeeds and the limit options allow its solution. The filled expression is then
        ''' compared with earlier ones and rebuilt if it repeats one.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim x, y As Integer
            x = RangeLow
            y = RangeHigh
            ' x and y are the bounds for every random value drawn below.
            x = Utilities.CheckMinValue(x, y)

            Dim activePatterns As New ArrayList
            For Each pattern As PatternItem In Me.Patterns
                If pattern.Active Then
                    activePatterns.Add(pattern.Value)
                End If
            Next
            ' With no active pattern, every exercise uses this fallback of one integer plus the
            ' variable.
            If activePatterns.Count = 0 Then
                activePatterns.Add("n + v")
            End If

            Expressions.Clear()
            Dim expression As EquationsExpression
            Dim patternIndex As Integer
            Dim i As Integer
            For i = 0 To NumberOfExercises - 1
                expression = New EquationsExpression
                expression.MaxDecimalPlaces = MaxDecimalPlaces
                ' A pattern is picked independently for each exercise, so one pattern may appear
                ' several times.
                patternIndex = MyRandom.Next(activePatterns.Count)
                expression.Pattern = activePatterns(patternIndex)
                Expressions.Add(expression)
            Next

            ' Values are taken from these arrays through Utilities.GetDecimalCounter at each "d"
            ' and "e".
            Dim exponentValues() As Integer = Utilities.GetExponents(Me.Exponents, 100)
            Dim decimalPlaceValues() As Integer = Utilities.GetDecimalPlaces(DecimalPlaces, 100)

            Dim componentText As String = String.Empty
            Dim decimalText As String = String.Empty
            Dim exponentText As String = String.Empty
            Dim hasFraction As Boolean

            Dim expCounter As Integer
            Dim variable As Integer
            Dim variableNonZero As Boolean
            Dim number As Integer
            Dim decimalValue As Integer
            Dim decimalPlaceValue As Integer
            Dim valuesMatch As Boolean
            Dim newComponent As ParseComponent
            ' Counts expressions kept even though they match an earlier one; it is reset on each
            ' generation.
            Me.DuplicateCount = 0

            For j As Integer = 0 To Expressions.Count - 1
                'TRIAL AND ERROR - CHECK FOR VALUE
                'First, determine if any of the items are non-zero. If so, there needs to be at
                'least one non-zero item, otherwise there will be a divide by zero issue.
                expression = Expressions(j)
                ' A "/" anywhere in the pattern turns on the non-zero draws below. There, a value
                ' is drawn up to 11 times until it is not 0; if all 11 draws give 0, the 0 stays.
                If expression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
                    hasFraction = True
                Else
                    hasFraction = False
                End If

                ' expCounter counts the uniqueness retries for this expression.
                expCounter = 0
                Do
                    'CALCULATE
                    'Since this is using trial and error to find a solution, go through these
                    'steps until we get a solution.
                    Dim d As Integer = 0
                    ' The inner loop allows 21 attempts (d from 0 to 20) to reach an acceptable
                    ' solution; if none passes, the components from the last attempt are kept.
                    Do
                        'BUILD VALUES
                        expression.ParseComponents.Clear()
                        ' Reset on each attempt so the variable is drawn once and reused for every
                        ' "v" in the pattern; for "v + v" both components get the same number.
                        variableNonZero = False
                        For i = 0 To expression.Pattern.Length - 1
                            componentText = expression.Pattern.Substring(i, 1)
                            Select Case componentText
                                Case "v"
                                    If Not variableNonZero Then
                                        'STEP #2
                                        If hasFraction Then
                                            For variableCounter As Integer = 0 To 10
                                                ' Stops at the first non-zero draw, or after 11
                                                ' draws.
                                                variable = MyRandom.Next(x, y + 1)
                                                If variable <> 0 Then
                                                    variableNonZero = True
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            ' Without a fraction, zero is allowed and one draw is
                                            ' enough.
                                            variable = MyRandom.Next(x, y + 1)
                                            variableNonZero = True
                                        End If
                                    End If
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, variable)
                                    expression.ParseComponents.Add(newComponent)
                                Case "n"
                                    'STEP #1
                                    If hasFraction Then
                                        For variableCounter As Integer = 0 To 10
                                            number = MyRandom.Next(x, y + 1)
                                            If number <> 0 Then
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        number = MyRandom.Next(x, y + 1)
                                    End If
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, number)
                                    expression.ParseComponents.Add(newComponent)
                                Case "d"
                                    If hasFraction Then
                                        For variableCounter As Integer = 0 To 10
                                            decimalValue = MyRandom.Next(x, y + 1)
                                            If decimalValue <> 0 Then
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        decimalValue = MyRandom.Next(x, y + 1)
                                    End If
                                    ' The drawn integer is scaled by GetDecimalValue; e.g. a drawn
                                    ' 7 with 2 places becomes the text "0.07".
                                    decimalPlaceValue = decimalPlaceValues(Utilities.GetDecimalCounter())
                                    decimalText = GetDecimalValue(decimalValue, decimalPlaceValue)
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, decimalText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "e"
                                    exponentText = exponentValues(Utilities.GetDecimalCounter())
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, exponentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "("
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case ")"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "*"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "/"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "+"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "-"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "["
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "]"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "{"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "}"
                                    newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, componentText)
                                    expression.ParseComponents.Add(newComponent)
                                Case "=", " "
                                    'Do Nothing
                            End Select
                        Next

                        ' The parse value is built from the components just created, before
                        ' solving.
                        expression.SetParseValue()
                        ' A False result skips the limit checks and counts as a failed attempt.
                        If expression.CalculateSolution() Then
                            ' A negative solution sends control to NextTry, which counts the
                            ' attempt and builds again instead of accepting it.
                            If Me.LimitNegativeSolutions Then
                                If expression.SolutionValue < 0 Then
                                    GoTo NextTry
                                End If
                            End If
                            If Me.LimitFractionalSolutions Then
                                ' Truncate drops the fraction toward zero: 2.5 gives 2, leaving
                                ' 0.5, so that attempt is rejected; -3 gives -3 and passes.
                                Dim integralPart As Decimal = Decimal.Truncate(expression.SolutionValue)
                                If expression.SolutionValue - integralPart <> 0 Then
                                    GoTo NextTry
                                End If
                            End If
                            Exit Do
                        End If
NextTry:
                        d += 1
                    Loop Until d > 20

                    'CHECK FOR UNIQUENESS
                    For u As Integer = 0 To j - 1
                        'Make sure the count is the same
                        If expression.ParseComponents.Count = Expressions(u).ParseComponents.Count Then
                            ' Two expressions match only when they have the same number of
                            ' components and equal Value at every position. Because "=" and spaces
                            ' add no components, only numbers, variables and symbols are compared.
                            valuesMatch = True
                            For k As Integer = 0 To expression.ParseComponents.Count - 1
                                'Then make sure have the same values
                                If expression.ParseComponents(k).Value <> Expressions(u).ParseComponents(k).Value Then
                                    valuesMatch = False
                                    Exit For
                                End If
                            Next
                            ' One matching earlier expression is enough to treat this one as a
                            ' duplicate.
                            If valuesMatch Then
                                Exit For
                            End If
                        Else
                            'Different number of parse components
                            valuesMatch = False
                        End If
                    Next

                    'CHECK FOR UNIQUENESS
                    If valuesMatch Then
                        ' When the bounds are equal there is only one value to draw, so repeats
                        ' are likely and one is accepted after 10 retries; otherwise after 30.
                        ' Each accepted repeat raises DuplicateCount.
                        If (x = y And expCounter = 10) Then
                            'We will let it through
                            Me.DuplicateCount += 1
                            Exit Do
                        Else
                            If expCounter = 30 Then
                                'Already tried a lot of times
                                Me.DuplicateCount += 1
                                Exit Do
                            Else
                                'STEP #3: CLEAR AND TRY AGAIN
                                expression.ParseComponents.Clear()
                            End If
                        End If
                    Else
                        ' A unique expression ends the retries.
                        Exit Do
                    End If
                    ' Reached only after a duplicate was cleared; the loop then rebuilds the
                    ' expression from scratch.
                    expCounter += 1
                Loop Until expCounter > 30
            Next

            ' Lets the base set report duplicates; this method never sets the flag back to False.
            If Me.DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Scales an integer by 10 to the power of minus decimalPlace and formats it with that many
        ''' places. Math.Pow works in Double, and the Decimal constructor rounds to 15 significant
        ''' digits, so 0.1 squared becomes exactly 0.01. For example, -35 with 1 place gives -3.5,
        ''' and 7 with 2 places gives 0.07.
        ''' </summary>
        Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
            Dim factor As New Decimal(Math.Pow(0.1, CDbl(decimalPlace)))
            Dim d As Decimal = value * factor
            Return Utilities.FormatNumber(d, decimalPlace, False)
        End Function

#End Region

#Region " Methods - Methods - Generation - CreateExercises "

        ''' <summary>
        ''' Replaces all items with one exercise per expression, in Expressions order.
        ''' </summary>
        Private Sub CreateExercises()
            Items.Clear()
            Dim exerciseItem As EquationsIExercise
            For Each expression As EquationsExpression In Expressions
                exerciseItem = New EquationsIExercise(expression)
                ' The answer bank and EditItem find the exercise by this index.
                exerciseItem.ExerciseIndex = Items.Count
                Items.Add(exerciseItem)
            Next
        End Sub

#End Region

#Region " Methods - Methods - Generation - UpdateExerciseValues "

        ''' <summary>
        ''' The base refresh runs first, then this set's own formatting, answer lines and
        ''' dimensions.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Applies the display-only options to every expression without touching its numbers. With
        ''' letters "x|y" each expression gets x or y at random; the default "y" has one entry, so
        ''' every expression uses y.
        ''' </summary>
        Private Sub UpdateExerciseValues()
            Dim separator As Char = "|"c
            Dim letters As String = Me.VariableLetters
            Dim variableArray As String() = letters.Split(separator)
            Dim letterCount As Integer = variableArray.Length
            Dim seed As Integer
            For Each expression As EquationsExpression In Expressions
                seed = MyRandom.Next(letterCount)
                expression.VariableLetter = variableArray(seed)
                expression.DotForMultiplication = Me.DotForMultiplication
                expression.PreventConsecutiveSymbols = Me.PreventConsecutiveSymbols
                Select Case Me.VariableSide
                    Case VariableSideEnumeration.LeftSide
                        expression.VariableSide = VariableSideEnumeration.LeftSide
                    Case VariableSideEnumeration.RightSide
                        expression.VariableSide = VariableSideEnumeration.RightSide
                    Case VariableSideEnumeration.Mixed
                        ' Mixed draws a side for each expression separately, and the drawn integer
                        ' is converted implicitly to the enumeration.
                        expression.VariableSide = MyRandom.Next(2)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' First sets each expression's display text with the current decimal limit, then
        ''' reattaches each item to the expression at the same position. Items must not outnumber
        ''' Expressions, or the index runs past the end.
        ''' </summary>
        Private Sub LoadExpressionsDisplay()
            For Each expression As EquationsExpression In Expressions
                expression.MaxDecimalPlaces = MaxDecimalPlaces
                expression.SetDisplayValue()
            Next
            Dim index As Integer
            Dim exerciseItem As EquationsIExercise
            For Each listItem As Item In Items
                exerciseItem = CType(listItem, EquationsIExercise)
                exerciseItem.Expression = Expressions(index)
                index += 1
            Next
        End Sub

#End Region

#End Region

#Region " Methods - Methods - Refresh "

        ''' <summary>
        ''' Order matters: format and numbering come first, then answer lines sized on the formatted
        ''' labels, and each item's dimensions only after both are set.
        ''' </summary>
        Private Sub RefreshStructure()
            Dim exerciseItem As EquationsIExercise
            For Each listItem As Item In Items
                exerciseItem = CType(listItem, EquationsIExercise)
                exerciseItem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exerciseItem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            SetAnswerLines()

            For Each listItem As Item In Items
                exerciseItem = CType(listItem, EquationsIExercise)
                exerciseItem.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Gives every answer line the width of the widest answer label so the lines align; e.g.
        ''' labels 40, 55 and 30 wide all get 55. Visibility follows the inherited AnswerLine
        ''' option, and with no items nothing changes.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim isVisible As Boolean = AnswerLine
            ' maxWidth starts at 0, so a negative width never becomes the maximum.
            Dim width, maxWidth As Integer
            Dim answerExercise As Exercise

            'Calculate the max width of all the exercises
            For Each listItem As Item In Items
                answerExercise = CType(listItem, Exercise)
                width = answerExercise.AcquireAnswerLabelWidth()
                If width > maxWidth Then maxWidth = width
            Next

            'Reset the dimensions for all the problem locations
            For Each listItem As Item In Items
                answerExercise = CType(listItem, Exercise)
                answerExercise.AnswerLineWidth = maxWidth
                answerExercise.SetAnswerLineVisibility(isVisible)
            Next
        End Sub

#End Region

#End Region

#Region " Methods - Writing "

        ''' <summary>
        ''' Writes the element in a fixed order that ReadElement reads back: General properties, the
        ''' Patterns list, the base content, then an Exercises element with one entry per item.
        ''' Every item must be an EquationsIExercise, since the loop casts each one.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = WritePatternsCollection(writer)
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("Exercises", "http://www.zallalor.com")
            For Each exerciseItem As EquationsIExercise In Items
                writer = exerciseItem.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Writes options only: the General properties and base options, without patterns or
        ''' exercises.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Attributes go in the order active, then value, which the readers rely on because they
        ''' read by position. Active is written as its Boolean text.
        ''' </summary>
        Private Function WritePatternsCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            For Each pattern As PatternItem In Patterns
                writer.WriteStartElement("Pattern")
                writer.WriteAttributeString("active", pattern.Active)
                writer.WriteAttributeString("value", pattern.Value)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            Return writer
        End Function

#End Region

#Region " Methods - Reading "

        ''' <summary>
        ''' Reads the General properties, then the patterns and exercises found anywhere under the
        ''' current node by namespace, then the base data. Expressions are appended, so the set must
        ''' start with an empty Expressions collection, as after construction; SetupAfterOpen then
        ''' builds the items.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")

            'READ PATTERNS
            Dim _iteratorPatterns As XPathNodeIterator
            _iteratorPatterns = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            ReadPatternsCollection(_iteratorPatterns)

            Dim _iteratorExercises As XPathNodeIterator
            _iteratorExercises = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ReadExercises(_iteratorExercises)

            MyBase.ReadElement(iterator)
        End Sub

        ''' <summary>
        ''' Counterpart of WriteOptions: only the General properties and the base options are read.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Replaces the patterns loaded by the constructor with those saved in the document. If the
        ''' saved Patterns element has no children, the collection stays empty and GenerateNewData
        ''' falls back to "n + v".
        ''' </summary>
        Private Sub ReadPatternsCollection(ByVal iteratorPatterns As XPathNodeIterator)
            If iteratorPatterns Is Nothing Then Exit Sub
            Patterns.Clear()
            iteratorPatterns.MoveNext()
            iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
            If iteratorPatterns.Count <= 0 Then Exit Sub
            Dim iterator As XPathNodeIterator
            Dim pattern As PatternItem
            Do While iteratorPatterns.MoveNext()
                iterator = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                pattern = New PatternItem
                iterator.Current.MoveToFirstAttribute()
                ' CBool accepts Boolean or numeric text; any other text throws an
                ' InvalidCastException.
                pattern.Active = CBool(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                pattern.Value = iterator.Current.Value
                Patterns.Add(pattern)
            Loop
        End Sub

        ''' <summary>
        ''' Each child of the Exercises element holds element children, and each of those is read as
        ''' one expression through ReadXml, using the current decimal limit.
        ''' </summary>
        Private Sub ReadExercises(ByVal iteratorExercises As XPathNodeIterator)
            iteratorExercises.MoveNext()
            iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
            If iteratorExercises.Count <= 0 Then Exit Sub

            Dim iterator As XPathNodeIterator
            Dim expression As EquationsExpression
            Do While iteratorExercises.MoveNext
                iterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                Do While iterator.MoveNext
                    expression = New EquationsExpression
                    expression.MaxDecimalPlaces = MaxDecimalPlaces
                    expression.ReadXml(iterator)
                    Expressions.Add(expression)
                Loop
            Loop
        End Sub

#End Region

#Region " Methods - Editing "

        ''' <summary>
        ''' Opens the item's own editor and, if it reports a change, stores the new solution in the
        ''' answer bank at the item's ExerciseIndex. Returns False for Nothing, for non-exercise
        ''' items and for items of another exercise type.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
            Dim exerciseItem As EquationsIExercise = TryCast(item, EquationsIExercise)
            If exerciseItem Is Nothing Then Return False
            If exerciseItem.Edit() Then
                AnswerBank.ChangeAnswerBank(exerciseItem.ExerciseIndex, exerciseItem.Expression.Solution)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Opens the patterns editor on the current list. On OK the edited list replaces Patterns
        ''' and the whole set is regenerated, because patterns shape every expression. The Using
        ''' block disposes the dialog on either path.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using editor As New EquationsIPatternsEditor(Me.Patterns)
                Dim d As Windows.Forms.DialogResult = editor.ShowDialog()
                If d = Windows.Forms.DialogResult.OK Then
                    _patterns = editor.Patterns
                    ExerciseSetGenerate()
                    Return True
                End If
            End Using
            Return False
        End Function

#End Region

#Region " Methods - Cloning "

        ''' <summary>
        ''' MemberwiseClone shares field references with the original, so both collections are
        ''' cloned again to give the copy its own; the base Clone overload then finishes the copy.
        ''' </summary>
        Public Overloads Overrides Function Clone() As Object
            Dim clonedSet As EquationsI
            clonedSet = CType(MyBase.MemberwiseClone, EquationsI)
            clonedSet._expressions = CType(_expressions.Clone(), TCollection(Of EquationsExpression))
            clonedSet._patterns = CType(_patterns.Clone(), TCollection(Of PatternItem))
            clonedSet = CType(Clone(clonedSet), EquationsI)
            Return clonedSet
        End Function

#End Region

#End Region

    End Class
End Namespace
