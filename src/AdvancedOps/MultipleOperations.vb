' Builds an exercise set of randomly generated multi-operation expressions from a list of pattern
' strings. Patterns come from a settings file or from defaults, and each active pattern is
' expanded character by character into typed parse components. GenerateNewData fills Expressions,
' CreateExercises builds one exercise per expression, and LoadExpressionsDisplay formats the
' expressions and links them back to the exercises by position; ExerciseSetGenerate,
' ExerciseSetUpdate and SetupAfterOpen each run part of this sequence in that order. Settings,
' patterns and exercises are saved to XML and read back in the same element layout.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml

Namespace AdvancedOps
  Public Class MultipleOperations
    Inherits DocData.ExerciseSet

#Region " PUBLIC PROPERTIES "

    ''' <summary>
    ''' Expressions is the working list that generation, update, display, saving and loading all
    ''' use. Items holds one exercise per entry, in the same order.
    ''' </summary>
    Private _expressions As New TCollection(Of MultipleOperationsExpression)
    Public ReadOnly Property Expressions() As TCollection(Of MultipleOperationsExpression)
      Get
        Return _expressions
      End Get
    End Property

    Private _patterns As New TCollection(Of PatternItem)
    Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
      Get
        Return _patterns
      End Get
    End Property

    ''' <summary>
    ''' The validator limits both range ends to -999 through 999. The high end is inclusive, because
    ''' generation calls Next with RangeHigh + 1.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh() As Integer
      Get
        Return _rangeHigh
      End Get
      Set(ByVal value As Integer)
        _rangeHigh = value
      End Set
    End Property

    Private _rangeLow As Integer = 1
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow() As Integer
      Get
        Return _rangeLow
      End Get
      Set(ByVal value As Integer)
        _rangeLow = value
      End Set
    End Property

    ''' <summary>
    ''' This is passed as a string to the decimal-places helper, which turns it into the per-value
    ''' decimal counts used for "d" tokens.
    ''' </summary>
    Private _decimalPlaces As String = CStr(0)
    <TypeConverter(GetType(ConverterGeneric)),
     Browsable(True),
     Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DecimalPlaces() As String
      Get
        Return _decimalPlaces
      End Get
      Set(ByVal value As String)
        _decimalPlaces = value
      End Set
    End Property

    ''' <summary>
    ''' Only the first character is ever read, through Substring(0, 1) and CInt. "3 decimals"
    ''' therefore becomes 3, which works for every listed choice from 1 to 6.
    ''' </summary>
    Private _maxDecimalPlaces As String = "3 decimals"
    <Browsable(True), PropertyValueDisplayedAs("1 decimal", "2 decimals", "3 decimals", "4 decimals", "5 decimals", "6 decimals")>
    Public Property MaxDecimalPlaces() As String
      Get
        Return _maxDecimalPlaces
      End Get
      Set(ByVal value As String)
        _maxDecimalPlaces = value
      End Set
    End Property

    Private _exponents As String = CStr(2)
    <TypeConverter(GetType(ConverterGeneric)),
     Browsable(True),
     Editor(GetType(EditorExponents), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Exponents() As String
      Get
        Return _exponents
      End Get
      Set(ByVal value As String)
        _exponents = value
      End Set
    End Property

    ''' <summary>
    ''' Any value assigned is replaced with String.Empty, so this property always reads as empty.
    ''' </summary>
    Private _editPatterns As String = String.Empty
    <TypeConverter(GetType(ConverterGeneric))>
    Public Property EditPatterns() As String
      Get
        Return _editPatterns
      End Get
      Set(ByVal value As String)
        value = String.Empty
        _editPatterns = value
      End Set
    End Property

    ''' <summary>
    ''' Adds this set's editable rows to the property grid after the base rows and before the final
    ''' base rows. Each row's Tag records how a change should be handled: DocumentRefresh,
    ''' ExerciseSetGenerate or ExerciseSetUpdate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
      If propGrid Is Nothing Then
        Throw New ArgumentNullException("propGrid")
      End If

      Dim enumerator As PropertyEnumerator = Nothing
      Dim propertyEnumerator As PropertyEnumerator = Nothing

      enumerator = GetInitialProperties(propGrid)
      propertyEnumerator = propGrid.AppendProperty(enumerator, 2, "Answer Lines", Me, "AnswerLine", "")
      propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      propertyEnumerator.Property.Value.Look = New PropertyCheckboxLook()
      propertyEnumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      propertyEnumerator.Property.Comment = "Determines whether an answer line is provided for each exercise."

      ' The limits are formatted with the current culture's N0 format to build hint text such as
      ' "-999 to 999".
      Dim RangeString1 As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
      Dim RangeString2 As String = " to "
      Dim RangeString3 As String = (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
      Dim RangeString As String = RangeString1 & RangeString2 & RangeString3

      propertyEnumerator = propGrid.AppendProperty(enumerator, 1, "Range High", Me, "RangeHigh", "")
      propertyEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & RangeString
      propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propertyEnumerator = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, "RangeLow", "")
      propertyEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & RangeString
      propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propertyEnumerator = propGrid.AppendProperty(enumerator, 8001, "Decimals", Me, "DecimalPlaces", "")
      propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      propertyEnumerator.Property.Comment = "Sets the number of decimal places in the decimal values."

      ' This row is tagged ExerciseSetUpdate, not ExerciseSetGenerate, because rounding can be
      ' reapplied to the existing expressions without drawing new numbers.
      propertyEnumerator = propGrid.AppendProperty(enumerator, 1, "Round Fractional Answers", Me, "MaxDecimalPlaces", "")
      propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
      propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      propertyEnumerator.Property.Comment = "Sets the number of decimal places to round fractional answers to."

      propertyEnumerator = propGrid.AppendProperty(enumerator, 1, "Exponents", Me, "Exponents", "")
      propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      propertyEnumerator.Property.Comment = "Sets the number of exponents."

      propertyEnumerator = propGrid.AppendProperty(enumerator, 12, "Edit Patterns", Me, "EditPatterns", "")
      propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
      propertyEnumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      propertyEnumerator.Property.Comment = "Opens the patterns editor."

      GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " PUBLIC CONSTRUCTORS "

    ''' <summary>
    ''' The pattern list is loaded during construction, so Patterns is filled before any generation
    ''' or before ReadElement replaces it.
    ''' </summary>
    Public Sub New()
      MyBase.New()
      MyBase.ElementName = "AdvancedOps.MultipleOperations"
      MyBase.Name = "Multiple Operations"
      MyBase.Instructions.Text = "Find the solution."
      MyBase.HasAnswerBank = True
      MyBase.HasOrderableAnswerBank = True
      Me.LoadPatternsCollection()
    End Sub

