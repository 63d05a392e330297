' Builds and maintains a set of conversion exercises over weight, liquid and dry volume, length
' and cooking units, exposes its settings to a property grid and saves them as XML. The
' constructor seeds a fixed list of categories and units. GetUnitPairs draws 100 random pairs from
' the checked units, and GenerateNewData combines those pairs with random values into ValueSets,
' one per exercise, retrying to avoid repeats. SetSolutions, CreateExercises and CreateStructure
' then turn each value set into the exercise at the same index in Items, and RefreshStructure
' formats the exercises and gives them a common width. Measures is read back by position, so its
' order must match the order in which it was written.
Imports System

Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Exercise set whose data lives in ValueSets, with one entry per exercise; Items holds the
''' matching exercises at the same indexes, and Measures records which units the user selected.
''' </summary>
Public Class USMeasure
	Inherits ExerciseSet
	''' <summary>
	''' Generated or loaded conversion data. CreateExercises builds one exercise per entry, in
	''' order.
	''' </summary>
	Private _valueSets As New TCollection(Of USMeasureValueSet)
	Private _selectMeasures As String = String.Empty
	''' <summary>
	''' Category tree filled by LoadMeasures. Several methods find entries by position: ReadElement,
	''' ReadOptions and EditElement1 all rely on this order, so categories and units must not be
	''' reordered.
	''' </summary>
	Private _measures As New TCollection(Of MeasuresCategory)
	''' <summary>
	''' Default range 10 to 99. GenerateNewData passes RangeLow through Utilities.CheckMinValue
	''' against RangeHigh before drawing values.
	''' </summary>
	Private _rangeHigh As Long = 99
	Private _rangeLow As Long = 10
	Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
	Private _decimals As String = 0
	''' <summary>
	''' Created with New, so both enum fields start at the zero value of their enumeration type.
	''' </summary>
	Private _conversionDirection As New USMeasureConversionDirectionEnumeration
	Private _remainderOptions As New USMeasureRemaindersEnumeration

	''' <summary>
	''' Read-only property, but the collection itself is mutable. GenerateNewData, ReadElement and
	''' Shuffle all change its contents in place.
	''' </summary>
	Public ReadOnly Property ValueSets As TCollection(Of USMeasureValueSet)
		Get
			Return _valueSets
		End Get
	End Property


	<TypeConverter(GetType(ConverterGeneric))> _
	Public Property SelectMeasures() As String
		Get
			Return _selectMeasures
		End Get
		Set(ByVal value As String)
			value = String.Empty
			_selectMeasures = value
		End Set
	End Property

	''' <summary>
	''' Read-only reference to the category tree. Callers change the Checked and IsExpanded flags on
	''' its items rather than replacing the collection.
	''' </summary>
	Public ReadOnly Property Measures() As TCollection(Of MeasuresCategory)
		Get
			Return _measures
		End Get
	End Property


	''' <summary>
	''' The validator bounds, 1 to 9,999,999, are the same bounds that GetProperties formats into
	''' the grid comment. Both places must change together.
	''' </summary>
	<[Browsable](True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)> _
	Public Property RangeHigh() As Long
		Get
			Return _rangeHigh
		End Get
		Set(ByVal value As Long)
			_rangeHigh = value
		End Set
	End Property

	<[Browsable](True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)> _
	Public Property RangeLow() As Long
		Get
			Return _rangeLow
		End Get
		Set(ByVal value As Long)
			_rangeLow = value
		End Set
	End Property

	<[Browsable](True), PropertyValueDisplayedAs("Normal", "Balanced")> _
	Public Property Distribution() As DistributionEnumeration
		Get
			Return _distribution
		End Get
		Set(ByVal value As DistributionEnumeration)
			_distribution = value
		End Set
	End Property

	<[Browsable](True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
	Public Property Decimals() As String
		Get
			Return _decimals
		End Get
		Set(ByVal value As String)
			_decimals = value
		End Set
	End Property


	<[Browsable](True), PropertyValueDisplayedAs("Small to Large", "Large to Small", "Mixed")> _
	Public Property ConversionDirection() As USMeasureConversionDirectionEnumeration
		Get
			Return _conversionDirection
		End Get
		Set(ByVal value As USMeasureConversionDirectionEnumeration)
			_conversionDirection = value
		End Set
	End Property

	<[Browsable](True), PropertyValueDisplayedAs("Remainders", "No Remainders", "Decimal Remainders")> _
	Public Property RemainderOptions() As USMeasureRemaindersEnumeration
		Get
			Return _remainderOptions
		End Get
		Set(ByVal value As USMeasureRemaindersEnumeration)
			_remainderOptions = value
		End Set
	End Property


	''' <summary>
	''' Fills the property grid. Base-class properties come first, then the properties of this set,
	''' then the base-class trailing properties. Every entry except Answer Lines is tagged
	''' ExerciseSetGenerate.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim enumerator As PropertyEnumerator = Nothing
		Dim propEnumerator As PropertyEnumerator = Nothing

		' AppendProperty uses this returned enumerator as the parent for every entry that follows.
		enumerator = Me.GetInitialProperties(propGrid)

		' The last argument of AppendProperty names the property by reflection, so it must match
		' the property name exactly.
		propEnumerator = propGrid.AppendProperty(enumerator, 2, "Answer Lines", Me, "AnswerLine", "")
		propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnumerator.Property.Value.Look = New PropertyCheckboxLook
		propEnumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		propEnumerator.Property.Comment = "Determines whether an answer line is provided for each exercise."


		' Shown with an edit button. EditElement1 handles the actual selection through a dialog;
		' the string value itself is not used to choose units.
		propEnumerator = propGrid.AppendProperty(enumerator, 12, "Units of Measure", Me, "SelectMeasures", "")
		propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnumerator.Property.Comment = "Selects the active units of measure."

		' Formatted with the current culture. In en-US this gives "1 to 9,999,999", matching the
		' PropertyValidatorMinMax bounds on the two range properties.
		Dim minRange As String = 1.ToString("N0", CultureInfo.CurrentCulture)
		Dim spaceDash As String = " to "
		Dim maxRange As String = 9999999.ToString("N0", CultureInfo.CurrentCulture)
		Dim validValues As String = minRange & spaceDash & maxRange
		propEnumerator = propGrid.AppendProperty(enumerator, 1, "Range High", Me, "RangeHigh", "")
		propEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
		propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propEnumerator = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, "RangeLow", "")
		propEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
		propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propEnumerator = propGrid.AppendProperty(enumerator, 3, "Distribution", Me, "Distribution", "")
		propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		propEnumerator.Property.Value.Look = New PropertyRadioButtonLook
		' One row per displayed choice, so all radio buttons are visible. Distribution has two
		' displayed values, which gives a height of 2.
		propEnumerator.Property.HeightMultiplier = propEnumerator.Property.Value.GetDisplayedValues().Length
		propEnumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propEnumerator = propGrid.AppendProperty(enumerator, 8001, "Decimals", Me, "Decimals", "")
		propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnumerator.Property.Comment = "Sets the number of decimal places in each number."

		' Conversion Direction shows three choices, so its HeightMultiplier becomes 3.
		propEnumerator = propGrid.AppendProperty(enumerator, 3, "Conversion Direction", Me, "ConversionDirection", "")
		propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		propEnumerator.Property.Value.Look = New PropertyRadioButtonLook
		propEnumerator.Property.HeightMultiplier = propEnumerator.Property.Value.GetDisplayedValues().Length
		propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnumerator.Property.Comment = "Sets the direction of the conversion."

		propEnumerator = propGrid.AppendProperty(enumerator, 3, "Remainder Options", Me, "RemainderOptions", "")
		propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		propEnumerator.Property.Value.Look = New PropertyRadioButtonLook
		propEnumerator.Property.HeightMultiplier = propEnumerator.Property.Value.GetDisplayedValues().Length
		propEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnumerator.Property.Comment = "Sets the remainder options."

		' Must run last so the base class can append its trailing entries after those of this set.
		Me.GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' A new set starts with only the Linear category checked, and within it only in, ft and yd.
	''' The first generation therefore produces only length pairs.
	''' </summary>
	Public Sub New()
		Me.ElementName = "USMeasure"
		Me.Name = "US Weights and Measures"
		Me.Instructions.Text = "Convert the given measures to new units."
		Me.HasAnswerBank = True
		' Runs once per instance. Measures is populated only here, and ReadElement later
		' overwrites the flags on these same objects.
		LoadMeasures()
	End Sub
	''' <summary>
	''' Units in each category are added from smallest to largest. GetUnitPair treats a lower index
	''' as the smaller unit, and GetNoRemainderValue only covers pairs where the first unit comes
	''' earlier in this order.
	''' </summary>
	Private Sub LoadMeasures()
		'loadWeight
		Dim weight As New MeasuresCategory
		' The category Name string is also copied into each unit's Category field and is looked up
		' again by GetSelectedUnits. The spelling must match "Weight" there.
		weight.Name = "Weight"
		weight.Checked = False

		Dim unit As New MeasuresUnit
		unit.Name = "oz (ounce)"
		unit.Abbreviation = "oz"
		unit.Checked = False
		unit.Category = weight.Name
		weight.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "lb (pound)"
		unit.Abbreviation = "lb"
		unit.Checked = False
		unit.Category = weight.Name
		weight.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "t (ton)"
		unit.Abbreviation = "t"
		unit.Checked = False
		unit.Category = weight.Name
		weight.Units.Add(unit)

		' Each shared unit, such as pt, qt or fl oz, is a separate object in each category, so
		' checking it in one category does not check it in another.
		Measures.Add(weight)

		'loadLiquidVolume
		Dim liquidVolume = New MeasuresCategory
		liquidVolume.Name = "Liquid Volume"
		liquidVolume.Checked = False

		unit = New MeasuresUnit
		unit.Name = "fl oz (fluid ounce)"
		unit.Abbreviation = "fl oz"
		unit.Checked = False
		unit.Category = liquidVolume.Name
		liquidVolume.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "c (cup)"
		unit.Abbreviation = "c"
		unit.Checked = False
		unit.Category = liquidVolume.Name
		liquidVolume.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "pt (pint)"
		unit.Abbreviation = "pt"
		unit.Checked = False
		unit.Category = liquidVolume.Name
		liquidVolume.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "qt (quart)"
		unit.Abbreviation = "qt"
		unit.Checked = False
		unit.Category = liquidVolume.Name
		liquidVolume.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "gal (gallon)"
		unit.Abbreviation = "gal"
		unit.Checked = False
		unit.Category = liquidVolume.Name
		liquidVolume.Units.Add(unit)

		Measures.Add(liquidVolume)

		'loadDryVolume
		Dim dryVolume = New MeasuresCategory
		dryVolume.Name = "Dry Volume"
		dryVolume.Checked = False

		unit = New MeasuresUnit
		unit.Name = "pt (pint)"
		unit.Abbreviation = "pt"
		unit.Checked = False
		unit.Category = dryVolume.Name
		dryVolume.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "qt (quart)"
		unit.Abbreviation = "qt"
		unit.Checked = False
		unit.Category = dryVolume.Name
		dryVolume.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "pk (peck)"
		unit.Abbreviation = "pk"
		unit.Checked = False
		unit.Category = dryVolume.Name
		dryVolume.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "bu (bushel)"
		unit.Abbreviation = "bu"
		unit.Checked = False
		unit.Category = dryVolume.Name
		dryVolume.Units.Add(unit)

		Measures.Add(dryVolume)

		'loadLinear
		Dim linear = New MeasuresCategory
		' "Linear" is the only category checked by default, and also the only one left expanded in
		' the selector tree.
		linear.Name = "Linear"
		linear.Checked = True
		linear.IsExpanded = True

		unit = New MeasuresUnit
		unit.Name = "in (inch)"
		unit.Abbreviation = "in"
		unit.Checked = True
		unit.Category = linear.Name
		linear.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "ft (foot)"
		unit.Abbreviation = "ft"
		unit.Checked = True
		unit.Category = linear.Name
		linear.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "yd (yard)"
		unit.Abbreviation = "yd"
		unit.Checked = True
		unit.Category = linear.Name
		linear.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "rd (rod)"
		unit.Abbreviation = "rd"
		unit.Checked = False
		unit.Category = linear.Name
		linear.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "mi (mile)"
		unit.Abbreviation = "mi"
		unit.Checked = False
		unit.Category = linear.Name
		linear.Units.Add(unit)

		Measures.Add(linear)

		'loadCooking
		Dim cooking = New MeasuresCategory
		cooking.Name = "Cooking"
		cooking.Checked = False

		' Cooking runs from drop up to gal. Every later unit has a factor entry under each earlier
		' unit in GetNoRemainderValue.
		unit = New MeasuresUnit
		unit.Name = "drop"
		unit.Abbreviation = "drop"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "pinch"
		unit.Abbreviation = "pinch"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "ds (dash)"
		unit.Abbreviation = "ds"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "tsp (teaspoon)"
		unit.Abbreviation = "tsp"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "tbsp (tablespoon)"
		unit.Abbreviation = "tbsp"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "fl oz (fluid ounce)"
		unit.Abbreviation = "fl oz"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "gi (gill)"
		unit.Abbreviation = "gi"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "c (cup)"
		unit.Abbreviation = "c"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "pt (pint)"
		unit.Abbreviation = "pt"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "qt (quart)"
		unit.Abbreviation = "qt"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)

		unit = New MeasuresUnit
		unit.Name = "gal (gallon)"
		unit.Abbreviation = "gal"
		unit.Checked = False
		unit.Category = cooking.Name
		cooking.Units.Add(unit)


		Measures.Add(cooking)
	End Sub
	''' <summary>
	''' Full regeneration. New values come first, then solutions, then one exercise per value set,
	''' then layout. CreateExercises needs ValueSets filled, and CreateStructure needs Items filled.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		SetSolutions()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub
	''' <summary>
	''' After loading, the ValueSets read by ReadElement are reused rather than drawn again.
	''' Solutions are recomputed with the current RemainderOptions, and the exercises are rebuilt
	''' before RefreshStructure lays them out.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		SetSolutions()
		CreateExercises()
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	''' <summary>
	''' The base class refreshes first, and then the exercises are reformatted and resized.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub
	Public Overrides Sub ExerciseSetUpdate()
		MyBase.ExerciseSetUpdate()
	End Sub


	''' <summary>
	''' Fills ValueSets with exactly NumberOfExercises entries. Each pass makes up to 1001 attempts
	''' to find a value and unit pair not used before, and after that accepts a repeat and counts it
	''' in DuplicateCount.
	''' </summary>
	Public Overrides Sub GenerateNewData()

		'get multipliers
		Dim dm() As Decimal = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)

		'get array of unitPairs

		Dim up As UnitPair
		Dim original As Decimal
		' Always 100 pairs when at least one category has a checked unit; 100 empty pairs when
		' none do. Entries are picked by Utilities.GetRandomCounter100.
		Dim unitPairs As TCollection(Of UnitPair) = GetUnitPairs()
		Dim drh As Long = Me.RangeHigh
		Dim drl As Long = Me.RangeLow


		' The low end is adjusted against the high end before SetRanges builds the digit ranges
		' that GetRandomLong uses for balanced distribution.
		drl = Utilities.CheckMinValue(drl, drh)
		Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(drl, drh)


		' Cleared so the duplicate scan below compares only against values produced in this run.
		Me.ValueSets.Clear()

		Me.DuplicateCount = 0


		Dim vs As USMeasureValueSet
		Dim ranNum As Integer
		Dim dupeChecker As Boolean

		' Each pass ends with exactly one Add, so at the start of pass p ValueSets holds entries 0
		' to p-1. The duplicate scan depends on this.
		For pass As Integer = 0 To Me.NumberOfExercises - 1
			ranNum = 0
			Do
				' A whole number drawn between the adjusted low and RangeHigh according to
				' Distribution.
				original = CDec(Utilities.GetRandomLong(drl, drh, Me.Distribution, ranges))

				' Scaled by a multiplier picked at random from the array built from the Decimals
				' setting, which sets the number of decimal places.
				original = original * dm(Utilities.GetRandomCounter100())

				up = unitPairs(Utilities.GetRandomCounter100())
				' Only SmallLarge pairs are adjusted toward exact conversions. Other pairs keep
				' the drawn value even when NoRemainders is selected.
				If Me.RemainderOptions = USMeasureRemaindersEnumeration.NoRemainders AndAlso _
				   up.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge Then
					original = USMeasure.GetNoRemainderValue(up.OriginalUnit.Abbreviation, up.ConvertedUnit.Abbreviation, original)
				End If

				'See if we have duplicate value
				For index As Integer = 0 To pass - 1
					' A repeat means the same value with the same original and converted
					' abbreviations. The same value with a different pair is not a repeat. On pass
					' 0 the scan does not run, and dupeChecker keeps its initial False.
					If (original = Me.ValueSets(index).OriginalUnit.Value) And _
					   (up.OriginalUnit.Abbreviation = Me.ValueSets(index).OriginalUnit.Abbreviation) And _
					   (up.ConvertedUnit.Abbreviation = Me.ValueSets(index).ConvertedUnit.Abbreviation) Then

						dupeChecker = True
						Exit For
					End If
					' Reset after each non-matching entry, so the flag ends True only when the
					' scan exits early on a match.
					dupeChecker = False
				Next
				' First non-repeat: record it and move on to the next exercise. Only Category on
				' OriginalUnit is copied; ConvertedUnit gets only its abbreviation and level.
				If Not dupeChecker Then
					vs = New USMeasureValueSet
					vs.OriginalUnit.Value = original
					vs.OriginalUnit.Abbreviation = up.OriginalUnit.Abbreviation
					vs.OriginalUnit.Level = up.OriginalUnit.Level
					vs.OriginalUnit.Category = up.OriginalUnit.Category
					vs.ConvertedUnit.Abbreviation = up.ConvertedUnit.Abbreviation
					vs.ConvertedUnit.Level = up.ConvertedUnit.Level
					Me.ValueSets.Add(vs)
					Exit Do
				End If

				' Last attempt (the 1001st, with ranNum at 1000). The repeat is stored anyway, and
				' the increment below makes ranNum 1001, which ends the Do loop.
				If ranNum = 1000 Then
					vs = New USMeasureValueSet
					vs.OriginalUnit.Value = original
					vs.OriginalUnit.Abbreviation = up.OriginalUnit.Abbreviation
					vs.OriginalUnit.Level = up.OriginalUnit.Level
					vs.OriginalUnit.Category = up.OriginalUnit.Category
					vs.ConvertedUnit.Abbreviation = up.ConvertedUnit.Abbreviation
					vs.ConvertedUnit.Level = up.ConvertedUnit.Level
					Me.ValueSets.Add(vs)
					Me.DuplicateCount += 1
				End If


				ranNum += 1
			Loop While ranNum <= 1000

		Next

		' Set only when at least one exercise had to reuse a value and pair. The flag is never
		' cleared here.
		If Me.DuplicateCount > 0 Then
			Me.ShowDuplicates = True
		End If

	End Sub

	''' <summary>
	''' Pushes a value toward a multiple of the conversion factor. The remainder modulo the factor
	''' is subtracted, a zero result becomes 1, and the result is multiplied by the factor. For in
	''' to ft: 30 gives 30 Mod 12 = 6, so dif = 24 and the return is 288. A value of 5 gives dif =
	''' 0, then 1, and the return is 12.
	''' </summary>
	Private Shared Function GetNoRemainderValue(ByVal firstUnit As String, ByVal secondUnit As String, ByVal value As Decimal) As Decimal
		Dim remainder As Decimal
		Dim dif As Decimal

		' A category with one checked unit pairs that unit with itself; every value converts exactly.
		If firstUnit = secondUnit Then Return value

		' The outer case picks the smaller unit and the inner case the larger one. If the inner
		' Select has no matching case, dif keeps its initial 0 and 0 is returned.
		Select Case firstUnit
			Case "in"
				Select Case secondUnit
					Case "ft"
						' Decimal Mod also keeps the fraction. For example, 30.5 Mod 12 = 6.5, so
						' dif is still 24.
						remainder = value Mod 12
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 12
					Case "yd"
						remainder = value Mod 36
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 36
					Case "rd"
						remainder = value Mod 198
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 198
					Case "mi"
						remainder = value Mod 63360
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 63360
				End Select
			Case "ft"
				Select Case secondUnit
					Case "yd"
						remainder = value Mod 3
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 3
					Case "rd"
						remainder = value Mod 16
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 16.5
					Case "mi"
						remainder = value Mod 5280
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 5280
				End Select
			Case "yd"
				Select Case secondUnit
					Case "rd"
						remainder = value Mod 5
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 5.5
					Case "mi"
						remainder = value Mod 1760
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 1760
				End Select
			Case "rd"
				Select Case secondUnit
					Case "mi"
						remainder = value Mod 320
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 320
				End Select
			Case "oz"
				Select Case secondUnit
					Case "lb"
						remainder = value Mod 16
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 16
					Case "t"
						remainder = value Mod 32000
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 32000
				End Select
			Case "lb"
				Select Case secondUnit
					Case "t"
						remainder = value Mod 2000
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 2000
				End Select
			Case "drop"
				Select Case secondUnit
					Case "pinch"
						remainder = value Mod 6
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 6
					Case "ds"
						remainder = value Mod 12
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 12
					Case "tsp"
						remainder = value Mod 96
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 96
					Case "tbsp"
						remainder = value Mod 288
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 288
					Case "fl oz"
						remainder = value Mod 576
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 576
					Case "gi"
						remainder = value Mod 2304
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 2304
					Case "c"
						remainder = value Mod 4608
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 4608
					Case "pt"
						remainder = value Mod 9216
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 9216
					Case "qt"
						remainder = value Mod 18432
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 18432
					Case "gal"
						remainder = value Mod 73728
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 73728
				End Select
			Case "pinch"
				Select Case secondUnit
					Case "ds"
						remainder = value Mod 2
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 2
					Case "tsp"
						remainder = value Mod 16
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 16
					Case "tbsp"
						remainder = value Mod 48
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 48
					Case "fl oz"
						remainder = value Mod 96
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 96
					Case "gi"
						remainder = value Mod 384
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 384
					Case "c"
						remainder = value Mod 768
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 768
					Case "pt"
						remainder = value Mod 1536
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 1536
					Case "qt"
						remainder = value Mod 3072
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 3072
					Case "gal"
						remainder = value Mod 12288
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 12288
				End Select
			Case "ds"
				Select Case secondUnit
					Case "tsp"
						remainder = value Mod 8
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 8
					Case "tbsp"
						remainder = value Mod 24
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 24
					Case "fl oz"
						remainder = value Mod 48
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 48
					Case "gi"
						remainder = value Mod 192
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 192
					Case "c"
						remainder = value Mod 384
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 384
					Case "pt"
						remainder = value Mod 768
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 768
					Case "qt"
						remainder = value Mod 1536
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 1536
					Case "gal"
						remainder = value Mod 6144
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 6144
				End Select
			Case "tsp"
				Select Case secondUnit
					Case "tbsp"
						remainder = value Mod 3
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 3
					Case "fl oz"
						remainder = value Mod 6
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 6
					Case "gi"
						remainder = value Mod 24
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 24
					Case "c"
						remainder = value Mod 48
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 48
					Case "pt"
						remainder = value Mod 96
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 96
					Case "qt"
						remainder = value Mod 192
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 192
					Case "gal"
						remainder = value Mod 768
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 768
				End Select
			Case "tbsp"
				Select Case secondUnit
					Case "fl oz"
						remainder = value Mod 2
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 2
					Case "gi"
						remainder = value Mod 8
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 8
					Case "c"
						remainder = value Mod 16
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 16
					Case "pt"
						remainder = value Mod 32
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 32
					Case "qt"
						remainder = value Mod 64
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 64
					Case "gal"
						remainder = value Mod 256
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 256
				End Select
			Case "fl oz"
				Select Case secondUnit
					Case "gi"
						remainder = value Mod 4
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 4
					Case "c"
						remainder = value Mod 8
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 8
					Case "pt"
						remainder = value Mod 16
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 16
					Case "qt"
						remainder = value Mod 32
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 32
					Case "gal"
						remainder = value Mod 128
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 128
				End Select
			Case "gi"
				Select Case secondUnit
					Case "c"
						remainder = value Mod 2
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 2
					Case "pt"
						remainder = value Mod 4
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 4
					Case "qt"
						remainder = value Mod 8
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 8
					Case "gal"
						remainder = value Mod 32
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 32
				End Select
			Case "c"
				Select Case secondUnit
					Case "pt"
						remainder = value Mod 2
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 2
					Case "qt"
						remainder = value Mod 4
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 4
					Case "gal"
						remainder = value Mod 16
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 16
				End Select
			Case "pt"
				Select Case secondUnit
					Case "qt"
						remainder = value Mod 2
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 2
					Case "gal"
						remainder = value Mod 8
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 8
					Case "pk"
						remainder = value Mod 16
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 16

					Case "bu"
						remainder = value Mod 64
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 64
				End Select
			Case "qt"
				Select Case secondUnit
					Case "gal"
						remainder = value Mod 4
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 4
					Case "pk"
						remainder = value Mod 8
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 8
					Case "bu"
						remainder = value Mod 32
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 32
				End Select
			Case "pk"
				Select Case secondUnit
					Case "bu"
						remainder = value Mod 4
						dif = value - remainder
						If dif = 0 Then
							dif = 1
						End If
						dif = dif * 4
				End Select
			' An unlisted first unit, including the empty abbreviation from GetEmptyUnitPair,
			' returns the value unchanged.
			Case Else
				dif = value
		End Select

		Return dif

	End Function
	''' <summary>
	''' Builds the 100-entry pair table that GenerateNewData indexes at random. The direction is
	''' decided again for each entry, so Mixed can give either direction per pair.
	''' </summary>
	Private Function GetUnitPairs() As TCollection(Of UnitPair)

		'Get measures according to the selected parameters

		Dim list As New TCollection(Of UnitPair)
		Dim count As Integer
		Dim up1 As UnitPair
		Dim direction As Integer
		Dim loopcount As Integer
		Dim w, q, dw, l, c As TCollection(Of MeasuresUnit)

		w = Nothing
		dw = Nothing
		q = Nothing
		l = Nothing
		c = Nothing

		'create collections of measures
		w = Me.GetSelectedUnits("Weight")
		q = Me.GetSelectedUnits("Liquid Volume")
		dw = Me.GetSelectedUnits("Dry Volume")
		l = Me.GetSelectedUnits("Linear")
		c = Me.GetSelectedUnits("Cooking")

		' Nothing selected: the table is filled with 100 blank pairs so that indexing in
		' GenerateNewData still has entries to read.
		If w.Count = 0 And q.Count = 0 And dw.Count = 0 And l.Count = 0 And c.Count = 0 Then
			For icount As Integer = 0 To 99
				up1 = New UnitPair
				up1 = GetEmptyUnitPair()
				list.Add(up1)
			Next
			Return list
		End If

		' The loop is bounded by count and by a cap of 10000 iterations. An iteration adds a pair
		' only when the drawn category has checked units, so categories with more checked units do
		' not get more weight.
		Do Until count >= 100
			' SmallLarge maps to 0 and LargeSmall to 1. Mixed picks 0 or 1 at random. GetUnitPair
			' treats 0 as smaller unit to larger unit, and any other value as the reverse.
			Select Case Me.ConversionDirection
				Case USMeasureConversionDirectionEnumeration.SmallLarge
					direction = 0
				Case USMeasureConversionDirectionEnumeration.LargeSmall
					direction = 1
				Case USMeasureConversionDirectionEnumeration.Mixed
					direction = MyRandom.Next(2)
			End Select

			' MyRandom.Next(5) chooses one of the five categories, from 0 (Weight) to 4 (Cooking),
			' each equally likely.
			up1 = New UnitPair

			'select random category
			Select Case MyRandom.Next(5)
				Case 0
					'weights


					If Not w Is Nothing Then
						' Empty selections are skipped without counting, so the loop only advances
						' count when a pair is actually added.
						If w.Count > 0 Then
							up1 = New UnitPair
							up1 = GetUnitPair(direction, w)
							up1.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)
							list.Add(up1)
							count += 1
						End If
					End If


				Case 1
					'Liquid Volume
					If Not q Is Nothing Then

						If q.Count > 0 Then

							up1 = New UnitPair
							up1 = GetUnitPair(direction, q)
							up1.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)
							list.Add(up1)
							count += 1
						End If
					End If
				Case 2
					'Dry Volume
					If Not dw Is Nothing Then
						If dw.Count > 0 Then
							up1 = New UnitPair
							up1 = GetUnitPair(direction, dw)
							up1.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)
							list.Add(up1)
							count += 1
						End If
					End If
				Case 3
					'Linear
					If Not l Is Nothing Then
						If l.Count > 0 Then
							up1 = New UnitPair
							up1 = GetUnitPair(direction, l)
							up1.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)
							list.Add(up1)
							count += 1
						End If
					End If
				Case 4
					'Cooking
					If Not c Is Nothing Then
						If c.Count > 0 Then
							up1 = New UnitPair
							up1 = GetUnitPair(direction, c)
							up1.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)
							list.Add(up1)
							count += 1
						End If
					End If
			End Select

			' Safety stop. With any non-empty category, each iteration has at least a one-in-five
			' chance of adding a pair.
			loopcount += 1
			If loopcount = 10000 Then
				Exit Do
			End If
		Loop

		Return list

	End Function
	''' <summary>
	''' Returns new unit objects carrying only Abbreviation, Level and Category, for units that are
	''' checked inside a checked category, in list order. An unchecked or unknown category gives an
	''' empty list.
	''' </summary>
	Private Function GetSelectedUnits(ByVal categoryName As String) As TCollection(Of MeasuresUnit)
		Dim unit As MeasuresUnit
		Dim unitChosen As New TCollection(Of MeasuresUnit)
		Dim u As MeasuresUnit
		For Each cat As MeasuresCategory In Me.Measures

			If cat.Name = categoryName Then
				If cat.Checked = True Then
					For Each u In cat.Units
						If u.Checked = True Then
							' A copy is made so that pairs built from it never share objects with
							' the Measures tree.
							unit = New MeasuresUnit
							unit.Abbreviation = u.Abbreviation
							unit.Level = u.Level
							unit.Category = u.Category
							unitChosen.Add(unit)
						End If
					Next
				End If
			End If

		Next
		Return unitChosen

	End Function
	''' <summary>
	''' Picks two units from one category. With direction 0 the unit at the lower index is the
	''' original and the higher index is the converted unit; any other direction swaps them. Only
	''' OriginalUnit gets a Category.
	''' </summary>
	Private Function GetUnitPair(ByVal direction As Integer, ByVal units As TCollection(Of MeasuresUnit)) As UnitPair
		Dim unit1, unit2 As Integer
		Dim up As New UnitPair

		If direction = 0 Then
			Select Case units.Count
				' With one unit, the pair is that unit with itself. GetNoRemainderValue returns
				' such values unchanged.
				Case 1
					up.OriginalUnit.Abbreviation = units(0).Abbreviation
					up.OriginalUnit.Level = units(0).Level
					up.OriginalUnit.Category = units(0).Category
					up.ConvertedUnit.Abbreviation = units(0).Abbreviation
					up.ConvertedUnit.Level = units(0).Level
				Case 2
					up.OriginalUnit.Abbreviation = units(0).Abbreviation
					up.OriginalUnit.Level = units(0).Level
					up.OriginalUnit.Category = units(0).Category
					up.ConvertedUnit.Abbreviation = units(1).Abbreviation
					up.ConvertedUnit.Level = units(1).Level
				Case Else
					' With five linear units, unit1 = Next(4) falls in 0 to 3. If it is 1 (ft),
					' unit2 = Next(2, 5) falls in 2 to 4 (yd, rd or mi). The second index is
					' therefore always greater than the first.
					unit1 = MyRandom.Next(units.Count - 1)
					up.OriginalUnit.Abbreviation = units(unit1).Abbreviation
					up.OriginalUnit.Level = units(unit1).Level
					up.OriginalUnit.Category = units(unit1).Category
					unit2 = MyRandom.Next(unit1 + 1, units.Count)
					up.ConvertedUnit.Abbreviation = units(unit2).Abbreviation
					up.ConvertedUnit.Level = units(unit2).Level
			End Select
		Else
			' Same index rule as above, but the larger unit becomes the original and the smaller
			' unit becomes the target.
			Select Case units.Count
				Case 1
					up.ConvertedUnit.Abbreviation = units(0).Abbreviation
					up.ConvertedUnit.Level = units(0).Level
					up.OriginalUnit.Abbreviation = units(0).Abbreviation
					up.OriginalUnit.Level = units(0).Level
					up.OriginalUnit.Category = units(0).Category
				Case 2
					up.ConvertedUnit.Abbreviation = units(0).Abbreviation
					up.ConvertedUnit.Level = units(0).Level
					up.OriginalUnit.Abbreviation = units(1).Abbreviation
					up.OriginalUnit.Level = units(1).Level
					up.OriginalUnit.Category = units(1).Category
				Case Else
					unit1 = MyRandom.Next(units.Count - 1)
					up.ConvertedUnit.Abbreviation = units(unit1).Abbreviation
					up.ConvertedUnit.Level = units(unit1).Level
					unit2 = MyRandom.Next(unit1 + 1, units.Count)
					up.OriginalUnit.Abbreviation = units(unit2).Abbreviation
					up.OriginalUnit.Level = units(unit2).Level
					up.OriginalUnit.Category = units(unit2).Category
			End Select
		End If
		Return up
	End Function
	''' <summary>
	''' Placeholder pair with empty abbreviations and level 1, used when no units are selected.
	''' </summary>
	Private Shared Function GetEmptyUnitPair() As UnitPair
		Dim up As New UnitPair
		up.OriginalUnit.Abbreviation = String.Empty
		up.OriginalUnit.Level = 1

		up.ConvertedUnit.Abbreviation = String.Empty
		up.ConvertedUnit.Level = 1

		Return up
	End Function
	''' <summary>
	''' The current RemainderOptions is copied onto each value set before its solution is computed,
	''' so a change to the option takes effect on the next call.
	''' </summary>
	Private Sub SetSolutions()
		For Each vs As USMeasureValueSet In Me.ValueSets
			vs.RemainderOptions = Me.RemainderOptions
			vs.CalculateSolution()
		Next
	End Sub
	''' <summary>
	''' Rebuilds Items from scratch with one exercise per value set. ExerciseIndex records the
	''' position, which EditItem passes to the answer bank.
	''' </summary>
	Public Sub CreateExercises()
		Me.Items.Clear()
		Dim exercise As USMeasureExercise
		For icount As Integer = 0 To Me.ValueSets.Count - 1
			exercise = New USMeasureExercise(Me.ValueSets(icount))
			exercise.ExerciseIndex = icount
			Me.Items.Add(exercise)
		Next
	End Sub
	''' <summary>
	''' Builds the layout of each exercise. It must follow CreateExercises, because it only walks
	''' the existing Items.
	''' </summary>
	Public Sub CreateStructure()
		Dim itm As Exercise
		For Each itm In Me.Items
			itm.CreateStructure()
		Next
	End Sub
	''' <summary>
	''' Applies the fonts and colors, then the answer lines, then measures each exercise. Finally it
	''' gives every exercise the largest OuterWidth found, so all exercises line up. With no Items,
	''' max stays 0.
	''' </summary>
	Public Sub RefreshStructure()
		Dim itm As USMeasureExercise
		Dim max As Integer
		For Each itm In Me.Items
			itm.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
			itm.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
		Next
		' Runs before CalculateDimensions so that the answer line width and visibility are already
		' set when each exercise is measured.
		SetAnswerLines()
		For Each itm In Me.Items
			itm.CalculateDimensions()
		Next

		'Compare widths
		For Each itm In Me.Items
			If max < itm.OuterWidth Then
				max = itm.OuterWidth
			End If
		Next
		For Each itm In Me.Items
			itm.MaxWidth = max
		Next
	End Sub

	''' <summary>
	''' Finds the widest answer label among all exercises and gives every exercise that width, so
	''' the answer lines share a common start. Visibility follows the AnswerLine setting.
	''' </summary>
	Public Sub SetAnswerLines()
		Dim labelWidth As Integer
		Dim answerlabelWidth As Integer = 0
		Dim show As Boolean = Me.AnswerLine
		For Each exercise As Exercise In Me.Items
			labelWidth = exercise.AcquireAnswerLabelWidth
			If labelWidth > answerlabelWidth Then
				answerlabelWidth = labelWidth
			End If
		Next

		For Each exercise As Exercise In Me.Items
			exercise.AnswerLineWidth = answerlabelWidth
			exercise.SetAnswerLineVisibility(show)
		Next
	End Sub

	''' <summary>
	''' Reorders value sets and exercises with the same permutation, so each exercise stays paired
	''' with its value set. Items must hold at least as many entries as ValueSets, which
	''' CreateExercises guarantees.
	''' </summary>
	Public Overrides Sub Shuffle()
		' A scrambled list of the integers for this count; position i names the old index that
		' moves to position i.
		Dim ranList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
		Dim vs As New TCollection(Of USMeasureValueSet)
		Dim itms As New ItemCollection
		Dim value As USMeasureValueSet
		Dim item As Exercise

		' The new order is copied into temporary lists first, because the permutation reads from
		' the current lists and those lists are cleared below.
		For icount As Integer = 0 To Me.ValueSets.Count - 1
			vs.Add(CType(Me.ValueSets(ranList(icount)).Clone, USMeasureValueSet))
			itms.Add(CType(Me.Items(ranList(icount)).Clone, Exercise))
		Next

		' Both lists are cleared only after the temporary copies are complete.
		Me.ValueSets.Clear()
		Me.Items.Clear()

		For Each value In vs
			Me.ValueSets.Add(CType(value.Clone, USMeasureValueSet))
		Next
		For Each item In itms
			Me.Items.Add(CType(item.Clone, Exercise))
			' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
			CType(Me.Items(Me.Items.Count - 1), USMeasureExercise).ValueSet = Me.ValueSets(Me.Items.Count - 1)
		Next

	End Sub

	''' <summary>
	''' Writes the set element with the general properties, the base-class content, the Measures
	''' tree and the ValueSets, in that order. ReadElement reads these sections back.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' The start element is opened here and closed by the final WriteEndElement, so all nested
		' writes must stay balanced between the two.
		writer.WriteStartElement(Me.ElementName, "http://www.worksheets.example")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		' The writer is reassigned from each helper's return value, and the chain keeps using
		' whatever writer is returned.
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("Measures", "http://www.worksheets.example")
		For Each m As MeasuresCategory In Me.Measures
			writer = m.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteStartElement("ValueSets", "http://www.worksheets.example")
		For Each vs As USMeasureValueSet In Me.ValueSets
			writer = vs.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Writes only the settings and the Measures selection, with no wrapping element and no
	''' ValueSets, so a saved option set carries no generated data.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)

		writer.WriteStartElement("Measures", "http://www.worksheets.example")
		For Each m As MeasuresCategory In Me.Measures
			writer = m.WriteXml(writer)
		Next
		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Reads what WriteElement wrote. Category flags are applied by position to the existing
	''' Measures, and value sets are appended to ValueSets. A newly constructed instance starts with
	''' an empty ValueSets.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		Dim iter, iter2, iter3 As XPathNodeIterator

		If Not (iterator Is Nothing) Then
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadElement(iterator)

			'get measures collections
			iter = iterator.Current.SelectDescendants("Measures", "http://www.worksheets.example", True)
			' Moves to the first Measures element found; its element children are then matched to
			' categories purely in order.
			iter.MoveNext()
			iter = iter.Current.SelectChildren(XPathNodeType.Element)
			' Each category advances the iterator by one, so the stored children must be in
			' LoadMeasures order.
			If iter.Count > 0 Then
				For Each m As MeasuresCategory In Me.Measures
					iter.MoveNext()
					m.ReadXml(iter)
				Next
			End If

			'get Value Sets
			iter2 = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheets.example", True)
			' ValueSets children are read in document order, with each value set reading its own
			' child elements.
			iter2.MoveNext()
			iter2 = iter2.Current.SelectChildren(XPathNodeType.Element)
			Dim vs As USMeasureValueSet
			If iter2.Count > 0 Then
				Do While iter2.MoveNext
					vs = New USMeasureValueSet
					iter3 = iter2.Current.SelectChildren(XPathNodeType.Element)
					vs.ReadXml(iter3)

					Me.ValueSets.Add(vs)
				Loop
			End If

		End If
	End Sub

	''' <summary>
	''' Mirror of WriteOptions: general properties, base options, then category flags applied by
	''' position. ValueSets is left as it is.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		Dim iter As XPathNodeIterator

		If Not (iterator Is Nothing) Then
			XmlUtilities.ReadProperties(iterator, Me, "General")

			MyBase.ReadOptions(iterator)

			iter = iterator.Current.SelectDescendants("Measures", "http://www.worksheets.example", True)
			iter.MoveNext()
			iter = iter.Current.SelectChildren(XPathNodeType.Element)
			If iter.Count > 0 Then
				For Each m As MeasuresCategory In Me.Measures
					iter.MoveNext()
					m.ReadXml(iter)
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Returns True only when the exercise dialog reports a change. The answer bank entry at the
	''' exercise index is then replaced with the new formatted solution. In every other case the
	''' function ends without a Return, so it yields False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

		If Not (item Is Nothing) Then
			If item.ItemType = ItemTypeEnumeration.Exercise Then
				Dim exercise As USMeasureExercise = TryCast(item, USMeasureExercise)
				If Not (exercise Is Nothing) Then
					If exercise.Edit Then
						Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
						Return True
					End If
				End If
			End If
		End If

	End Function

	''' <summary>
	''' Lets the user choose units in a tree dialog. On OK the check and expand states are copied
	''' back by position and the set is regenerated. Cancel falls through and returns False.
	''' </summary>
	Public Overrides Function EditElement1() As Boolean

		' Using disposes the dialog whichever way it closes.
		Using dialog As New USMeasuresSelector(Me.Measures)
		Dim rst As DialogResult = dialog.ShowDialog()
		Dim tnc As System.Windows.Forms.TreeNodeCollection
		Dim tn As System.Windows.Forms.TreeNode
		If rst = DialogResult.OK Then
			' Tree node i is assumed to be Measures(i), and child node j to be Units(j). The
			' dialog is built from Measures, which keeps these indexes aligned.
			For inode As Integer = 0 To dialog.TreeView1.Nodes.Count - 1
				tn = dialog.TreeView1.Nodes(inode)
				Me.Measures(inode).Checked = tn.Checked
				Me.Measures(inode).IsExpanded = tn.IsExpanded
				tnc = tn.Nodes
				For iunit As Integer = 0 To tnc.Count - 1
					Me.Measures(inode).Units(iunit).Checked = tnc(iunit).Checked
				Next
			Next
			' Regenerates right away, so the new unit selection replaces every current exercise
			' and value.
			Me.ExerciseSetGenerate()
			Return True
		End If
		End Using
	End Function
	''' <summary>
	''' ValueSets and Measures are cloned separately, so the copy does not share the lists that
	''' MemberwiseClone would otherwise share.
	''' </summary>
	Public Overrides Function Clone() As Object
		' MemberwiseClone copies every field, including the two enum settings and the range
		' settings, before the two lists are replaced.
		Dim es As USMeasure = CType(Me.MemberwiseClone, USMeasure)
		es._valueSets = CType(Me.ValueSets.Clone, TCollection(Of USMeasureValueSet))
		es._measures = CType(Me.Measures.Clone, TCollection(Of MeasuresCategory))

		Return DirectCast(Me.Clone(es), USMeasure)
	End Function

End Class
