' Builds a worksheet of percent-of-a-number exercises, where each exercise pairs a random number
' with a random percent and hides one of percent, number or answer. Settings exposed on the
' property grid drive GenerateNewData, which fills ValueSets with one PercentAdvancedValueSet per
' exercise. SetSolutions and SetHiddenValues then complete each set, CreateExercises wraps each
' set in a PercentAdvancedExercise, and CreateStructure and RefreshStructure lay the exercises
' out. Items is rebuilt from ValueSets in the same order, so exercise i wraps value set i.
' Settings and value sets round-trip through XML in WriteElement and ReadElement.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties


''' <summary>
''' Generation settings live in private fields behind browsable properties; GetProperties binds them
''' to the grid by property name, and XmlUtilities persists them under "General".
''' </summary>
Public Class PercentAdvanced
	Inherits ExerciseSet

#Region "Constructors"
    ''' <summary>
    ''' ElementName is the tag WriteElement opens for this set; HasAnswerBank goes with EditItem,
    ''' which pushes edited solutions into AnswerBank.
    ''' </summary>
    Public Sub New()
        ElementName = "PercentAdvanced"
        Name = "Percent - Advanced"
        Instructions.Text = "Calculate the given percent of each value."
        HasAnswerBank = True
		OkToPrintForLimited = True
	End Sub
#End Region

#Region "Variables"
    ''' <summary>
    ''' Defaults to hiding the answer; the Random choice is resolved separately for each value set
    ''' in SetHiddenValues.
    ''' </summary>
    Private _hiddenValue As PercentAdvancedHiddenValueType = PercentAdvancedHiddenValueType.Answer
    Private _hiddenValueStyle As HiddenValueDisplayStyleEnumeration = HiddenValueDisplayStyleEnumeration.Line
    ''' <summary>
    ''' Holds one value set per exercise; GenerateNewData refills it, ReadElement appends to it, and
    ''' Clone gives each copy its own collection.
    ''' </summary>
    Private _valueSets As TCollection(Of PercentAdvancedValueSet) = New TCollection(Of PercentAdvancedValueSet)
    Private _percents As String = 10
    ''' <summary>
    ''' Percent bounds are handed to AcquirePercentValues; the grid validator limits each to 0
    ''' through 9999.
    ''' </summary>
    Private _percentRangeHigh As Integer = 100
    Private _percentRangeLow As Integer = 10
    ''' <summary>
    ''' Decimal counts are kept as text and passed to Utilities.AcquireDecimalMultipliers in
    ''' GenerateNewData; the integer literal converts to the string "0".
    ''' </summary>
    Private _percentDecimals As String = 0
    ''' <summary>
    ''' Number bounds drawn from in GenerateNewData; the grid validator limits each to 0 through
    ''' 999999999.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    Private _decimals As String = 0


    ''' <summary>
    ''' Both start False. Round snaps each drawn integer through Utilities.RoundToHighestValue.
    ''' Currency turns the drawn integer into hundredths and is also copied into every value set by
    ''' SetSolutions.
    ''' </summary>
    Private _round As Boolean
    Private _currency As Boolean

#End Region