#End Region

#Region " PRIVATE METHODS "

    ''' <summary>
    ''' Falls back to the default patterns in four cases: the path check returns empty, the document
    ''' cannot be loaded, the file type does not match, or no pattern was read successfully.
    ''' </summary>
    Private Sub LoadPatternsCollection()
      Dim path As String = MultipleOperationsUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.MultipleOpsPatternsFilePath)

      If path = String.Empty Then
        Me._patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        Return
      End If

      Dim doc As New XmlDocument
      doc = MultipleOperationsUtilities.GetXmlDocument(path)

      If doc Is Nothing Then
        Me._patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        Return
      End If

      Dim navigator As XPath.XPathNavigator
      navigator = doc.CreateNavigator()

      Dim isMatch As Boolean = XmlUtilities.DataFileTypeIsMatch(navigator, "MultipleOperationsPatterns")

      If isMatch = False Then
        Me._patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        Return
      End If

      Dim iteratorPatterns As XPath.XPathNodeIterator
      ' Only the first Patterns element found is used, and its child elements are read as pattern
      ' entries.
      iteratorPatterns = navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
      iteratorPatterns.MoveNext()
      iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPath.XPathNodeType.Element)

      If iteratorPatterns.Count > 0 Then
        Dim pattern As PatternItem

        Do While iteratorPatterns.MoveNext() = True
          Try
            pattern = New PatternItem()
            ' Attributes are read by position: the first is taken as Active and the second as
            ' Value. This matches the order WritePatternsCollection writes them in.
            iteratorPatterns.Current.MoveToFirstAttribute()
            pattern.Active = CType(iteratorPatterns.Current.Value, Boolean)
            iteratorPatterns.Current.MoveToNextAttribute()
            pattern.Value = iteratorPatterns.Current.Value
            Me.Patterns.Add(pattern)
          Catch ex As System.InvalidCastException
            'Bad value in file
          End Try
          ' The navigator is moved back from the attribute to the element so the next MoveNext
          ' continues among the sibling pattern elements. This step is outside the Try, so it also
          ' runs after a skipped entry.
          iteratorPatterns.Current.MoveToParent()
        Loop
      End If

      If Me.Patterns.Count = 0 Then
        Me._patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        Return
      End If
    End Sub

    ''' <summary>
    ''' The order matters: new expressions, then one exercise per expression, then display values
    ''' that need the exercises to exist, then the base processing.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
      Me.GenerateNewData()
      Me.CreateExercises()
      Me.LoadExpressionsDisplay()
      MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Reprocesses the existing expressions with the current rounding setting and refreshes their
    ''' display. No new random values are drawn.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
      Me.ProcessExpressions()
      Me.LoadExpressionsDisplay()
      MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Runs after ReadElement has filled Expressions. It rebuilds the exercises from them and lays
    ''' them out before the base setup.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
      Me.CreateExercises()
      Me.LoadExpressionsDisplay()
      Me.RefreshStructure()
      MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' For each exercise, picks a random active pattern and expands each of its characters into a
    ''' parse component. Whole expressions are retried up to 1001 times to avoid an exact repeat of
    ''' an earlier one.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
      Dim n() As Integer, di() As Integer
      Dim component As ParseComponent
      Dim decPlace As Integer
      Dim decString As String = String.Empty
      Dim exponent As String = String.Empty
      Dim expressionFound As Boolean
      Dim randomNumber As Integer
      Dim validatedLow As Integer = Me.RangeLow
      Dim validatedHigh As Integer = Me.RangeHigh
      Dim expression As MultipleOperationsExpression
      Dim c As String

      'Make sure that low value is actually lower than high value
      validatedLow = MyMath.Utilities.CheckMinValue(validatedLow, validatedHigh)

      '_____load patterns array_____

      Dim activePatterns As New ArrayList
      For Each pattern As PatternItem In Me.Patterns
        If pattern.Active = True Then
          activePatterns.Add(pattern.Value)
        End If
      Next pattern
      ' If no pattern is active, "n + n" is used so that generation always has a pattern to draw
      ' from.
      If activePatterns.Count = 0 Then
        activePatterns.Add("n + n")
      End If

      '_____initiate and load expressions_____

      Me.Expressions.Clear()

      Dim expressionCount As Integer

      For expressionCount = 0 To Me.NumberOfExercises - 1
        expression = New MultipleOperationsExpression
        ' The rounding digit is taken from the first character of MaxDecimalPlaces, for example "2
        ' decimals" gives 2.
        expression.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
        randomNumber = MyRandom.Next(activePatterns.Count)
        expression.Pattern = CStr(activePatterns(randomNumber))
        Me.Expressions.Add(expression)
      Next expressionCount

      '_____populate expressions_____

      n = MyMath.Utilities.GetExponents(Me.Exponents, 100)
      di = MyMath.Utilities.GetDecimalPlaces(Me.DecimalPlaces, 100)

      c = String.Empty
      decString = String.Empty
      exponent = String.Empty

      Me.DuplicateCount = 0
      For expressionIndex As Integer = 0 To Me.Expressions.Count - 1

        expression = Me.Expressions(expressionIndex)

        '_____populate each iteration expression_____
        For patternCount As Integer = 0 To 1000

          For patternIndex As Integer = 0 To expression.Pattern.Length - 1

            c = expression.Pattern.Substring(patternIndex, 1)

            Select Case c
              Case "n"
                ' Next(low, high + 1) includes both ends, so with the defaults 1 and 9 each "n"
                ' becomes an integer from 1 to 9.
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, CStr(MyRandom.Next(validatedLow, validatedHigh + 1)))
                expression.ParseComponents.Add(component)
              Case "d"
                randomNumber = MyRandom.Next(validatedLow, validatedHigh + 1)
                decPlace = di(MyMath.Utilities.GetDecimalCounter())
                decString = GetDecimalValue(randomNumber, decPlace)
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, decString)
                expression.ParseComponents.Add(component)
              Case "e"
                exponent = CStr(n(MyMath.Utilities.GetDecimalCounter()))
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, exponent)
                expression.ParseComponents.Add(component)
              Case "^"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.ExpSymbol, c)
                expression.ParseComponents.Add(component)
              Case "("
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, c)
                expression.ParseComponents.Add(component)
              Case ")"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, c)
                expression.ParseComponents.Add(component)
              Case "["
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, c)
                expression.ParseComponents.Add(component)
              Case "]"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, c)
                expression.ParseComponents.Add(component)
              Case "*"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, c)
                expression.ParseComponents.Add(component)
              Case "/"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, c)
                expression.ParseComponents.Add(component)
              Case "+"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, c)
                expression.ParseComponents.Add(component)
              Case "-"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, c)
                expression.ParseComponents.Add(component)
              ' Spaces and "=" produce no component. Any other character not listed is also
              ' ignored.
              Case "=", " "
                'Do nothing
            End Select
          Next patternIndex

          'Check for duplicate expressions
          For duplicateIndex As Integer = 0 To expressionIndex - 1
            If expression.ParseComponents.Count = Me.Expressions(duplicateIndex).ParseComponents.Count Then
              expressionFound = True
              For componentIndex As Integer = 0 To expression.ParseComponents.Count - 1
                If expression.ParseComponents(componentIndex).Value <> Me.Expressions(duplicateIndex).ParseComponents(componentIndex).Value Then
                  expressionFound = False
                End If
              Next componentIndex
              If expressionFound = True Then
                Exit For
              End If
            Else
              expressionFound = False
            End If
          Next duplicateIndex
          If expressionFound = False Then
            expression.Process()
            Exit For
          ElseIf expressionFound = True AndAlso patternCount = 1000 Then
            expression.Process()
            Me.DuplicateCount += 1
          Else
            expression.ParseComponents.Clear()
          End If

        Next patternCount

      Next expressionIndex

      ' ShowDuplicates is only ever set to True here, never reset.
      If Me.DuplicateCount > 0 Then
        Me.ShowDuplicates = True
      End If
    End Sub

    ''' <summary>
    ''' Shifts an integer right by the given number of decimal places and formats the result. For
    ''' example, 47 with 2 places gives 47 × 0.01 = 0.47, and -5 with 1 place gives -0.5.
    ''' </summary>
    Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
      Dim denominator As Decimal = CDec(0.1 ^ decimalPlace)
      Dim decimalValue As Decimal = value * denominator
      Dim formattedValue As String = MyMath.Utilities.FormatNumber(decimalValue, decimalPlace, False)

      Return formattedValue
    End Function

    ''' <summary>
    ''' Reapplies the current rounding digit and reprocesses every expression in place.
    ''' </summary>
    Private Sub ProcessExpressions()
      Dim expression As MultipleOperationsExpression
      For Each expression In Me.Expressions
        expression.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
        expression.Process()
      Next expression
    End Sub

    ''' <summary>
    ''' Rebuilds Items with one exercise per expression. Each exercise's ExerciseIndex is its
    ''' position, starting at 0, which EditItem uses to locate the matching answer-bank entry.
    ''' </summary>
    Private Sub CreateExercises()
      Me.Items.Clear()
      Dim index As Integer
      Dim exercise As MultipleOperationsExercise
      Dim expression As MultipleOperationsExpression
      For Each expression In Me.Expressions
        exercise = New MultipleOperationsExercise(expression)
        exercise.ExerciseIndex = index
        Me.Items.Add(exercise)
        index += 1
      Next expression
    End Sub

    Public Overrides Sub Refresh()
      MyBase.Refresh()
      Me.RefreshStructure()
    End Sub

    ''' <summary>
    ''' Formats every expression and then reassigns expressions to exercises by position. This
    ''' assumes Items is no longer than Expressions, which CreateExercises guarantees by building
    ''' them together.
    ''' </summary>
    Private Sub LoadExpressionsDisplay()
      Dim exerciseCount As Integer
      Dim expression As MultipleOperationsExpression
      Dim exercise As MultipleOperationsExercise
      For Each expression In Me.Expressions
        expression.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
        expression.SetDisplayValue()
      Next expression
      For Each exercise In Me.Items
        exercise.Expression = Me.Expressions.Item(exerciseCount)
        exerciseCount += 1
      Next exercise
    End Sub

    ''' <summary>
    ''' Answer lines are set after the fonts and numbers are refreshed and before each exercise's
    ''' dimensions are calculated, so the sizes include the answer-line width.
    ''' </summary>
    Private Sub RefreshStructure()
      Dim exercise As MultipleOperationsExercise
      For Each exercise In Me.Items
        exercise.RefreshStructureFormat(MyBase.Appearance.MyFont, MyBase.Appearance.MyColor, MyBase.Appearance.MyKeyColor)
        exercise.RefreshExerciseNumber(MyBase.Numbering.MyFont, MyBase.Numbering.MyColor)
      Next exercise
      Me.SetAnswerLines()
      For Each exercise In Me.Items
        exercise.CalculateDimensions()
      Next exercise
    End Sub

    ''' <summary>
    ''' Gives every exercise the width of the widest answer label so the lines align. For example,
    ''' label widths 40, 55 and 30 give every line a width of 55; an empty set leaves the width at
    ''' 0.
    ''' </summary>
    Private Sub SetAnswerLines()
      Dim visible As Boolean = Me.AnswerLine
      Dim width As Integer = 0
      Dim labelWidth As Integer
      For Each answerExercise As Exercise In Me.Items
        labelWidth = answerExercise.AcquireAnswerLabelWidth()
        If labelWidth > width Then width = labelWidth
      Next answerExercise
      For Each answerExercise As Exercise In Me.Items
        answerExercise.AnswerLineWidth = width
        answerExercise.SetAnswerLineVisibility(visible)
      Next answerExercise
    End Sub

