' Generates metric unit conversion worksheets, in which a random value in one length, mass or
' capacity unit is to be converted to another unit of the same category. The property grid exposes
' the settings: value range, distribution, decimals, rounding, conversion direction, litre symbol
' case and which categories and units are active. ExerciseSetGenerate uses these settings to pick
' unit pairs, draw values, store them as value sets, compute solutions and build one exercise per
' value set. The Measures catalogue built in the constructor is addressed by position in litre
' renaming, XML reading and the selector dialog, so its order of categories and units must not
' change. RefreshStructure lays out the built exercises to a common width, and the XML methods
' save either the full set with its value sets or only its options.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Drawing.Design
Imports System.Drawing
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' ExerciseSet whose ValueSets and Items run in parallel: entry i of ValueSets backs exercise i of
''' Items, and generation, shuffling, editing and loading all keep that pairing.
''' </summary>
Public Class MetricMeasure
    Inherits ExerciseSet

#Region "Members/Properties"
    ''' <summary>
    ''' Generated or loaded conversion data, each entry holding the original value and unit and the
    ''' target unit. CreateExercises turns entry i into exercise i, so Shuffle and EditItem rely on
    ''' both collections staying in the same order.
    ''' </summary>
    Private _valueSets As New TCollection(Of MetricMeasureValueSet)()
    Public ReadOnly Property ValueSets() As TCollection(Of MetricMeasureValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

    Private _selectMeasures As String = String.Empty
    ''' <summary>
    ''' Bound to the "Units of Measure" grid row. Generation reads the active units from the Checked
    ''' flags in Measures, not from this string.
    ''' </summary>
    <TypeConverter(GetType(ConverterGeneric))> _
    Public Property SelectMeasures() As String
        Get
            Return Me._selectMeasures
        End Get
        Set(ByVal value As String)
            value = String.Empty
            Me._selectMeasures = value
        End Set
    End Property

    ''' <summary>
    ''' Catalogue of categories and units filled by LoadMeasures. Its Checked flags decide which
    ''' units GetSelectedUnits offers, and ReadElement and EditElement1 write into it by position.
    ''' </summary>
    Private _measures As New TCollection(Of MetricMeasuresCategory)
    Public ReadOnly Property Measures() As TCollection(Of MetricMeasuresCategory)
        Get
            Return Me._measures
        End Get
    End Property

    Private _rangeHigh As Int64 = 99
    ''' <summary>
    ''' Upper bound for the integers drawn in GetNewData before the decimal multiplier is applied.
    ''' The 1 to 9999999 bounds here are repeated as text in GetProperties and must be changed
    ''' together.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Int64
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Int64)
            Me._rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Int64 = 10
    ''' <summary>
    ''' Lower bound, defaulting to 10 against a high of 99. GenerateNewData passes it through
    ''' Utilities.CheckMinValue together with RangeHigh before any value is drawn.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)> _
    Public Property RangeLow() As Int64
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Int64)
            Me._rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' Passed to Utilities.GetRandomLong together with the digit ranges that Utilities.SetRanges
    ''' builds from the range bounds.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property

    Dim _decimals As String = CStr(0)
    ''' <summary>
    ''' Decimal places kept as text and edited through EditorDecimals. GenerateNewData hands the raw
    ''' string to Utilities.AcquireDecimalMultipliers to get the 100 multipliers it scales drawn
    ''' values by.
    ''' </summary>
    <Browsable(True)> _
    <Editor(GetType(EditorDecimals), GetType(UITypeEditor))> _
    <TypeConverter(GetType(ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal value As String)
            Me._decimals = value
        End Set
    End Property

    Private _round As Boolean
    ''' <summary>
    ''' When set, each drawn integer goes through Utilities.RoundToHighestValue before the decimal
    ''' multiplier is applied.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Rounded", "Not Rounded")> _
    Public Property Round() As Boolean
        Get
            Return Me._round
        End Get
        Set(ByVal value As Boolean)
            Me._round = value
        End Set
    End Property

    Dim _conversionDirection As MetricConversionDirectionEnumeration = MetricConversionDirectionEnumeration.Mixed
    ''' <summary>
    ''' Under the default Mixed, GetUnitPairs picks small-to-large or large-to-small at random for
    ''' each pair. The Largest and Smallest variants are never chosen under Mixed.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Small to Large", "Small to Largest", "Large to Small", "Large to Smallest", "Mixed")> _
    Public Property ConversionDirection() As MetricConversionDirectionEnumeration
        Get
            Return Me._conversionDirection
        End Get
        Set(ByVal value As MetricConversionDirectionEnumeration)
            Me._conversionDirection = value
        End Set
    End Property

    Private _literFormat As MetricLiterFormatEnumeration = MetricLiterFormatEnumeration.Uppercase
    ''' <summary>
    ''' Has no effect until generation, when ChangeLitreFormat rewrites the capacity unit symbols
    ''' from this value at the start of ExerciseSetGenerate.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Lowercase", "Uppercase")> _
    Public Property LiterFormat() As MetricLiterFormatEnumeration
        Get
            Return _literFormat
        End Get
        Set(ByVal value As MetricLiterFormatEnumeration)
            _literFormat = value
        End Set
    End Property
#End Region

#Region "Properties Explorer"
    ''' <summary>
    ''' Adds this set's rows between GetInitialProperties and GetFinalProperties. Each row binds by
    ''' a property name string such as "RangeHigh", so renaming a property means changing that
    ''' string too. The answer-line row is tagged DocumentRefresh; every other row is tagged
    ''' ExerciseSetGenerate, which marks which kind of update a change calls for.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim enumer As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        enumer = GetInitialProperties(propGrid)

        ' "AnswerLine" is a base-class property. SetAnswerLines reads it to show or hide the
        ' lines.
        p = propGrid.AppendProperty(enumer, PropDataType.Boolean, "Answer Lines", Me, "AnswerLine", String.Empty)
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook
        p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        p.Property.Comment = "Determines whether an answer line is provided for each exercise."

        p = propGrid.AppendProperty(enumer, PropDataType.Strings, "Units of Measure", Me, "SelectMeasures", String.Empty)
        p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Selects the active metric units."

        ' Formatted with the current culture, giving for example "1 to 9,999,999" under en-US
        ' group separators. The numbers mirror the PropertyValidatorMinMax bounds on RangeHigh and
        ' RangeLow.
        Dim strValidValues As String = 1.ToString("N0", CultureInfo.CurrentCulture) _
            & " to " & 9999999.ToString("N0", CultureInfo.CurrentCulture)

        p = propGrid.AppendProperty(enumer, PropDataType.Int64, "Range High", Me, "RangeHigh", String.Empty)
        p.Property.Comment = "Sets the high end of the value range. Valid values: " & strValidValues
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumer, PropDataType.Int64, "Range Low", Me, "RangeLow", String.Empty)
        p.Property.Comment = "Sets the low end of the value range. Valid values: " & strValidValues
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumer, PropDataType.ListIndex, "Distribution", Me, "Distribution", String.Empty)
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row tall enough for one radio button per displayed value. For example, Normal
        ' and Balanced give a multiplier of 2.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length()
        p.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumer, PropDataType.EditBox, "Decimals", Me, "Decimals", String.Empty)
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the number of decimal places in each number."

        p = propGrid.AppendProperty(enumer, PropDataType.Boolean, "Round", Me, "Round", String.Empty)
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook
        p.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumer, PropDataType.ListIndex, "Conversion Direction", Me, "ConversionDirection", String.Empty)
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' Five displayed values, so this row is five lines tall.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length()
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the direction of the conversion."

        p = propGrid.AppendProperty(enumer, PropDataType.ListIndex, "Liter Symbol Format", Me, "LiterFormat", String.Empty)
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' Two displayed values (Lowercase, Uppercase), so the row is two lines tall.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length()
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the case of the symbol for liter."

        ' Must come after all rows of this class so the base's closing rows follow them.
        GetFinalProperties(propGrid)
    End Sub
