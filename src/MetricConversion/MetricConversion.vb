Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Items

Namespace MetricConversion
''' <summary>
''' This is an exercise set of unit conversions. Each value set pairs a number with a metric and a
''' US/imperial unit, and each exercise wraps one value set.
''' </summary>
Public Class MetricConversion
	Inherits DocData.ExerciseSet

	''' <summary>
	''' After generation this holds one entry per exercise, in the same order as Items.
	''' </summary>
	Private _valueSets As New TCollection(Of MetricConversionValueSet)()

	'Sub-Properties
	Private _conversionItems As New TCollection(Of ConversionItem)()

	'Properties
	Private _conversionDirection As ConversionDirectionEnumeration = ConversionDirectionEnumeration.MetricToUs
	Private _conversionType As ConversionTypeEnumeration = ConversionTypeEnumeration.USCustomary
	Private _selectMeasures As String = String.Empty
	Private _rangeHigh As Long = 99
	Private _rangeLow As Long = 10
	Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
	Private _decimals As String = 0
	Private _roundAnswersTo As Integer = 3

#Region "Properties"
	Public ReadOnly Property ValueSets() As TCollection(Of MetricConversionValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	Public Property ConversionItems() As TCollection(Of ConversionItem)
		Get
			Return _conversionItems
		End Get

		Set(ByVal value As TCollection(Of ConversionItem))
			_conversionItems = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"Metric to US/Imperial", "US/Imperial to Metric"})> _
	Public Property ConversionDirection() As ConversionDirectionEnumeration
		Get
			Return _conversionDirection
		End Get

		Set(ByVal value As ConversionDirectionEnumeration)
			_conversionDirection = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"US Customary Units", "Imperial Units"})> _
	Public Property ConversionType() As ConversionTypeEnumeration
		Get
			Return _conversionType
		End Get

		Set(ByVal value As ConversionTypeEnumeration)
			_conversionType = value
		End Set
	End Property

	<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
	Public Property SelectMeasures() As String
		Get
			Return _selectMeasures
		End Get

		Set(ByVal value As String)
			value = String.Empty
			_selectMeasures = value
		End Set
	End Property

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {CLng(1), CLng(9999999)})> _
	Public Property RangeHigh() As Long
		Get
			Return _rangeHigh
		End Get
		Set(ByVal value As Long)
			_rangeHigh = value
		End Set
	End Property

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {CLng(1), CLng(9999999)})> _
	Public Property RangeLow() As Long
		Get
			Return _rangeLow
		End Get
		Set(ByVal value As Long)
			_rangeLow = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
	Public Property Distribution() As Enumerations.DistributionEnumeration
		Get
			Return _distribution
		End Get

		Set(ByVal value As Enumerations.DistributionEnumeration)
			_distribution = value
		End Set
	End Property

	<Browsable(True), Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
	Public Property Decimals() As String
		Get
			Return _decimals
		End Get

		Set(ByVal value As String)
			_decimals = value
		End Set
	End Property

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 12})> _
	Public Property RoundAnswersTo() As Integer
		Get
			Return _roundAnswersTo
		End Get

		Set(ByVal value As Integer)
			_roundAnswersTo = value
		End Set
	End Property
#End Region

#Region "Options"
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If
		'Setup other properties
		Dim catI As PropertyEnumerator = Nothing
		Dim catNext As PropertyEnumerator = Nothing

		'Get the initial properties
		catI = Me.GetInitialProperties(propGrid)

		'ANSWER LINES
		catNext = propGrid.AppendProperty(catI, 2, "Answer Lines", Me, "AnswerLine", "")
		catNext.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		catNext.Property.Value.Look = New PropertyCheckboxLook()
		' Answer lines only change layout, so this refreshes the document rather than regenerating
		' exercises.
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
		catNext.Property.Comment = "Determines whether an answer line is provided for each exercise."

		'CONVERSION UNITS
		catNext = propGrid.AppendProperty(catI, 12, "Conversion Units", Me, "SelectMeasures", "")
		catNext.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		catNext.Property.Comment = "Select the units of measure for conversion."

		'CONVERSION DIRECTION
		catNext = propGrid.AppendProperty(catI, 3, "Conversion Direction", Me, "ConversionDirection", "")
		catNext.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		catNext.Property.Value.Look = New PropertyRadioButtonLook()
		' One row per displayed option. The two choices give a height of 2.
		catNext.Property.HeightMultiplier = catNext.Property.Value.GetDisplayedValues().Length
		catNext.Property.Comment = "Determines the direction of the conversion."
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

		'CONVERSION TYPE
		catNext = propGrid.AppendProperty(catI, 3, "Convert To", Me, "ConversionType", "")
		catNext.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		catNext.Property.Value.Look = New PropertyRadioButtonLook()
		catNext.Property.HeightMultiplier = catNext.Property.Value.GetDisplayedValues().Length
		catNext.Property.Comment = "Determines whether the conversion from metric units is to US units or Imperial units. This is relevant only for volume measures and mass measures involving tons."
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

		'RANGE HIGH
		Dim valText As String = CInt(1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & CInt(9999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		catNext = propGrid.AppendProperty(catI, 1, "Range High", Me, "RangeHigh", "")
		catNext.Property.Comment = "Sets the high end of the value range. Valid values: " & valText
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

		'RANGE LOW
		catNext = propGrid.AppendProperty(catI, 1, "Range Low", Me, "RangeLow", "")
		catNext.Property.Comment = "Sets the low end of the value range. Valid values: " & valText
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

		'DISTRIBUTION
		catNext = propGrid.AppendProperty(catI, 3, "Distribution", Me, "Distribution", "")
		catNext.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		catNext.Property.Value.Look = New PropertyRadioButtonLook()
		catNext.Property.HeightMultiplier = catNext.Property.Value.GetDisplayedValues().Length
		catNext.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

		'DECIMALS
		catNext = propGrid.AppendProperty(catI, 8001, "Decimals", Me, "Decimals", "")
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		catNext.Property.Comment = "Sets the number of decimal places in each number."

		'ROUND ANSWERS TO
		catNext = propGrid.AppendProperty(catI, 1, "Round Answers To", Me, "RoundAnswersTo", "")
		' Rounding is applied in SetSolutions, so this option only needs an update that keeps the
		' values. The other options regenerate.
		catNext.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		catNext.Property.Comment = "Determines the maximum number of decimal places solution values should be rounded to. Valid values are 0 to 12."

		'Get the final properties
		Me.GetFinalProperties(propGrid)
	End Sub
#End Region

#Region "Constructors"
	Public Sub New()
		ElementName = "MetricConversion.MetricConversion"
		Name = "Metric Conversion"
		Instructions.Text = "Convert the given measures."

		'Note that answer bank is available for this exercise set so change the corresponding option
		HasAnswerBank = True
	End Sub
#End Region

#Region "Function"
	''' <summary>
	''' The order matters: values, then solutions on those values, then exercises wrapping the value
	''' sets, then their structure. The base call runs last, on the finished items.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		'Generate new data
		GenerateNewData()

		'Set the solutions
		SetSolutions()

		'Generate the exercises
		CreateExercises()

		'Create the structure
		CreateStructure()

		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Values read from the file are kept as they are. Solutions, exercises and structure are
	''' rebuilt from them under the current options.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		'*** Do not generate new data when setting up [may no longer be a valid exercise set] ***

		'Set the solutions
		SetSolutions()

		'Generate the exercises
		CreateExercises()

		'Create the structure
		CreateStructure()

		'Refresh the structure [after open generates new item numbers]
		RefreshStructure()

		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	''' <summary>
	''' This keeps the existing ValueSets, so only the solution and layout options take effect.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		'*** Do not generate new data when updating [may no longer be a valid exercise set] ***

		'Set the solutions
		SetSolutions()

		'Generate the exercises
		CreateExercises()

		'Create the structure
		CreateStructure()

		MyBase.ExerciseSetUpdate()
	End Sub

	Public Overrides Sub GenerateNewData()
		' The default item ensures there is at least one conversion to pick from below.
		If ConversionItems.Count = 0 Then
			LoadDefaultConversionItems()
		End If

		Dim multipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)
		Dim low As Long = RangeLow
		Dim high As Long = RangeHigh
		' The grid validates RangeLow and RangeHigh separately, each to 1..9,999,999, so nothing
		' there keeps low at or below high. Low is passed through CheckMinValue with high before
		' the ranges are built.
		low = MyMath.Utilities.CheckMinValue(low, high)
		Dim ranges As TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(low, high)
		' Clearing first makes IsDuplicate compare only against values from this generation.
		ValueSets.Clear()
		DuplicateCount = 0

		Dim i As Integer = 0
		'Loop through the exercise count
		For exercise As Integer = 0 To NumberOfExercises - 1
			' Each exercise gets up to 51 draws (i runs 0 to 50). A unique draw is accepted at
			' once. On the 51st draw the value is accepted even if it repeats, and DuplicateCount
			' records it, so ValueSets always ends with exactly NumberOfExercises entries.
			i = 0
			'Loop 50 times to get unique combination
			Do
				'Pick a random value
				Dim value As Decimal = New Decimal(MyMath.Utilities.GetRandomLong(low, high, Distribution, ranges))
				' The index from GetRandomCounter100 selects one of the 100 multipliers built from
				' Decimals. The whole number drawn from the range is scaled by it.
				value *= multipliers(MyMath.Utilities.GetRandomCounter100())

				'Pick a random value from the ConversionItems Array
				Dim ci As ConversionItem = ConversionItems(MyRandom.Next(0, ConversionItems.Count))

				'Is the combination of value/unitFrom/unitTo unique?
				'Is unique? (in a finite number of tries)
				If Not IsDuplicate(value, ci) Then
					'Exit loop, found unique
					Dim [set] As New MetricConversionValueSet()
					[set].ValueConvert = value
					[set].UnitMetric = ci.UnitMetric
					[set].UnitUS = ci.UnitUS
					ValueSets.Add([set])
					Exit Do
				ElseIf i = 50 Then
					Dim [set] As New MetricConversionValueSet()
					[set].ValueConvert = value
					[set].UnitMetric = ci.UnitMetric
					[set].UnitUS = ci.UnitUS
					ValueSets.Add([set])
					DuplicateCount += 1
					Exit Do
				End If
				i += 1
			Loop While i <= 50
		Next

		' This only turns ShowDuplicates on. A later clean generation does not turn it off here.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If
	End Sub

	Private Function IsDuplicate(ByVal generatedValue As Decimal, ByVal conversionItem As ConversionItem) As Boolean
		'This method determines if the given combination is unique, compared to the list of value sets
		Dim isDup As Boolean
		'Loop through the existing sets
		For j As Integer = 0 To ValueSets.Count - 1
			'Is the value the same?
			'Is the unit FROM-TO the same?
			If (generatedValue = ValueSets(j).ValueConvert) And (ValueSets(j).UnitMetric = conversionItem.UnitMetric) And (ValueSets(j).UnitUS = conversionItem.UnitUS) Then
				isDup = True
				Exit For
			End If
		Next
		Return isDup
	End Function

	Private Sub LoadDefaultConversionItems()
		'Add only one metric to imperial item
		Dim ci As New ConversionItem()
		ci.UnitMetric = "m"
		ci.UnitUS = "ft"
		ConversionItems.Add(ci)
	End Sub

	Private Sub SetSolutions()
		'Loop through the units list to set answers
		For Each [set] As MetricConversionValueSet In ValueSets
			' The current direction, type and rounding are copied onto each stored set before
			' solving. Changing them re-solves the existing values without drawing new ones.
			[set].ConversionDirection = ConversionDirection
			[set].ConversionType = ConversionType
			[set].MaxDecimalPlaces = RoundAnswersTo
			[set].CalculateSolution()
		Next
	End Sub

	Public Sub CreateExercises()
		Items.Clear()

		For ex As Integer = 0 To ValueSets.Count - 1
			Dim exercise As New MetricConversionExercise(ValueSets(ex))
			' ExerciseIndex is the position in ValueSets. EditItem uses it to update the matching
			' answer bank entry.
			exercise.ExerciseIndex = ex
			Items.Add(exercise)
		Next
	End Sub

	Public Sub CreateStructure()
		'Loop through the create structures
		For Each exercise As Exercise In Items
			exercise.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Answer lines are set before CalculateDimensions so that measured widths include them. Every
	''' exercise then gets the widest OuterWidth, so all columns share one width.
	''' </summary>
	Public Sub RefreshStructure()
		Dim exercise As MetricConversionExercise
		Dim width As Integer

		'Add structure
		For Each exercise In Items
			exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next

		'Set answer lines
		SetAnswerLines()

		'Set the structure
		For Each exercise In Items
			exercise.CalculateDimensions()
		Next

		'Acquire the final width
		For Each exercise In Items
			If width < exercise.OuterWidth Then
				width = exercise.OuterWidth
			End If
		Next

		'Set the max width to the largest column
		For Each exercise In Items
			exercise.MaxWidth = width
		Next
	End Sub

	''' <summary>
	''' Every answer line uses the widest answer label width, so the lines align across exercises.
	''' </summary>
	Public Sub SetAnswerLines()
		'Acquire the corresponding width
		Dim aw As Integer
		Dim maxWidth As Integer
		Dim visible As Boolean = AnswerLine
		For Each exercise As Exercise In Items
			aw = exercise.AcquireAnswerLabelWidth()
			If aw > maxWidth Then
				maxWidth = aw
			End If
		Next

		'Set the values
		For Each exercise As Exercise In Items
			exercise.AnswerLineWidth = maxWidth
			exercise.SetAnswerLineVisibility(visible)
		Next
	End Sub

	Public Overrides Sub Shuffle()
		'Create and clone new lists of units and exercises, shuffle orders, add back to ValueSets and Items
		Dim sets As New TCollection(Of MetricConversionValueSet)()
		Dim exercises As New ItemCollection()

		'Setup a shuffled list of number
		Dim countList As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

		'Clone the units and exercises in the shuffled order
		For val As Integer = 0 To ValueSets.Count - 1
			' The same scrambled index drives both lists, so ValueSets(k) and Items(k) stay paired
			' after shuffling. This relies on Items holding one exercise per value set in matching
			' order, as CreateExercises builds them.
			sets.Add(CType(ValueSets(countList(val)).Clone(), MetricConversionValueSet))
			exercises.Add(CType(Items(countList(val)).Clone(), Exercise))
		Next

		'Clear the two lists
		ValueSets.Clear()
		Items.Clear()

		'Fullfil the lists
		For Each [set] As MetricConversionValueSet In sets
			ValueSets.Add(CType([set].Clone(), MetricConversionValueSet))
		Next
		For Each exercise As Exercise In exercises
			Items.Add(CType(exercise.Clone(), Exercise))
			' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
			CType(Items(Items.Count - 1), MetricConversionExercise).ValueSet = ValueSets(Items.Count - 1)
		Next

	End Sub

	''' <summary>
	''' The full element saves ValueSets as well as the options. Reopening therefore restores the
	''' same exercises rather than drawing new ones.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If
		'Start the element
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")

		'WRITE PROPERTIES

		'Write general properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		'Write the exercise set properties
		writer = MyBase.WriteElement(writer)


		'WRITE SUB-PROPERTIES

		'Write conversion items
		writer.WriteStartElement("ConversionItems", "http://www.zallalor.com")
		For Each conversionItem As ConversionItem In ConversionItems
			writer = conversionItem.WriteXml(writer)
		Next
		writer.WriteEndElement() 'ConversionItems

		'Write the value/unit pairs
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each [set] As MetricConversionValueSet In ValueSets
			writer = [set].WriteXml(writer)
		Next
		writer.WriteEndElement() 'ValueSets

		'End the element
		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Options omit ValueSets. Only the settings and chosen conversions are saved.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		'WRITE PROPERTIES

		'Write general properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		'Write the exercise set properties
		writer = MyBase.WriteOptions(writer)

		'WRITE SUB-PROPERTIES

		'Write conversion items
		writer.WriteStartElement("ConversionItems", "http://www.zallalor.com")
		For Each conversionItem As ConversionItem In ConversionItems
			writer = conversionItem.WriteXml(writer)
		Next
		writer.WriteEndElement() 'ConversionItems

		Return writer
	End Function

	''' <summary>
	''' Reads the sections in the same order WriteElement writes them.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
		If iterator Is Nothing Then
			Exit Sub
		End If

		'READ PROPERTIES

		'Read the general properties
		XmlUtilities.ReadProperties(iterator, Me, "General")

		'Read the exercise set properties
		MyBase.ReadElement(iterator)


		'READ SUB-PROPERTIES

		'Read conversionItem
		Dim subIterator As XPathNodeIterator
		Dim i As XPathNodeIterator = iterator.Current.SelectDescendants("ConversionItems", "http://www.zallalor.com", True)
		i.MoveNext()
		i = i.Current.SelectChildren(XPathNodeType.Element)
		Dim conversionItem As ConversionItem
		' An empty ConversionItems section adds nothing. Items that are read are appended to the
		' existing collection.
		If i.Count > 0 Then
			Do While i.MoveNext()
				conversionItem = New ConversionItem()
				subIterator = i.Current.SelectChildren(XPathNodeType.Element)
				conversionItem.ReadXml(subIterator)
				ConversionItems.Add(conversionItem)
			Loop
		End If

		'Read the value/unit pairs
		Dim j As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		j.MoveNext()
		j = j.Current.SelectChildren(XPathNodeType.Element)
		Dim valueSet As MetricConversionValueSet
		' Loaded value sets are appended. Their solutions are computed later, in SetupAfterOpen.
		If j.Count > 0 Then
			Do While j.MoveNext()
				valueSet = New MetricConversionValueSet()
				subIterator = j.Current.SelectChildren(XPathNodeType.Element)
				valueSet.ReadXml(subIterator)
				ValueSets.Add(valueSet)
			Loop
		End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
		If iterator Is Nothing Then
			Exit Sub
		End If

		'READ PROPERTIES

		'Read the general properties
		XmlUtilities.ReadProperties(iterator, Me, "General")

		'Read the exercise set properties
		MyBase.ReadOptions(iterator)


		'READ SUB-PROPERTIES

		'Read conversionItem
		Dim subIterator As XPathNodeIterator
		Dim i As XPathNodeIterator = iterator.Current.SelectDescendants("ConversionItems", "http://www.zallalor.com", True)
		i.MoveNext()
		i = i.Current.SelectChildren(XPathNodeType.Element)
		Dim conversionItem As ConversionItem
		If i.Count > 0 Then
			Do While i.MoveNext()
				conversionItem = New ConversionItem()
				subIterator = i.Current.SelectChildren(XPathNodeType.Element)
				conversionItem.ReadXml(subIterator)
				ConversionItems.Add(conversionItem)
			Loop
		End If

	End Sub

	''' <summary>
	''' Returns False, the default for a VB function, when the item is not a
	''' MetricConversionExercise or the edit is not confirmed.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		If Not item Is Nothing Then
			If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
				Dim exercise As MetricConversionExercise = TryCast(item, MetricConversionExercise)
				If Not exercise Is Nothing Then
					If exercise.Edit() Then
						'Change the answerbank
						AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
						Return True
					End If
				End If
			End If
		End If
	End Function

	''' <summary>
	''' On OK the selected conversions replace ConversionItems and all values are regenerated. On
	''' any other result nothing changes and False is returned.
	''' </summary>
	Public Overrides Function EditElement1() As Boolean
		Using mse As New MetricConversionSelector(ConversionItems)
		Dim result As DialogResult = mse.ShowDialog()

		If result = DialogResult.OK Then
			ConversionItems = mse.Conversions
			ExerciseSetGenerate()
			Return True
		End If
		End Using
	End Function

	Public Overrides Function Clone() As Object
		' MemberwiseClone copies references, so _valueSets and _conversionItems are replaced to keep
		' the clone from sharing the original's lists.
		Dim o As MetricConversion = CType(Me.MemberwiseClone(), MetricConversion)
		'Needed because TCollection inherits from object and Clone is not shared
		o._valueSets = CType(ValueSets.Clone(), TCollection(Of MetricConversionValueSet))
		' TCollection.Clone would drop every ConversionItem (not ICloneable); the items are never changed in place.
		o._conversionItems = New TCollection(Of ConversionItem)()
		For Each ci As ConversionItem In ConversionItems
			o._conversionItems.Add(ci)
		Next
		o = CType(Clone(o), MetricConversion)
		Return o
	End Function
#End Region

End Class
End Namespace