#End Region

#Region " PUBLIC WRITING METHODS "

    ''' <summary>
    ''' Writes the element in this order: the General properties, Patterns, the base content, then
    ''' Exercises. ReadElement finds Patterns and Exercises by name rather than by position.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      'This is where we write the complete element
      writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

      writer = XmlUtilities.WriteProperties(writer, Me, "General")

      writer = Me.WritePatternsCollection(writer)

      writer = MyBase.WriteElement(writer)

      writer.WriteStartElement("Exercises", "http://www.zallalor.com")

      Dim exercise As MultipleOperationsExercise

      For Each exercise In Me.Items
        writer = exercise.WriteXml(writer)
      Next exercise

      writer.WriteEndElement()

      writer.WriteEndElement()

      Return writer
    End Function

    ''' <summary>
    ''' Options contain only the General properties and the base options, with no patterns or
    ''' exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      writer = XmlUtilities.WriteProperties(writer, Me, "General")

      writer = MyBase.WriteOptions(writer)

      Return writer
    End Function

#End Region

#Region " PUBLIC READING METHODS "

    ''' <summary>
    ''' The patterns and expressions read here replace the loaded pattern list and add to
    ''' Expressions. SetupAfterOpen must run afterwards to rebuild the exercises.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing Then Return

      XmlUtilities.ReadProperties(iterator, Me, "General")

      Dim iteratorPatterns As XPath.XPathNodeIterator
      iteratorPatterns = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)

      Me.ReadPatternsCollection(iteratorPatterns)

      Dim iteratorExercises As XPath.XPathNodeIterator
      iteratorExercises = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

      Me.ReadExercises(iteratorExercises)

      MyBase.ReadElement(iterator)

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing Then Return

      XmlUtilities.ReadProperties(iterator, Me, "General")

      MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Each pattern is written with "active" first and "value" second. Both readers depend on that
    ''' attribute order. Booleans are written as their CStr text and converted back with CType when
    ''' read.
    ''' </summary>
    Private Function WritePatternsCollection(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      writer.WriteStartElement("Patterns", "http://www.zallalor.com")

      For Each pattern As PatternItem In Me.Patterns
        writer.WriteStartElement("Pattern")
        writer.WriteAttributeString("active", CStr(pattern.Active))
        writer.WriteAttributeString("value", pattern.Value)
        writer.WriteEndElement()
      Next pattern

      writer.WriteEndElement()

      Return writer
    End Function

    Private Sub ReadPatternsCollection(ByVal iteratorPatterns As XPath.XPathNodeIterator)
      If iteratorPatterns Is Nothing Then Return

      ' Clearing first means a saved pattern list replaces the one loaded from settings or
      ' defaults rather than being added to it.
      Me.Patterns.Clear()

      iteratorPatterns.MoveNext()
      iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPath.XPathNodeType.Element)

      If iteratorPatterns.Count > 0 Then
        Dim patternChild As XPath.XPathNodeIterator
        Dim pattern As PatternItem

        Do While iteratorPatterns.MoveNext() = True
          patternChild = iteratorPatterns.Current.SelectChildren(XPath.XPathNodeType.Element)

          pattern = New PatternItem()

          patternChild.Current.MoveToFirstAttribute()
          pattern.Active = CType(patternChild.Current.Value, Boolean)
          patternChild.Current.MoveToNextAttribute()
          pattern.Value = patternChild.Current.Value

          Me.Patterns.Add(pattern)
        Loop
      End If
    End Sub

    ''' <summary>
    ''' Under the first Exercises element, every child element of every exercise element becomes a
    ''' new expression, read with the current rounding digit. Expressions are appended to
    ''' Expressions, not substituted for existing ones.
    ''' </summary>
    Private Sub ReadExercises(ByVal iteratorExercises As XPath.XPathNodeIterator)
      iteratorExercises.MoveNext()
      iteratorExercises = iteratorExercises.Current.SelectChildren(XPath.XPathNodeType.Element)

      If iteratorExercises.Count > 0 Then
        Do While iteratorExercises.MoveNext() = True
          Dim iteratorComponents As XPath.XPathNodeIterator
          iteratorComponents = iteratorExercises.Current.SelectChildren(XPath.XPathNodeType.Element)

          Dim expression As MultipleOperationsExpression

          Do While iteratorComponents.MoveNext() = True
            expression = New MultipleOperationsExpression()
            expression.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
            expression.ReadXml(iteratorComponents)
            Me.Expressions.Add(expression)
          Loop

        Loop
      End If
    End Sub

#End Region

#Region " Cloning methods "

    ''' <summary>
    ''' Returns False unless the item is an exercise of this type and its editor reports a change.
    ''' On a change, the answer-bank entry at the exercise's index is replaced with the edited
    ''' expression's solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

      Dim changed As Boolean

      If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then
        Return changed
      End If

      Dim exercise As MultipleOperationsExercise = TryCast(item, MultipleOperationsExercise)

      If exercise Is Nothing Then
        Return changed
      End If

      If exercise.Edit() = True Then

        MyBase.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Solution)

        changed = True
      End If

      Return changed
    End Function

    ''' <summary>
    ''' Opens the pattern editor on the current list. On OK the edited list replaces Patterns and
    ''' the whole set is regenerated, so every existing expression is replaced with new random ones.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
      Dim changed As Boolean

      Using editor As New PatternsEditor(Me.Patterns)
      Dim result As DialogResult
      result = editor.ShowDialog()

      If result = DialogResult.OK Then
        Me._patterns = editor.Patterns
        Me.ExerciseSetGenerate()
        changed = True
      End If
      End Using

      Return changed
    End Function

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing both collections with the original. Each one is
    ''' therefore replaced with the result of that collection's own Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim ps As MultipleOperations = CType(Me.MemberwiseClone(), MultipleOperations)

      ps._expressions = CType(Me.Expressions.Clone(), TCollection(Of MultipleOperationsExpression))
      ps._patterns = CType(Me.Patterns.Clone(), TCollection(Of PatternItem))

      ps = CType(Clone(ps), MultipleOperations)

      Return ps
    End Function

#End Region

  End Class
End Namespace