#End Region

    ''' <summary>
    ''' Sets the identity and defaults of a new set, then builds the unit catalogue. The catalogue
    ''' exists before any generation, reading or selector dialog uses it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ElementName = "MetricMeasure"
        Me.Name = "Metric Weights and Measures"
        Me.Instructions.Text = "Convert the given measures to new units."
        ' The answer bank is enabled because EditItem updates entries in it by exercise index.
        Me.HasAnswerBank = True
        Me.OkToPrintForLimited = True

        'initialize
        LoadMeasures()
    End Sub

    ''' <summary>
    ''' Builds the fixed catalogue in the order Length, Mass, Capacity, with units in ascending
    ''' size. Level equals the unit's power of ten relative to its category's milli unit: km is 10^6
    ''' mm and t is 10^9 mg, which is why tonne jumps from 6 to 9. Only Length, millimetre and
    ''' centimetre start checked, so a fresh set converts only between mm and cm.
    ''' </summary>
    Private Sub LoadMeasures()
        'length
        Dim catLength As New MetricMeasuresCategory
        ' The category name must equal the MetricCategoryEnumeration member name, because
        ' GetSelectedUnits matches on categoryName.ToString.
        catLength.Name = "Length"
        catLength.Checked = True

        Dim unitMillimetre As New MetricMeasuresUnit
        unitMillimetre.Name = "mm (millimetre)"
        unitMillimetre.Abbreviation = "mm"
        unitMillimetre.Checked = True
        unitMillimetre.Level = 0
        catLength.Units.Add(unitMillimetre)

        Dim unitCentimetre As New MetricMeasuresUnit
        unitCentimetre.Name = "cm (centimetre)"
        unitCentimetre.Abbreviation = "cm"
        unitCentimetre.Checked = True
        unitCentimetre.Level = 1
        catLength.Units.Add(unitCentimetre)

        Dim unitDecimetre As New MetricMeasuresUnit
        unitDecimetre.Name = "dm (decimetre)"
        unitDecimetre.Abbreviation = "dm"
        unitDecimetre.Level = 2
        catLength.Units.Add(unitDecimetre)

        Dim unitMetre As New MetricMeasuresUnit
        unitMetre.Name = "m (metre)"
        unitMetre.Abbreviation = "m"
        unitMetre.Level = 3
        catLength.Units.Add(unitMetre)

        Dim unitDecametre As New MetricMeasuresUnit
        unitDecametre.Name = "dam (decametre)"
        unitDecametre.Abbreviation = "dam"
        unitDecametre.Level = 4
        catLength.Units.Add(unitDecametre)

        Dim unitHectometre As New MetricMeasuresUnit
        unitHectometre.Name = "hm (hectometre)"
        unitHectometre.Abbreviation = "hm"
        unitHectometre.Level = 5
        catLength.Units.Add(unitHectometre)

        Dim unitKilometre As New MetricMeasuresUnit
        unitKilometre.Name = "km (kilometre)"
        unitKilometre.Abbreviation = "km"
        unitKilometre.Level = 6
        catLength.Units.Add(unitKilometre)
        Me.Measures.Add(catLength)

        'mass
        Dim catMass As New MetricMeasuresCategory
        catMass.Name = "Mass"

        Dim unitMilligram As New MetricMeasuresUnit
        unitMilligram.Name = "mg (milligram)"
        unitMilligram.Abbreviation = "mg"
        unitMilligram.Level = 0
        catMass.Units.Add(unitMilligram)

        Dim unitCentigram As New MetricMeasuresUnit
        unitCentigram.Name = "cg (centigram)"
        unitCentigram.Abbreviation = "cg"
        unitCentigram.Level = 1
        catMass.Units.Add(unitCentigram)

        Dim unitDecigram As New MetricMeasuresUnit
        unitDecigram.Name = "dg (decigram)"
        unitDecigram.Abbreviation = "dg"
        unitDecigram.Level = 2
        catMass.Units.Add(unitDecigram)

        Dim unitGram As New MetricMeasuresUnit
        unitGram.Name = "g (gram)"
        unitGram.Abbreviation = "g"
        unitGram.Level = 3
        catMass.Units.Add(unitGram)

        Dim unitDecagram As New MetricMeasuresUnit
        unitDecagram.Name = "dag (decagram)"
        unitDecagram.Abbreviation = "dag"
        unitDecagram.Level = 4
        catMass.Units.Add(unitDecagram)

        Dim unitHectogram As New MetricMeasuresUnit
        unitHectogram.Name = "hg (hectogram)"
        unitHectogram.Abbreviation = "hg"
        unitHectogram.Level = 5
        catMass.Units.Add(unitHectogram)

        Dim unitKilogram As New MetricMeasuresUnit
        unitKilogram.Name = "kg (kilogram)"
        unitKilogram.Abbreviation = "kg"
        unitKilogram.Level = 6
        catMass.Units.Add(unitKilogram)

        Dim unitTonne As New MetricMeasuresUnit
        unitTonne.Name = "t (tonne)"
        unitTonne.Abbreviation = "t"
        ' Level 9, not 7: the tonne is a thousand kilograms, three powers of ten above the
        ' kilogram's level 6.
        unitTonne.Level = 9
        catMass.Units.Add(unitTonne)

        Me.Measures.Add(catMass)

        'capacity
        Dim catCapacity As New MetricMeasuresCategory
        ' Capacity must stay the third category with its seven units in this order.
        ' ChangeLitreFormat addresses it as Measures(2) and Units(0) to Units(6).
        catCapacity.Name = "Capacity"

        Dim unitMillilitre As New MetricMeasuresUnit
        unitMillilitre.Name = "mL (millilitre)"
        unitMillilitre.Abbreviation = "mL"
        unitMillilitre.Level = 0
        catCapacity.Units.Add(unitMillilitre)

        Dim unitCentilitre As New MetricMeasuresUnit
        unitCentilitre.Name = "cL (centilitre)"
        unitCentilitre.Abbreviation = "cL"
        unitCentilitre.Level = 1
        catCapacity.Units.Add(unitCentilitre)

        Dim unitDecilitre As New MetricMeasuresUnit
        unitDecilitre.Name = "dL (decilitre)"
        unitDecilitre.Abbreviation = "dL"
        unitDecilitre.Level = 2
        catCapacity.Units.Add(unitDecilitre)

        Dim unitLitre As New MetricMeasuresUnit
        unitLitre.Name = "L (litre)"
        unitLitre.Abbreviation = "L"
        unitLitre.Level = 3
        catCapacity.Units.Add(unitLitre)

        Dim unitDecalitre As New MetricMeasuresUnit
        unitDecalitre.Name = "daL (decalitre)"
        unitDecalitre.Abbreviation = "daL"
        unitDecalitre.Level = 4
        catCapacity.Units.Add(unitDecalitre)

        Dim unitHectolitre As New MetricMeasuresUnit
        unitHectolitre.Name = "hL (hectolitre)"
        unitHectolitre.Abbreviation = "hL"
        unitHectolitre.Level = 5
        catCapacity.Units.Add(unitHectolitre)

        Dim unitKilolitre As New MetricMeasuresUnit
        unitKilolitre.Name = "kL (kilolitre)"
        unitKilolitre.Abbreviation = "kL"
        unitKilolitre.Level = 6
        catCapacity.Units.Add(unitKilolitre)

        Me.Measures.Add(catCapacity)
    End Sub

    ''' <summary>
    ''' Runs the regeneration pipeline in order. The litre symbols are rewritten first, because
    ''' GetSelectedUnits copies abbreviations into the unit pairs and later symbol changes would not
    ''' reach the drawn data. Solutions are calculated on the value sets before CreateExercises
    ''' wraps them. CreateStructure then runs on the new items, and the base call comes last, once
    ''' the exercises exist.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        'change litres
        ChangeLitreFormat()

        'generate data
        GenerateNewData()

        'set exercise solutions
        SetSolutions()

        'create exercises
        CreateExercises()

        'create structure of exercises
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Used after a document is loaded. ReadElement has already filled ValueSets, so no data is
    ''' drawn and no solutions are recalculated; the values are only formatted. Exercises are then
    ''' rebuilt and laid out before the base setup receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetFormattedValues()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, and the layout pass follows it so exercise sizes are measured
    ''' with the current appearance settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        'refresh structure
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises value sets. Each draw takes an integer in the range, optionally
    ''' rounds it, scales it by a randomly chosen multiplier from Decimals and picks a random pair
    ''' from the pool built by GetUnitPairs. A draw that repeats an earlier set's value, original
    ''' unit and converted unit is retried. If the attempt at ctr = 1000 (the 1001st) is still a
    ''' duplicate, it is accepted and counted in DuplicateCount. Exactly one set is therefore added
    ''' per exercise, which keeps ValueSets(itm) valid for every itm below i.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim multipliers() As Decimal
        multipliers = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)

        Dim value As Int64 = Me.RangeLow
        Dim checkValue As Decimal
        Dim digitRanges As TCollection(Of DigitRange)
        ' The pool is built once per generation, so every exercise samples from the same pairs.
        Dim pairs As TCollection(Of MetricUnitPair) = GetUnitPairs()
        value = Utilities.CheckMinValue(value, Me.RangeHigh)
        digitRanges = Utilities.SetRanges(value, Me.RangeHigh)

        Dim duplicatesFound As Boolean
        ValueSets.Clear()
        ' Reset with ValueSets so the count reflects only this generation.
        DuplicateCount = 0

        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim ctr As Integer = 0

            Do
                Dim randomInt As Int64 = Utilities.GetRandomLong(value, Me.RangeHigh, Me.Distribution, digitRanges)
                If Me.Round Then randomInt = Utilities.RoundToHighestValue(randomInt)

                ' The random integer is drawn within the range and only then scaled. With a
                ' multiplier of 0.1, for example, a draw of 57 gives 5.7, so the stored value can
                ' fall outside RangeLow to RangeHigh.
                checkValue = CDec(randomInt * multipliers(Utilities.GetRandomCounter100))
                Dim pair As MetricUnitPair
                pair = pairs(Utilities.GetRandomCounter100)

                ' For i = 0 this loop does not run, and duplicatesFound keeps its initial False,
                ' so the first set is always accepted.
                For itm As Integer = 0 To i - 1
                    ' A duplicate needs all three parts to match. For example, 12 mm to cm and 12
                    ' mm to m are different exercises, but a second 12 mm to cm is retried.
                    If checkValue = ValueSets(itm).OriginalUnit.Value _
                            And pair.OriginalUnit.Abbreviation = ValueSets(itm).OriginalUnit.Abbreviation _
                            And pair.ConvertedUnit.Abbreviation = ValueSets(itm).ConvertedUnit.Abbreviation Then
                        duplicatesFound = True
                        Exit For
                    Else
                        duplicatesFound = False
                    End If
                Next

                If Not duplicatesFound Then
                    Dim set1 As New MetricMeasureValueSet
                    set1.OriginalUnit.Value = checkValue
                    set1.OriginalUnit.Abbreviation = pair.OriginalUnit.Abbreviation
                    set1.OriginalUnit.Level = pair.OriginalUnit.Level
                    set1.ConvertedUnit.Abbreviation = pair.ConvertedUnit.Abbreviation
                    set1.ConvertedUnit.Level = pair.ConvertedUnit.Level
                    Me.ValueSets.Add(set1)
                    Exit Do

                Else
                    ' Last attempt: the duplicate is kept so the exercise count is still met. The
                    ' ctr += 1 below then reaches 1001 and ends the loop.
                    If ctr = 1000 Then
                        Dim set1 As New MetricMeasureValueSet
                        set1.OriginalUnit.Value = checkValue
                        set1.OriginalUnit.Abbreviation = pair.OriginalUnit.Abbreviation
                        set1.OriginalUnit.Level = pair.OriginalUnit.Level
                        set1.ConvertedUnit.Abbreviation = pair.ConvertedUnit.Abbreviation
                        set1.ConvertedUnit.Level = pair.ConvertedUnit.Level
                        Me.ValueSets.Add(set1)
                        DuplicateCount += 1

                    End If
                End If

                ctr += 1
            Loop While ctr <= 1000
        Next
        ' Flags the set to report duplicates when any were forced in.
        If DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Builds the pool of unit pairs that GenerateNewData samples from. With no unit selected in
    ''' any category, it returns 100 empty pairs from GetEmptyUnitPair. Otherwise each pass picks a
    ''' direction and a random category. A pass that lands on a category with no selected units adds
    ''' nothing and is tried again, so each selected category is equally likely per pair. For
    ''' example, with only Length and Mass selected, each supplies about half the pool. Passes are
    ''' also counted, and the loop stops after 10000 of them.
    ''' </summary>
    Private Function GetUnitPairs() As TCollection(Of MetricUnitPair)
        Dim capacityUnits As TCollection(Of MetricMeasuresUnit)
        Dim count As Integer
        Dim conv As Integer
        Dim lengthUnits, massUnits As TCollection(Of MetricMeasuresUnit)
        Dim attempts As Integer
        Dim pair As MetricUnitPair
        Dim r As New TCollection(Of MetricUnitPair)

        lengthUnits = Nothing
        massUnits = Nothing
        capacityUnits = Nothing
        lengthUnits = GetSelectedUnits(MetricCategoryEnumeration.Length)
        massUnits = GetSelectedUnits(MetricCategoryEnumeration.Mass)
        capacityUnits = GetSelectedUnits(MetricCategoryEnumeration.Capacity)

        ' Empty case: count runs from 0 to 99, giving exactly 100 pairs.
        If lengthUnits.Count = 0 And massUnits.Count = 0 And capacityUnits.Count = 0 Then
            count = 0
            Do
                pair = New MetricUnitPair
                pair = GetEmptyUnitPair()
                r.Add(pair)
                count += 1
            Loop While count <= 99
            Return r
        Else
            Do While count < 100
                ' Maps the setting to the codes GetUnitPair expects: 0 converts to a random larger
                ' unit, 1 to the largest, 2 to a random smaller unit and 3 to the smallest. It is
                ' chosen on every pass, so under Mixed each pair gets its own direction.
                Select Case Me.ConversionDirection
                    Case MetricConversionDirectionEnumeration.SmallToLarge
                        conv = 0
                    Case MetricConversionDirectionEnumeration.SmallToLargest
                        conv = 1
                    Case MetricConversionDirectionEnumeration.LargeToSmall
                        conv = 2
                    Case MetricConversionDirectionEnumeration.LargeToSmallest
                        conv = 3
                    Case MetricConversionDirectionEnumeration.Mixed
                        If MyRandom.Next(2) = 0 Then
                            conv = 0
                        Else
                            conv = 2
                        End If
                End Select

                pair = New MetricUnitPair
                ' Next(3) returns 0, 1 or 2, selecting Length, Mass or Capacity.
                Select Case MyRandom.Next(3)
                    Case 0
                        'length
                        If lengthUnits IsNot Nothing AndAlso lengthUnits.Count > 0 Then
                            pair = New MetricUnitPair
                            pair = GetUnitPair(conv, lengthUnits)
                            r.Add(pair)
                            count += 1
                        End If

                    Case 1
                        'mass
                        If massUnits IsNot Nothing AndAlso massUnits.Count > 0 Then
                            pair = New MetricUnitPair
                            pair = GetUnitPair(conv, massUnits)
                            r.Add(pair)
                            count += 1
                        End If

                    Case 2
                        'capacity
                        If capacityUnits IsNot Nothing AndAlso capacityUnits.Count > 0 Then
                            pair = New MetricUnitPair
                            pair = GetUnitPair(conv, capacityUnits)
                            r.Add(pair)
                            count += 1
                        End If
                End Select

                attempts += 1
                If attempts = 10000 Then
                    Exit Do
                End If
            Loop
            Return r
        End If
    End Function

    ''' <summary>
    ''' Returns copies, holding only Abbreviation and Level, of the checked units of the named
    ''' category if that category is checked. The copies keep catalogue order, which is ascending
    ''' size, and GetUnitPair depends on that order. An unchecked category, or a name with no
    ''' matching category, gives an empty collection.
    ''' </summary>
    Private Function GetSelectedUnits(ByVal categoryName As MetricCategoryEnumeration) As TCollection(Of MetricMeasuresUnit)
        Dim r As New TCollection(Of MetricMeasuresUnit)
        Dim u As MetricMeasuresUnit
        For Each c As MetricMeasuresCategory In Me.Measures
            If c.Name = categoryName.ToString AndAlso c.Checked Then
                For Each v As MetricMeasuresUnit In c.Units
                    If v.Checked Then
                        u = New MetricMeasuresUnit
                        u.Abbreviation = v.Abbreviation
                        u.Level = v.Level
                        r.Add(u)
                    End If
                Next
            End If
        Next

        Return r
    End Function

    ''' <summary>
    ''' Picks the original and converted units from units, which arrives in ascending size.
    ''' Directions 0 and 1 convert to a larger unit, 2 and 3 to a smaller one. With one unit, both
    ''' sides are that unit. With two, the pair is fixed: smaller to larger for 0 and 1, larger to
    ''' smaller for 2 and 3. With three or more, a lower and a higher index are drawn, so the two
    ''' units always differ.
    ''' </summary>
    Private Function GetUnitPair(ByVal direction As Integer, ByVal units As TCollection(Of MetricMeasuresUnit)) As MetricUnitPair
        Dim r As New MetricUnitPair
        Dim max As Integer
        Dim min As Integer
        Select Case direction
            Case 0
                Select Case units.Count()
                    Case 1
                        r.OriginalUnit.Abbreviation = units(0).Abbreviation
                        r.OriginalUnit.Level = units(0).Level
                        r.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        r.ConvertedUnit.Level = units(0).Level
                    Case 2
                        r.OriginalUnit.Abbreviation = units(0).Abbreviation
                        r.OriginalUnit.Level = units(0).Level
                        r.ConvertedUnit.Abbreviation = units(1).Abbreviation
                        r.ConvertedUnit.Level = units(1).Level
                    Case Else
                        'choose location for original unit
                        min = MyRandom.Next(units.Count - 1)
                        r.OriginalUnit.Abbreviation = units(min).Abbreviation
                        r.OriginalUnit.Level = units(min).Level
                        'choose location for next greater unit
                        max = MyRandom.Next(min + 1, units.Count)
                        r.ConvertedUnit.Abbreviation = units(max).Abbreviation
                        r.ConvertedUnit.Level = units(max).Level
                End Select
            Case 1
                Select Case units.Count()
                    Case 1
                        r.OriginalUnit.Abbreviation = units(0).Abbreviation
                        r.OriginalUnit.Level = units(0).Level
                        r.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        r.ConvertedUnit.Level = units(0).Level
                    Case 2
                        r.OriginalUnit.Abbreviation = units(0).Abbreviation
                        r.OriginalUnit.Level = units(0).Level
                        r.ConvertedUnit.Abbreviation = units(1).Abbreviation
                        r.ConvertedUnit.Level = units(1).Level
                    Case Else
                        'choose location for original unit
                        min = MyRandom.Next(units.Count - 1)
                        r.OriginalUnit.Abbreviation = units(min).Abbreviation
                        r.OriginalUnit.Level = units(min).Level
                        'choose location for largest unit
                        max = units.Count - 1
                        r.ConvertedUnit.Abbreviation = units(max).Abbreviation
                        r.ConvertedUnit.Level = units(max).Level
                End Select
            Case 2
                Select Case units.Count
                    Case 1
                        r.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        r.ConvertedUnit.Level = units(0).Level
                        r.OriginalUnit.Abbreviation = units(0).Abbreviation
                        r.OriginalUnit.Level = units(0).Level
                    Case 2
                        r.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        r.ConvertedUnit.Level = units(0).Level
                        r.OriginalUnit.Abbreviation = units(1).Abbreviation
                        r.OriginalUnit.Level = units(1).Level
                    Case Else
                        'choose location for converted unit
                        min = MyRandom.Next(units.Count - 1)
                        r.ConvertedUnit.Abbreviation = units(min).Abbreviation
                        r.ConvertedUnit.Level = units(min).Level
                        'choose location for next greater unit
                        max = MyRandom.Next(min + 1, units.Count)
                        r.OriginalUnit.Abbreviation = units(max).Abbreviation
                        r.OriginalUnit.Level = units(max).Level
                End Select

            Case 3
                Select Case units.Count
                    Case 1
                        r.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        r.ConvertedUnit.Level = units(0).Level
                        r.OriginalUnit.Abbreviation = units(0).Abbreviation
                        r.OriginalUnit.Level = units(0).Level
                    Case 2
                        r.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        r.ConvertedUnit.Level = units(0).Level
                        r.OriginalUnit.Abbreviation = units(1).Abbreviation
                        r.OriginalUnit.Level = units(1).Level
                    Case Else
                        'choose location for smallest unit
                        min = 0
                        r.ConvertedUnit.Abbreviation = units(min).Abbreviation
                        r.ConvertedUnit.Level = units(min).Level
                        'choose location for next greater unit
                        max = MyRandom.Next(min + 1, units.Count)
                        r.OriginalUnit.Abbreviation = units(max).Abbreviation
                        r.OriginalUnit.Level = units(max).Level

                End Select
        End Select
        Return r
    End Function

    ''' <summary>
    ''' Pair with blank symbols and level 1 on both sides. Used to fill the pool when no unit is
    ''' selected.
    ''' </summary>
    Private Shared Function GetEmptyUnitPair() As MetricUnitPair
        Dim r As New MetricUnitPair
        r.OriginalUnit.Abbreviation = String.Empty
        r.OriginalUnit.Level = 1
        r.ConvertedUnit.Abbreviation = String.Empty
        r.ConvertedUnit.Level = 1

        Return r
    End Function

    ''' <summary>
    ''' Computes each set's answer. It must run after GenerateNewData and before CreateExercises, so
    ''' the exercises wrap sets that already hold their solutions.
    ''' </summary>
    Private Sub SetSolutions()
        For Each item As MetricMeasureValueSet In Me.ValueSets
            item.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Used after loading in place of SetSolutions: the stored sets are formatted for display
    ''' without being recalculated.
    ''' </summary>
    Private Sub SetFormattedValues()
        For Each item As MetricMeasureValueSet In Me.ValueSets
            item.FormatValues()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set. ExerciseIndex records the set's
    ''' position, and EditItem uses it to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()

        For i As Integer = 0 To Me.ValueSets.Count - 1
            Dim exercise As New MetricMeasureExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Builds each exercise's layout elements. SetupAfterOpen and ExerciseSetGenerate call it after
    ''' CreateExercises.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exercise As Exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies fonts and colours, then answer lines, and only then measures, so the measured sizes
    ''' include both. The widest OuterWidth becomes every exercise's MaxWidth; outer widths of 120,
    ''' 150 and 135, for example, all get 150. Each item is cast to MetricMeasureExercise, and
    ''' CreateExercises adds only that type.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As MetricMeasureExercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        SetAnswerLines()

        ' Starts at 0, so with no items no widths are set.
        Dim width As Integer
        For Each exercise As MetricMeasureExercise In Me.Items
            exercise.CalculateDimensions()
        Next

        For Each exercise As MetricMeasureExercise In Me.Items
            If width < exercise.OuterWidth Then
                width = exercise.OuterWidth
            End If
        Next

        For Each exercise As MetricMeasureExercise In Me.Items
            exercise.MaxWidth = width
        Next
    End Sub

    ''' <summary>
    ''' Gives every exercise the widest answer label width and the same visibility from AnswerLine.
    ''' For example, label widths 40 and 55 both become 55, so the answer lines start at one
    ''' position.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim answerLabelWidth As Integer
        Dim showAnswerLine As Boolean = Me.AnswerLine

        Dim maxAnswerLabelWidth As Integer
        For Each e As Exercise In Me.Items
            answerLabelWidth = e.AcquireAnswerLabelWidth
            If answerLabelWidth > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = answerLabelWidth
            End If
        Next

        Dim exercise As Exercise
        For Each e As Exercise In Me.Items
            exercise = e
            exercise.AnswerLineWidth = maxAnswerLabelWidth
            exercise.SetAnswerLineVisibility(showAnswerLine)
        Next
    End Sub

    ''' <summary>
    ''' Measures(2) is Capacity, and Units(0) to Units(6) are milli to kilo in LoadMeasures order.
    ''' Both symbol and display name are rewritten in the catalogue itself. Both branches write
    ''' every unit, so repeated calls give the same result.
    ''' </summary>
    Private Sub ChangeLitreFormat()
        Dim c As MetricMeasuresCategory = Me.Measures(2)
        If Me.LiterFormat = MetricLiterFormatEnumeration.Lowercase Then
            c.Units(0).Abbreviation = "ml"
            c.Units(0).Name = "ml (millilitre)"
            c.Units(1).Abbreviation = "cl"
            c.Units(1).Name = "cl (centilitre)"
            c.Units(2).Abbreviation = "dl"
            c.Units(2).Name = "dl (decilitre)"
            c.Units(3).Abbreviation = "l"
            c.Units(3).Name = "l (litre)"
            c.Units(4).Abbreviation = "dal"
            c.Units(4).Name = "dal (decalitre)"
            c.Units(5).Abbreviation = "hl"
            c.Units(5).Name = "hl (hectolitre)"
            c.Units(6).Abbreviation = "kl"
            c.Units(6).Name = "kl (kilolitre)"
        Else
            c.Units(0).Abbreviation = "mL"
            c.Units(0).Name = "mL (millilitre)"
            c.Units(1).Abbreviation = "cL"
            c.Units(1).Name = "cL (centilitre)"
            c.Units(2).Abbreviation = "dL"
            c.Units(2).Name = "dL (decilitre)"
            c.Units(3).Abbreviation = "L"
            c.Units(3).Name = "L (litre)"
            c.Units(4).Abbreviation = "daL"
            c.Units(4).Name = "daL (decalitre)"
            c.Units(5).Abbreviation = "hL"
            c.Units(5).Name = "hL (hectolitre)"
            c.Units(6).Abbreviation = "kL"
            c.Units(6).Name = "kL (kilolitre)"
        End If

    End Sub

