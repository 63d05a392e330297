' Builds a worksheet of circle exercises. It draws distinct random radii and works out each
' circle's circumference, area or both. Each value set is wrapped in an exercise for layout, and
' the settings and values are saved to and reloaded from XML. Property grid tags mark each setting
' for one of three depths of rebuild: ExerciseSetGenerate draws new radii and redoes everything,
' ExerciseSetUpdate keeps the radii and recomputes solutions, and Refresh only reformats the
' existing exercises. Exercises are built from ValueSets by position, so CreateExercises runs
' again whenever that collection is replaced or reordered, as Shuffle and SetupAfterOpen do.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Settings are plain properties that are read when a generate, update or refresh path runs; none
''' of the setters rebuilds anything, so a change takes effect only when one of those paths runs.
''' </summary>
Public Class Circles
    Inherits DocData.ExerciseSet

#Region " Properties "

    ''' <summary>
    ''' Holds one value set per exercise, in display order; Items is built from it, and Clone and
    ''' Shuffle give it copies rather than sharing it.
    ''' </summary>
    Private _valueSets As New TCollection(Of CirclesValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of CirclesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Copied onto every value set by SetSolutions, so changing it needs only an update, not new
    ''' radii.
    ''' </summary>
    Private _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    <PropertyValueDisplayedAs(New String() {"Circumference", "Area", "Circumference and Area"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property Task() As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As CirclesTaskEnumeration)
            _task = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as the text chosen in the grid and passed unchanged to each value set, which does the
    ''' calculation with it; the four display strings are the choices offered.
    ''' </summary>
    Private _piValue As String = "3.14"
    <PropertyValueDisplayedAs(New String() {"3.14", "3.142", "3.1416", "3.14159"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property PiValue() As String
        Get
            Return _piValue
        End Get
        Set(ByVal Value As String)
            _piValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator limits both bounds to 1 through 999 but does not order them;
    ''' GenerateNewData passes low and high through CheckMinValue before using them.
    ''' </summary>
    Private _rangeHigh As Int32 = 20
    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
    Public Property RangeHigh() As Int32
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Int32)
            _rangeHigh = Value
        End Set
    End Property

    Private _rangeLow As Int32 = 1
    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
    Public Property RangeLow() As Int32
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Int32)
            _rangeLow = Value
        End Set
    End Property

    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of decimal places, held as text; GenerateNewData turns it into the multipliers that
    ''' scale each whole-number radius.
    ''' </summary>
    Private _decimals As String = CStr(0)
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    ''' <summary>
    ''' Side of the drawing area in hundredths of an inch; only RefreshStructure reads it, so a
    ''' change needs a refresh, not new data.
    ''' </summary>
    Private _circleDisplaySize As Int32 = 160
    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 50, 500)> _
    Public Property CircleDisplaySize() As Int32
        Get
            Return _circleDisplaySize
        End Get
        Set(ByVal Value As Int32)
            _circleDisplaySize = Value
        End Set
    End Property

    ''' <summary>
    ''' With RadiusAndDiameter, SetSolutions gives each value set radius or diameter at random;
    ''' otherwise every set shows the chosen one.
    ''' </summary>
    Private _displayedValues As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Radius
    <PropertyValueDisplayedAs(New String() {"Radius", "Diameter", "Radius and Diameter"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property DisplayedValues() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValues
        End Get
        Set(ByVal Value As CirclesDisplayedValuesEnumeration)
            _displayedValues = Value
        End Set
    End Property

    ''' <summary>
    ''' May hold several units separated by '|'; each value set gets one picked at random, so "cm|m"
    ''' mixes both across the sheet, while the default gives every set cm.
    ''' </summary>
    Private _measurementUnits As String = "cm"
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
   System.ComponentModel.Browsable(True), _
   System.ComponentModel.Editor(GetType(Properties.Editors.EditorMeasurementUnits), GetType(System.Drawing.Design.UITypeEditor))> _
   Public Property MeasurementUnits() As String
        Get
            Return _measurementUnits
        End Get
        Set(ByVal Value As String)
            _measurementUnits = Value
        End Set
    End Property

#End Region

#Region " Property Window "

    ''' <summary>
    ''' Adds this set's settings to the grid, between the common entries from GetInitialProperties
    ''' and GetFinalProperties. Each Tag marks the rebuild its change calls for: DocumentRefresh for
    ''' layout-only settings, ExerciseSetUpdate for settings that keep the radii, and
    ''' ExerciseSetGenerate for settings that need new radii.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim enumerator As PropertyEnumerator = Nothing
        Dim newProperty As PropertyEnumerator = Nothing

        enumerator = Me.GetInitialProperties(propGrid)

        newProperty = propGrid.AppendProperty(enumerator, 2, "Answer Lines", Me, "AnswerLine", "")
        With newProperty.Property
            .Feel = propGrid.GetRegisteredFeel("checkbox")
            .Value.Look = New PropertyCheckboxLook
            .Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
            .Comment = "Determines whether an answer line is provided for each exercise."
        End With

        newProperty = propGrid.AppendProperty(enumerator, 3, "Task", Me, "Task", "")
        With newProperty.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook
            ' Gives the radio list one row per choice, so Task, with its three displayed values,
            ' is three rows tall.
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            .Comment = "Sets the specific task for this activity."
        End With

        newProperty = propGrid.AppendProperty(enumerator, 3, "Value of Pi", Me, "PiValue", "")
        With newProperty.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            .Comment = "Sets the value of Pi."
        End With

        ' Text for the valid range that matches the 1 to 999 validator, with the numbers formatted
        ' in the current culture.
        Dim rangeString As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & System.String.Empty & " to " & System.String.Empty & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        newProperty = propGrid.AppendProperty(enumerator, 1, "Radius Range High", Me, "RangeHigh", "")
        With newProperty.Property
            .Comment = "Sets the high end of the value range. Valid values: " & rangeString
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        End With

        newProperty = propGrid.AppendProperty(enumerator, 1, "Radius Range Low", Me, "RangeLow", "")
        With newProperty.Property
            .Comment = "Sets the low end of the value range. Valid values: " & rangeString
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        End With

        newProperty = propGrid.AppendProperty(enumerator, 3, "Distribution", Me, "Distribution", "")
        With newProperty.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        End With

        newProperty = propGrid.AppendProperty(enumerator, 8001, "Decimals", Me, "Decimals", "")
        With newProperty.Property
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            .Comment = "Sets the number of decimal places in each number."
        End With

        newProperty = propGrid.AppendProperty(enumerator, 5, "Circle Display Size", Me, "CircleDisplaySize", "")
        With newProperty.Property
            .Feel = propGrid.GetRegisteredFeel("editupdown")
            .Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
            .Comment = "Sets the size of the space in which the circle is drawn in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."
        End With

        newProperty = propGrid.AppendProperty(enumerator, 3, "Displayed Values", Me, "DisplayedValues", "")
        With newProperty.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            .Comment = "Sets the displayed values."
        End With

        newProperty = propGrid.AppendProperty(enumerator, 1, "Measurement Units", Me, "MeasurementUnits", "")
        With newProperty.Property
            .Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            .Comment = "Sets the unit of measurement."
        End With

        Me.GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " Constructor "

    ''' <summary>
    ''' ElementName becomes the XML element name written by WriteElement; HasAnswerBank marks the
    ''' set as having the answer bank that EditItem updates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ElementName = "Circles"
        Me.Name = "Circles"
        Me.Instructions.Text = "Calculate the circumference and area of each circle."
        Me.HasAnswerBank = True
    End Sub

#End Region

#Region " Startup "

    ''' <summary>
    ''' Full rebuild in dependency order: first the radii, then the solutions that read them, then
    ''' the exercises that wrap the value sets, then their structure. The base call comes last,
    ''' after the exercises exist.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after loading: ReadElement has already filled ValueSets, so no new radii are drawn and
    ''' no solutions are recomputed. The exercises and their layout are rebuilt from the loaded
    ''' values and formatted, and then the base setup runs with the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Int32)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

#End Region

#Region " Document Methods "

    ''' <summary>
    ''' Layout-only path: reformats the existing exercises without touching values or solutions.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the radii but redoes the units, the radius or diameter choice and the solutions, so
    ''' the random picks can change on each update.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region " Exercise Regeneration "

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises radii, trying to keep them distinct. Each radius is a
    ''' distributed random integer from the range, multiplied by a randomly indexed decimal
    ''' multiplier. A repeated radius is redrawn, and the 1001st attempt is kept even if it repeats
    ''' and is counted in DuplicateCount. So if the range holds fewer distinct radii than there are
    ''' exercises, the extra ones become duplicates after 1001 draws each.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        'Determine range to use
        Dim low As Int32 = Me.RangeLow
        Dim high As Int32 = Me.RangeHigh
        low = MyMath.Utilities.CheckMinValue(low, high)
        Dim ranges As TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(low, high)

        'Set decimal value multipliers
        Dim multipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)

        'Determine unique values
        Me.ValueSets.Clear()
        ' Reset so that counts from an earlier generation do not carry over.
        Me.DuplicateCount = 0
        Dim i As Int32
        Dim j As Int32
        Dim factor As Int32
        Dim isDuplicate As Boolean
        Dim radius As Decimal
        For i = 0 To Me.NumberOfExercises - 1

            'Create value
            factor = 0
            Do

                'Get random value
                radius = MyMath.Utilities.GetDistributedRandomInteger(low, high, Me.Distribution, ranges)

                'Apply decimals
                radius = radius * multipliers(MyMath.Utilities.GetRandomCounter100)

                'Check unique
                For j = 0 To i - 1
                    ' Compares against every earlier radius and sets isDuplicate on each pass; for
                    ' the first exercise this loop does not run, so isDuplicate keeps its initial
                    ' False.
                    If radius = Me.ValueSets(j).Radius Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next j

                If Not isDuplicate Then
                    Dim valueSet As New CirclesValueSet
                    valueSet.Radius = radius
                    Me.ValueSets.Add(valueSet)
                    Exit Do
                ElseIf factor = 1000 Then
                    Dim valueSet As New CirclesValueSet
                    valueSet.Radius = radius
                    Me.ValueSets.Add(valueSet)
                    Me.DuplicateCount += 1
                    Exit Do
                End If
                factor += 1

            Loop Until factor > 1000

        Next i

        ' ShowDuplicates is only turned on here, never cleared.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Gives each value set everything it needs before CalculateSolution: a unit, the measurement
    ''' to show, the task and pi. SetDisplayValue runs after DisplayedValue is chosen, and
    ''' CalculateSolution runs last, after Task and PiValue are copied.
    ''' </summary>
    Private Sub SetSolutions()

        'Set random measurement units
        Me.AcquireRandomMeasurementUnits()

        Dim value As Int32
        For Each ValueSet As CirclesValueSet In Me.ValueSets

            If Me.DisplayedValues = CirclesDisplayedValuesEnumeration.RadiusAndDiameter Then
                ' Next(2) returns 0 or 1, an even chance of diameter or radius.
                value = MyRandom.Next(2)
                If value = 0 Then
                    ValueSet.DisplayedValue = CirclesDisplayedValuesEnumeration.Diameter
                Else
                    ValueSet.DisplayedValue = CirclesDisplayedValuesEnumeration.Radius
                End If
            Else
                ValueSet.DisplayedValue = Me.DisplayedValues
            End If

            ValueSet.SetDisplayValue()
            ValueSet.Task = Me.Task
            ValueSet.PiValue = Me.PiValue
            ValueSet.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' Split returns one entry when the text has no '|', so Next(length) then always returns 0;
    ''' with "cm|mm", each set gets index 0 or 1.
    ''' </summary>
    Private Sub AcquireRandomMeasurementUnits()

        Dim separator As Char = "|"c
        Dim arr() As String = Me.MeasurementUnits.Split(separator)
        Dim factor As Int32
        Dim length As Int32 = arr.Length
        For Each valueSet As CirclesValueSet In Me.ValueSets
            factor = MyRandom.Next(length)
            valueSet.MeasurementUnit = arr(factor)
        Next

    End Sub

#End Region

#Region " Exercise Creation "

    ''' <summary>
    ''' Rebuilds Items with one exercise per value set, in the same order. ExerciseIndex is that
    ''' position, and EditItem uses it as the answer bank key.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()
        Dim exercise As CirclesExercise
        For i As Int32 = 0 To Me.ValueSets.Count - 1
            exercise = New CirclesExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next

    End Sub

    ''' <summary>
    ''' Every item is cast to Items.Exercise, so Items must hold only exercises.
    ''' </summary>
    Public Sub CreateStructure()

        Dim exercise As Items.Exercise
        For Each item As Items.Item In Me.Items
            exercise = CType(item, Items.Exercise)
            exercise.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Each exercise is formatted, numbered and sized before SetAnswerLines runs, so the label
    ''' widths it reads come from the formatted exercises.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim exercise As CirclesExercise
        For Each item As Items.Item In Me.Items
            exercise = CType(item, CirclesExercise)
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.CircleDisplaySize)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
        Me.SetAnswerLines()

    End Sub

    ''' <summary>
    ''' Works in two passes: first it finds the widest answer label over all exercises, then it
    ''' gives every exercise that width so the answer lines align. For widths 40, 55 and 30, all
    ''' three lines get 55.
    ''' </summary>
    Public Sub SetAnswerLines()

        Dim labelWidth As Int32
        Dim exercise As Items.Exercise
        Dim answerLabelWidth As Int32
        Dim showAnswerLine As Boolean = Me.AnswerLine
        For Each item As Items.Item In Me.Items
            exercise = CType(item, Items.Exercise)
            labelWidth = exercise.AcquireAnswerLabelWidth
            If labelWidth > answerLabelWidth Then answerLabelWidth = labelWidth
        Next

        For Each item As Items.Item In Me.Items
            exercise = CType(item, Items.Exercise)
            exercise.AnswerLineWidth = answerLabelWidth
            exercise.SetAnswerLineVisibility(showAnswerLine)
        Next

    End Sub

#End Region

#Region " Shuffle "

    ''' <summary>
    ''' Reorders value sets and exercises by one random permutation: with three sets and scrambled
    ''' indices 2, 0, 1, the new order is old sets 2, 0, 1. Clones go into temporary collections
    ''' first, so clearing the originals loses nothing.
    ''' </summary>
    Public Overrides Sub Shuffle()

        'Create collection to hold shuffled values
        Dim tempValueSets As New TCollection(Of CirclesValueSet)
        Dim tempExercises As New Items.ItemCollection

        'Shuffle order of values
        Dim shuffledIndices As TCollection(Of Int32) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        'Copy values to temporary collection
        For i As Int32 = 0 To Me.ValueSets.Count - 1
            tempValueSets.Add(CType(Me.ValueSets(shuffledIndices(i)).Clone, CirclesValueSet))
            tempExercises.Add(CType(Me.Items.Item(shuffledIndices(i)).Clone, Items.Exercise))
        Next

        'Clear original values collection
        Me.ValueSets.Clear()
        Me.Items.Clear()

        'Add scrambled values to original collection
        For Each valueSet As CirclesValueSet In tempValueSets
            Me.ValueSets.Add(CType(valueSet.Clone, CirclesValueSet))
        Next

        For Each exercise As Items.Exercise In tempExercises
            Me.Items.Add(CType(exercise.Clone, Items.Exercise))
        Next

        ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
        ' Each keeps its old index, the key of its own answer bank entry.
        Me.CreateExercises()
        Me.KeepExerciseIndexes(tempExercises)
        Me.CreateStructure()
        Me.RefreshStructure()

    End Sub

#End Region

#Region " Xml Handling "

    ''' <summary>
    ''' Writes one element named ElementName holding the general properties, the base set's content,
    ''' and then a ValueSets element with one child per value set; ReadElement finds that ValueSets
    ''' element by name.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As CirclesValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the same settings as WriteElement, without the value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads in the order written: general properties, base content, then each child of ValueSets
    ''' as a new value set added to the collection. Exercises are not built here; SetupAfterOpen
    ''' builds them.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'General Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'ExerciseSet options
        MyBase.ReadElement(iterator)

        'ValueSets
        Dim valueSetIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetIterator.MoveNext()
        ' Each child element of ValueSets is one value set, and its own child elements are handed
        ' to ReadXml.
        valueSetIterator = valueSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If valueSetIterator.Count > 0 Then

            Dim valueSet As CirclesValueSet
            Dim exerciseIterator As XPath.XPathNodeIterator
            Do While valueSetIterator.MoveNext()
                valueSet = New CirclesValueSet
                exerciseIterator = valueSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                valueSet.ReadXml(exerciseIterator)
                Me.ValueSets.Add(valueSet)
            Loop

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'General Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

#End Region

#Region " Edit Item "

    ''' <summary>
    ''' Only a CirclesExercise is edited. When its edit succeeds, the answer bank entry at its
    ''' ExerciseIndex is replaced with the new formatted solution, and True is returned. Nothing,
    ''' any other item or an unsuccessful edit returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean

        If item Is Nothing Then Return False

        If item.ItemType = ZallaLor.MathResourceStudio5.Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As CirclesExercise = TryCast(item, CirclesExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit Then
                    MyBase.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If

        Return False

    End Function

#End Region

#Region " Methods "

    ''' <summary>
    ''' MemberwiseClone shares reference fields, so ValueSets is cloned to give the copy its own
    ''' collection; the base Clone overload then handles the inherited collections on the new
    ''' object.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim exerciseSet As Circles = CType(MemberwiseClone(), Circles)

        'create new collections
        exerciseSet._valueSets = CType(Me.ValueSets.Clone, TCollection(Of CirclesValueSet))

        'clone inherited collections
        exerciseSet = CType(Me.Clone(exerciseSet), Circles)

        Return exerciseSet

    End Function

#End Region

End Class