#Region "Subs, Functions, Properties and MustOverrides"
    <PropertyValueDisplayedAs("Percent", "Number", "Answer", "Random")> _
    <Browsable(True)> _
    Public Property HiddenValue() As PercentAdvancedHiddenValueType
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As PercentAdvancedHiddenValueType)
            _hiddenValue = value
        End Set
    End Property

    <PropertyValueDisplayedAs("Line", "Box", "Blank")> _
    <Browsable(True)> _
    Public Property HiddenValueStyle() As HiddenValueDisplayStyleEnumeration
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As HiddenValueDisplayStyleEnumeration)
            _hiddenValueStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Callers can change the contents but not swap the collection; only Clone replaces the field.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of PercentAdvancedValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Browsable(True)> _
    <Editor(GetType(Properties.Editors.EditorPercent), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Percents() As String
        Get
            Return _percents
        End Get
        Set(ByVal value As String)
            _percents = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    <Browsable(True)> _
   Public Property PercentRangeHigh() As Integer
        Get
            Return _percentRangeHigh
        End Get
        Set(ByVal value As Integer)
            _percentRangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    <Browsable(True)> _
    Public Property PercentRangeLow() As Integer
        Get
            Return _percentRangeLow
        End Get
        Set(ByVal value As Integer)
            _percentRangeLow = value
        End Set
    End Property

    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Browsable(True)> _
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))> _
    Public Property PercentDecimals() As String
        Get
            Return _percentDecimals
        End Get
        Set(ByVal value As String)
            _percentDecimals = value
        End Set
    End Property


    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)> _
    <Browsable(True)> _
   Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)> _
    <Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    <Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

     <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
 <Browsable(True)> _
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))> _
 Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <PropertyValueDisplayedAs("", "")> _
    <Browsable(True)> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    <PropertyValueDisplayedAs("", "")> _
    <Browsable(True)> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this class's settings between GetInitialProperties and GetFinalProperties. Each row is
    ''' bound to a property by its name string, so renaming a property means changing the matching
    ''' string here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim enumerator As PropertyEnumerator = Nothing
		Dim parentEnumerator As PropertyEnumerator = Nothing
		Dim subEnumerator As PropertyEnumerator = Nothing

        Const sublevel As Integer = 1

        Dim rangeText As String
        Dim percentRangeText As String

        enumerator = GetInitialProperties(propGrid)

        ' Hidden-value settings are tagged ExerciseSetUpdate, while the range settings below are
        ' tagged ExerciseSetGenerate. ExerciseSetUpdate here only recomputes solutions and hidden
        ' values, whereas ExerciseSetGenerate draws new numbers.
        parentEnumerator = propGrid.AppendProperty(enumerator, 1, "Hidden Value", Me, "HiddenValue", "")
        parentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        parentEnumerator.Property.Comment = "Sets the hidden values in the questions."
        parentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        parentEnumerator = propGrid.AppendProperty(enumerator, 1, "Hidden Value Style", Me, "HiddenValueStyle", "")
        parentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        parentEnumerator.Property.Comment = "Sets the display style of the hidden values."
        parentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        ' Formatted with group separators in the current culture, e.g. "0 to 9,999" in an English
        ' culture, to match the validator bounds on the percent range properties.
        percentRangeText = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        parentEnumerator = propGrid.AppendSubCategory(enumerator, 1, "Percent")


        subEnumerator = propGrid.AppendProperty(parentEnumerator, 1, "Range High", Me, "PercentRangeHigh", "")
        subEnumerator.Property.Comment = "Sets the high end of the percent value range. Valid values: " & percentRangeText
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 1, "Range Low", Me, "PercentRangeLow", "")
        subEnumerator.Property.Comment = "Sets the low end of the percent value range. Valid values: " & percentRangeText
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 1, "Decimals", Me, "PercentDecimals", "")
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnumerator.Property.Comment = "Sets the number of decimal places in the percent value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

        ' Mirrors the 0 to 999999999 validator bounds on RangeHigh and RangeLow.
        rangeText = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 999999999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        parentEnumerator = propGrid.AppendSubCategory(enumerator, 1, "Number")

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 1, "Range High", Me, "RangeHigh", "")
        subEnumerator.Property.Comment = "Sets the high end of the number value range. Valid values: " & rangeText
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 1, "Range Low", Me, "RangeLow", "")
        subEnumerator.Property.Comment = "Sets the low end of the number value range. Valid values: " & rangeText
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 3, "Distribution", Me, "Distribution", "")
        subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subEnumerator.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row one line tall per radio option: two, for the Normal and Balanced labels.
        subEnumerator.Property.HeightMultiplier = subEnumerator.Property.Value.GetDisplayedValues.Length
        subEnumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 8000 + sublevel, "Decimals", Me, "Decimals", "")
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnumerator.Property.Comment = "Sets the number of decimal places in each number."

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 2, "Round", Me, "Round", "")
        subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subEnumerator.Property.Value.Look = New PropertyCheckboxLook
        subEnumerator.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subEnumerator = propGrid.AppendProperty(parentEnumerator, 6, "Currency", Me, "Currency", "")
        subEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subEnumerator.Property.Value.Look = New PropertyCheckboxLook
        subEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnumerator.Property.Comment = "Determines whether exercises are formatted as currency."


        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Does a full rebuild in this order: new numbers, then solutions, then hidden values, so each
    ''' set is complete before CreateExercises wraps it. The base call runs last, once Items holds
    ''' the new exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        SetHiddenValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets already holds the saved numbers, so no data is drawn and hidden
    ''' values are not reassigned. Solutions are recomputed and the exercises are rebuilt and
    ''' restyled.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Runs the base refresh first, then restyles and resizes the existing exercises without
    ''' rebuilding them.
    ''' </summary>
    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the current numbers and only recomputes solutions and hidden values.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        SetHiddenValues()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises value sets. Percent candidates are prepared once into a 101-slot
    ''' table. Number and percent are each scaled by a multiplier picked at random from tables built
    ''' from Decimals and PercentDecimals. DuplicateCount counts sets that were accepted even though
    ''' an identical number-and-percent pair already existed.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim numberRangeLow As Long
        Dim numberRangeHigh As Long
        Dim number As Decimal
        Dim ranges As TCollection(Of DigitRange)
        Dim duplicate As Boolean
        Dim duplicateCounter As Integer
        Dim randomInteger As Long
        Dim vsCounter As Integer
        Dim multipliers100() As Decimal
        Dim percentValues() As Integer
        Dim percentValue As Decimal
        Dim multipliers() As Decimal

        numberRangeLow = RangeLow
        numberRangeHigh = RangeHigh
        ' Both multiplier tables are built once per run and indexed below with
        ' Utilities.GetRandomCounter100.
        multipliers100 = Utilities.AcquireDecimalMultipliers(PercentDecimals, 100)
        multipliers = Utilities.AcquireDecimalMultipliers(Decimals, 100)
        percentValues = AcquirePercentValues(PercentRangeLow, PercentRangeHigh)

        ' The low bound is checked against the high bound before SetRanges, so the ranges used for
        ' distributed drawing come from the checked value.
        numberRangeLow = Utilities.CheckMinValue(numberRangeLow, numberRangeHigh)
        ranges = Utilities.SetRanges(numberRangeLow, numberRangeHigh)

        ' Old sets are discarded. When NumberOfExercises is zero the collection stays empty and
        ' ShowDuplicates is left as it was.
        ValueSets.Clear()
        DuplicateCount = 0

        ' Each pass adds exactly one value set. A draw is kept as soon as no earlier set has the
        ' same number and percent, and the draw made when duplicateCounter reaches 1000 is kept
        ' regardless, which gives at most 1001 attempts per exercise.
        For vsCounter = 0 To NumberOfExercises - 1
            duplicateCounter = 0
            Do
                randomInteger = Utilities.GetRandomLong(numberRangeLow, numberRangeHigh, Distribution, ranges)
                If Round = True Then
                    randomInteger = Utilities.RoundToHighestValue(randomInteger)
                End If

                If Currency = True Then
                    ' Currency treats the integer as hundredths, so 1234 becomes 12.34, and the
                    ' Decimals multipliers are not used.
                    number = randomInteger * 0.01
                Else
                    number = randomInteger * multipliers(Utilities.GetRandomCounter100)
                End If

                ' A percent is taken from a random slot of the prepared table, then scaled by a
                ' PercentDecimals multiplier.
                percentValue = percentValues(Utilities.GetRandomCounter100)
                percentValue *= multipliers100(Utilities.GetRandomCounter100)

                ' A draw counts as a duplicate only when both number and percent match; a repeated
                ' number with a different percent is allowed. For the first exercise this loop
                ' does not run and duplicate keeps its initial False.
                For checkCounter As Integer = 0 To vsCounter - 1
                    If number = ValueSets(checkCounter).Number And percentValue = ValueSets(checkCounter).Percent Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If duplicate = False Then
                    Dim valueSet As New PercentAdvancedValueSet

                    valueSet.Number = number
                    valueSet.Percent = percentValue
                    ValueSets.Add(valueSet)
                    Exit Do

                ElseIf duplicateCounter = 1000 Then
                    Dim valueSet As New PercentAdvancedValueSet
                    valueSet.Number = number
                    valueSet.Percent = percentValue

                    ValueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
                duplicateCounter += 1
            Loop Until duplicateCounter > 1000
        Next
        ' Only raised here; this routine does not reset it to False.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Fills 101 slots, indices 0 through 100, with integers drawn between the checked bounds using
    ''' the current Distribution. GenerateNewData can then pick a percent by random index without
    ''' drawing again. With bounds 10 and 100, every slot holds a whole number produced by
    ''' Utilities.GetDistributedRandomInteger for that range.
    ''' </summary>
    Private Function AcquirePercentValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As Integer()
        Dim integerRangeLow As Integer
        Dim integerRangeHigh As Integer
        Dim ranges As TCollection(Of DigitRange)
        Dim percentValues(100) As Integer

        integerRangeLow = rangeLow
        integerRangeHigh = rangeHigh

        integerRangeLow = Utilities.CheckMinValue(integerRangeLow, integerRangeHigh)
        ranges = Utilities.SetRanges(integerRangeLow, integerRangeHigh)

        For index As Integer = 0 To 100
            percentValues(index) = Utilities.GetDistributedRandomInteger(integerRangeLow, integerRangeHigh, Distribution, ranges)
        Next

        Return percentValues
    End Function

    ''' <summary>
    ''' Currency is copied into each set before CalculateSolution, so the solution is worked out
    ''' under the current setting; the display style is copied afterwards.
    ''' </summary>
    Private Sub SetSolutions()
        For Each vs As PercentAdvancedValueSet In ValueSets
            vs.Currency = Currency
            vs.CalculateSolution()
            vs.HiddenValueStyle = HiddenValueStyle
        Next
    End Sub

    ''' <summary>
    ''' Random is resolved per value set: Next(3) returns 0, 1 or 2, stored as the enumeration value
    ''' with that number. Any other choice is copied as is to every set.
    ''' </summary>
    Private Sub SetHiddenValues()
        For Each vs As PercentAdvancedValueSet In ValueSets
            If HiddenValue = PercentAdvancedHiddenValueType.Random Then
                vs.HiddenValue = MyRandom.Next(3)
            Else
                vs.HiddenValue = HiddenValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, so exercise i wraps value set i and carries i as its
    ''' ExerciseIndex, the key EditItem uses for the answer bank. Existing exercise objects are
    ''' dropped.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        For index As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New PercentAdvancedExercise(ValueSets.Item(index))
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Each exercise builds its own layout; Items must already be filled by CreateExercises.
    ''' </summary>
    Public Sub CreateStructure()
        For Each ex As Items.Exercise In Items
            ex.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Order matters here. Formats and numbering are applied first, so the label widths measured
    ''' next are taken after formatting. The widths are then equalised, and only after that are
    ''' dimensions calculated. One currency alignment factor is computed and shared by every
    ''' exercise.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim factor As Integer
        factor = AcquireCurrencyAlignmentFactor()

        ' Each item is taken as a PercentAdvancedExercise, matching what CreateExercises adds.
        For Each ex As PercentAdvancedExercise In Items
            ex.CurrencyAlignmentFactor = factor
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetHiddenValueLabelWidths()

        For Each ex As PercentAdvancedExercise In Items
            ex.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Works in two passes. The first finds the widest percent, number and answer labels across all
    ''' exercises. The second gives each exercise's hidden label the widest width of its kind.
    ''' Example: answer widths 40, 55 and 48 give every exercise that hides its answer a width of
    ''' 55. With no exercises the maxima stay 0 and nothing is set.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()
        Dim width As Integer
        Dim maxPercentWidth As Integer
        Dim maxNumberWidth As Integer
        Dim maxAnswerWidth As Integer

        For Each ex As PercentAdvancedExercise In Items
            width = ex.AcquirePercentLabelWidth
            If width > maxPercentWidth Then maxPercentWidth = width
            width = ex.AcquireNumberLabelWidth
            If width > maxNumberWidth Then maxNumberWidth = width
            width = ex.AcquireAnswerLabelWidth
            If width > maxAnswerWidth Then maxAnswerWidth = width
        Next

        For Each ex As PercentAdvancedExercise In Items
            ' Only the label actually hidden in that exercise is resized; any other hidden value
            ' type falls through unchanged.
            Select Case ex.AcquireHiddenValue
                Case PercentAdvancedHiddenValueType.Percent
                    ex.SetPercentLabelWidth(maxPercentWidth)
                Case PercentAdvancedHiddenValueType.Number
                    ex.SetNumberLabelWidth(maxNumberWidth)
                Case PercentAdvancedHiddenValueType.Answer
                    ex.SetAnswerLabelWidth(maxAnswerWidth)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reorders value sets and exercises by the same permutation, so the pairing of set i with
    ''' exercise i survives.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledValueSets As New TCollection(Of PercentAdvancedValueSet)
        Dim scrambledExercises As New ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer)

        ' One scrambled index list drives both collections.
        scrambledIntegers = Utilities.GetScrambledIntegers(ValueSets.Count)

        For index As Integer = 0 To ValueSets.Count - 1
            scrambledValueSets.Add(CType(ValueSets(scrambledIntegers(index)).Clone, PercentAdvancedValueSet))
            scrambledExercises.Add(CType(Items(scrambledIntegers(index)).Clone, Items.Exercise))
        Next

        ' The originals are cleared only after both scrambled copies exist, and are then refilled
        ' with fresh clones of those copies.
        ValueSets.Clear()
        Items.Clear()

        For Each objectValueSets As PercentAdvancedValueSet In scrambledValueSets
            ValueSets.Add(CType(objectValueSets.Clone, PercentAdvancedValueSet))
        Next
        For Each ex As Items.Exercise In scrambledExercises
            Items.Add(CType(ex.Clone, Items.Exercise))
        Next

        ' Exercises are rebuilt from the shuffled value sets so that each exercise shares its value
        ' set. Each keeps its old index, the key of its own answer bank entry.
        CreateExercises()
        KeepExerciseIndexes(scrambledExercises)
        ' CreateExercises produced new exercise objects, so their structure is built and restyled
        ' again.
        CreateStructure()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Inside this set's element, writes the settings, then the base class content, then a
    ''' ValueSets element with one child per value set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.example")

        For Each vs As PercentAdvancedValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes settings only; unlike WriteElement, the value sets are left out.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the settings and base content, then finds the first ValueSets descendant. Each of its
    ''' element children becomes a PercentAdvancedValueSet, and that child's own element children
    ''' are passed to ReadXml. Sets are appended in document order to whatever ValueSets already
    ''' holds. A null iterator reads nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Dim iterator1 As System.Xml.XPath.XPathNodeIterator
        Dim iterator2 As System.Xml.XPath.XPathNodeIterator
        Dim valueSet As PercentAdvancedValueSet

        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            iterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.example", True)
            ' Positions on the first matching ValueSets element, whose children are selected next.
            iterator1.MoveNext()

            iterator1 = iterator1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If iterator1.Count > 0 Then
                While iterator1.MoveNext
                    valueSet = New PercentAdvancedValueSet
                    iterator2 = iterator1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(iterator2)
                    ValueSets.Add(valueSet)
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Only a PercentAdvancedExercise whose Edit returns True changes anything: its formatted
    ''' solution replaces the answer bank entry keyed by its ExerciseIndex. Any other item, or an
    ''' edit that returns False, yields False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As PercentAdvancedExercise

            exercise = TryCast(item, PercentAdvancedExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit = True Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies field references, so _valueSets is replaced with a clone before the
    ''' base class completes the copy. Without that step both objects would share one collection.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim percent As PercentAdvanced

        percent = CType(MyBase.MemberwiseClone(), PercentAdvanced)
        percent._valueSets = CType(ValueSets.Clone(), TCollection(Of PercentAdvancedValueSet))
        percent = CType(MyBase.Clone(percent), PercentAdvanced)

        Return percent
    End Function
#End Region

  
End Class