#Region "Randomize Items"
    ''' <summary>
    ''' Reorders value sets and exercises with one scrambled index list, so slot i of both comes
    ''' from the same source position and the pairing survives. Clones are taken before the
    ''' collections are cleared, because the indices read from the originals.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim sorted As New TCollection(Of MetricMeasureValueSet)
        Dim itemsSorted As New ItemCollection
        Dim indices As TCollection(Of Integer)
        indices = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            sorted.Add(CType(ValueSets(indices(i)).Clone, MetricMeasureValueSet))
            itemsSorted.Add(CType(Items(indices(i)).Clone, Exercise))
        Next

        ' Cleared only after both sorted copies are complete.
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As MetricMeasureValueSet In sorted
            ValueSets.Add(CType(valueSet.Clone, MetricMeasureValueSet))
        Next

        For Each exercise As Exercise In itemsSorted
            Items.Add(CType(exercise.Clone, Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            CType(Items(Items.Count - 1), MetricMeasureExercise).ValueSet = ValueSets(Items.Count - 1)
        Next
    End Sub
#End Region

#Region "Xml"
    ''' <summary>
    ''' Writes this set as one element: General-category properties, then the base properties, then
    ''' the Measures catalogue and the ValueSets. ReadElement finds Measures and ValueSets by name
    ''' but reads categories by position, so they must be written in catalogue order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(ElementName, "http://www.worksheet-publisher.example")

        'write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write properties from base class
        writer = MyBase.WriteElement(writer)

        'write measures
        writer.WriteStartElement("Measures", "http://www.worksheet-publisher.example")
        For Each category As MetricMeasuresCategory In Me.Measures
            writer = category.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'write valuesets
        writer.WriteStartElement("ValueSets", "http://www.worksheet-publisher.example")
        For Each valueSet As MetricMeasureValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Like WriteElement, but without the value sets and without opening an element of its own, so
    ''' only the settings and unit selection are saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write properties from base class
        writer = MyBase.WriteOptions(writer)

        'write measures
        writer.WriteStartElement("Measures", "http://www.worksheet-publisher.example")
        For Each category As MetricMeasuresCategory In Me.Measures
            writer = category.WriteXml(writer)
        Next
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' A null iterator leaves the set unchanged. Categories are read by position: the k-th child
    ''' element of Measures goes into the k-th entry of the catalogue built by LoadMeasures. Each
    ''' child element of ValueSets becomes a new value set, read from its own child elements and
    ''' appended.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        'read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'read properties from base class
        MyBase.ReadElement(iterator)

        'read measures
        Dim mIterator As XPathNodeIterator
        ' SelectDescendants with matchSelf True also matches the current node. MoveNext moves onto
        ' the first match before its children are taken.
        mIterator = iterator.Current.SelectDescendants("Measures", "http://www.worksheet-publisher.example", True)
        mIterator.MoveNext()
        mIterator = mIterator.Current.SelectChildren(XPathNodeType.Element)
        ' When Measures has no child elements, the catalogue keeps the defaults from LoadMeasures.
        If mIterator.Count > 0 Then
            For Each c As MetricMeasuresCategory In Me.Measures
                mIterator.MoveNext()
                c.ReadMeasuresXml(mIterator)
            Next
        End If

        'read valueSets
        Dim vsIterator As XPathNodeIterator
        vsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheet-publisher.example", True)
        vsIterator.MoveNext()
        vsIterator = vsIterator.Current.SelectChildren(XPathNodeType.Element)
        If vsIterator.Count > 0 Then
            Dim set1 As MetricMeasureValueSet
            Dim set1Iterator As XPathNodeIterator
            While vsIterator.MoveNext()
                set1 = New MetricMeasureValueSet
                set1Iterator = vsIterator.Current.SelectChildren(XPathNodeType.Element)
                set1.ReadXml(set1Iterator)
                Me.ValueSets.Add(set1)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Reads the options written by WriteOptions: properties, base options and the unit catalogue,
    ''' by the same positional rule as ReadElement.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        'read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'read properties from base class
        MyBase.ReadOptions(iterator)

        'read measures
        Dim mIterator As XPathNodeIterator
        mIterator = iterator.Current.SelectDescendants("Measures", "http://www.worksheet-publisher.example", True)
        mIterator.MoveNext()
        mIterator = mIterator.Current.SelectChildren(XPathNodeType.Element)
        If mIterator.Count > 0 Then
            For Each c As MetricMeasuresCategory In Me.Measures
                mIterator.MoveNext()
                c.ReadMeasuresXml(mIterator)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns False, the Boolean default, for a null item, a non-exercise item, a different
    ''' exercise type or a cancelled edit. After a confirmed edit, the answer bank entry at the
    ''' exercise's index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Exit Function
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

        Dim exercise As MetricMeasureExercise = TryCast(item, MetricMeasureExercise)
        If exercise Is Nothing Then Exit Function

        If exercise.Edit Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
            Return True
        End If
    End Function

    Public Overrides Function EditElement1() As Boolean
        ' The selector is built from the current catalogue. On OK its tree is copied back by
        ' position: top node i goes to Measures(i), and child node j to Units(j). The set is then
        ' regenerated so the new selection takes effect. A cancelled dialog changes nothing and
        ' returns False.
        Using f As New MetricMeasuresSelector(Me.Measures)
        Dim ctr As DialogResult
        Dim i, j As Integer
        ctr = f.ShowDialog
        If ctr = DialogResult.OK Then
            For i = 0 To f.TreeView1.Nodes.Count - 1
                Dim nCategory As System.Windows.Forms.TreeNode
                nCategory = f.TreeView1.Nodes(i)
                Me.Measures(i).Checked = nCategory.Checked
                Me.Measures(i).IsExpanded = nCategory.IsExpanded
                For j = 0 To nCategory.Nodes.Count - 1
                    Dim nUnit As System.Windows.Forms.TreeNode
                    nUnit = nCategory.Nodes(j)
                    Me.Measures(i).Units(j).Checked = nUnit.Checked
                Next
            Next
            ExerciseSetGenerate()
            Return True
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim r As MetricMeasure = CType(MyBase.MemberwiseClone, MetricMeasure)
        ' The memberwise copy would share the value set and measures collections with this
        ' instance. They are replaced before the base class completes the copy.
        r._valueSets = CType(Me.ValueSets.Clone, TCollection(Of MetricMeasureValueSet))
        r._measures = CType(Me.Measures.Clone, TCollection(Of MetricMeasuresCategory))
        ' The base Clone receives the partly copied instance and finishes copying the base-class
        ' state into it.
        r = CType(MyBase.Clone(r), MetricMeasure)

        Return r
    End Function
End Class
