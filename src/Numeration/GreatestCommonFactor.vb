' Builds a worksheet set of greatest-common-factor exercises, each made from a pair of whole
' numbers whose factor lists and answer are computed by a value set. GenerateNewData fills the
' private list of value sets, and SetSolutions solves each one. CreateExercises wraps each solved
' set in an exercise, and the structure and layout passes then size those exercises for the page.
' The value sets are the data saved to XML, so after a file is read SetupAfterOpen rebuilds
' solutions and exercises from them instead of drawing new numbers. Exercise x is built from value
' set x, and Shuffle keeps that pairing by reordering both lists with one permutation.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Properties
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Numeration
	Public Class GreatestCommonFactor
		Inherits DocData.ExerciseSet

		''' <summary>
		''' Value pairs behind the exercises, in display order; they are written and read as the
		''' children of the ValueSets element.
		''' </summary>
		Private _valueSets As New TCollection(Of GreatestCommonFactorValueSet)
#Region "Properties: Exercise Set"
		Private _exercisesPerRow As String = "Auto"
		<System.ComponentModel.Browsable(True)> _
		<System.ComponentModel.TypeConverter(GetType(TypeConverters.ConverterQuestionsPerRowLimited4))> _
		Public Overrides Property ExercisesPerRow() As String
			Get
				Return _exercisesPerRow
			End Get
			Set(ByVal value As String)
				_exercisesPerRow = value
			End Set
		End Property
#End Region
#Region "Properties: General"
		Private _rangeHigh As Integer = 100
		<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
		<System.ComponentModel.Browsable(True)> _
		Public Property RangeHigh() As Integer
			Get
				Return _rangeHigh
			End Get
			Set(value As Integer)
				_rangeHigh = value
			End Set
		End Property

		Private _rangeLow As Integer = 10
		<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
		<System.ComponentModel.Browsable(True)> _
		Public Property RangeLow() As Integer
			Get
				Return _rangeLow
			End Get
			Set(value As Integer)
				_rangeLow = value
			End Set
		End Property

		Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
		<System.ComponentModel.Browsable(True)> _
		<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
		Public Property Distribution() As DistributionEnumeration
			Get
				Return _distribution
			End Get
			Set(ByVal value As DistributionEnumeration)
				_distribution = value
			End Set
		End Property

		''' <summary>
		''' SetSolutions passes this to every value set before solving, so toggling it changes the
		''' factor lists without drawing new numbers.
		''' </summary>
		Private _includeOneAndNumber As Boolean = True
		<System.ComponentModel.Browsable(True)> _
		<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
		Public Property IncludeOneAndNumber() As Boolean
			Get
				Return _includeOneAndNumber
			End Get
			Set(ByVal value As Boolean)
				_includeOneAndNumber = value
			End Set
		End Property
#End Region
#Region "Overrides: Sub GetProperties()"
		Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
			If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

			Dim e As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

			e = GetInitialProperties(propGrid)

			prop = propGrid.AppendProperty(e, 2, "Answer Lines", Me, "AnswerLine", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
			prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
			prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

			' The range text is formatted in the current culture and matches the 1 to 999 bounds
			' of the RangeHigh and RangeLow validators.
			Dim sMin As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to "
			Dim sMax As String = 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
			Dim s As String = sMin & sMax

			prop = propGrid.AppendProperty(e, 1, "Range High", Me, "RangeHigh", "")
			prop.Property.Comment = "Sets the high end of the value range. Valid values: " & s
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(e, 1, "Range Low", Me, "RangeLow", "")
			prop.Property.Comment = "Sets the low end of the value range. Valid values: " & s
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(e, 3, "Distribution", Me, "Distribution", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
			' One row is given to each displayed value, here Normal and Balanced, so both radio
			' buttons are visible.
			prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
			prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			' Range and distribution carry the ExerciseSetGenerate tag, while this option carries
			' ExerciseSetUpdate, whose override here only reruns SetSolutions on the existing
			' pairs.
			prop = propGrid.AppendProperty(e, 2, "Include 1 and Number", Me, "IncludeOneAndNumber", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
			prop.Property.Comment = "Sets whether 1 and the original number are included in the factors."

			GetFinalProperties(propGrid)
		End Sub
#End Region
		Public Sub New()
			ElementName = "Numeration.GreatestCommonFactor"
			Name = "Greatest Common Factor"
			Instructions.Text = "Find the greatest common factor."
			HasAnswerBank = True
		End Sub

		''' <summary>
		''' Order matters: solutions need the value sets, exercises wrap the solved sets, and
		''' structures are built on those exercises before the base class finishes.
		''' </summary>
		Public Overrides Sub ExerciseSetGenerate()
			GenerateNewData()
			SetSolutions()
			CreateExercises()
			CreateStructure()
			MyBase.ExerciseSetGenerate()
		End Sub
		''' <summary>
		''' The value sets come from ReadElement, so no new data is drawn; solutions and exercises
		''' are rebuilt from the stored pairs.
		''' </summary>
		Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
			SetSolutions()
			CreateExercises()
			CreateStructure()
			RefreshStructure()
			MyBase.SetupAfterOpen(width)
		End Sub
		Public Overrides Sub Refresh()
			MyBase.Refresh()
			RefreshStructure()
		End Sub
		''' <summary>
		''' Only the answers depend on the changed option, so the existing pairs and exercises are
		''' kept.
		''' </summary>
		Public Overrides Sub ExerciseSetUpdate()
			SetSolutions()
			MyBase.ExerciseSetUpdate()
		End Sub


		Public Overrides Sub GenerateNewData()
			' generate valid sets of value

			Dim ranges As TCollection(Of DigitRange)
			Dim valueA As Integer
			Dim valueB As Integer
			Dim min As Integer = RangeLow
			Dim max As Integer = RangeHigh
			min = Utilities.CheckMinValue(min, max)
			ranges = Utilities.SetRanges(min, max)
			Dim attempt As Integer
			Dim maxTryBeforeExit As Integer = 200

			' The list must be cleared first because IsDuplicate compares each new pair against
			' it.
			_valueSets.Clear()
			DuplicateCount = 0

			' Each exercise gets at most 1001 passes of the loop below; duplicateTries counts
			' every pass, including passes rejected for zero or equal values.
			For x = 0 To NumberOfExercises - 1

				attempt = 0
				Dim duplicateTries As Integer = 0
				Do
					Dim newValueSet As New GreatestCommonFactorValueSet

					valueA = Utilities.GetDistributedRandomInteger(min, max, Distribution, ranges)
					valueB = Utilities.GetDistributedRandomInteger(min, max, Distribution, ranges)

					' Both numbers are rounded down to a multiple of the same small prime so the
					' pair usually shares that factor; e.g. 37 and 50 with r = 1 become 36 and 48,
					' GCF 12. Any other r leaves the values unchanged.
					Dim r As Integer = Utilities.GetRandomInteger(0, 5)
					Select Case r
						Case 0
							valueA = (valueA \ 2) * 2
							valueB = (valueB \ 2) * 2
						Case 1
							valueA = (valueA \ 3) * 3
							valueB = (valueB \ 3) * 3
						Case 2
							valueA = (valueA \ 5) * 5
							valueB = (valueB \ 5) * 5
						Case 3
							valueA = (valueA \ 7) * 7
							valueB = (valueB \ 7) * 7
						Case 4
							valueA = (valueA \ 11) * 11
							valueB = (valueB \ 11) * 11
					End Select

					' accept set if it doesn't already exist...

					If (valueA = 0 Or valueB = 0 Or valueA = valueB) AndAlso attempt < maxTryBeforeExit AndAlso duplicateTries < 1000 Then
						attempt += 1
					Else

						newValueSet.Value1 = valueA
						newValueSet.Value2 = valueB

						If IsDuplicate(newValueSet) = False Then
							_valueSets.Add(newValueSet)
							Exit Do
						Else

							' this point is reached
							' when no new unique combinations can be found

							If duplicateTries = 1000 Then
								_valueSets.Add(newValueSet)
								DuplicateCount += 1
							End If

						End If

					End If

					duplicateTries += 1

				Loop While duplicateTries <= 1000

			Next

			If DuplicateCount > 0 Then
				ShowDuplicates = True
			End If

		End Sub
		''' <summary>
		''' Order counts: (12, 18) and (18, 12) are treated as different sets.
		''' </summary>
		Private Function IsDuplicate(ByVal valueSet As GreatestCommonFactorValueSet) As Boolean
			' check if value set is duplicate (exists already)

			For x = 0 To _valueSets.Count - 1
				If _valueSets(x).Value1 = valueSet.Value1 _
				And _valueSets(x).Value2 = valueSet.Value2 _
				Then
					Return True
				End If
			Next
			Return False
		End Function
		Private Sub SetSolutions()
			For Each v As GreatestCommonFactorValueSet In _valueSets
				v.IncludeOneAndNumber = IncludeOneAndNumber
				v.CalculateSolution()
			Next
		End Sub

#Region " Create Exercises "
		Public Sub CreateExercises()
			Dim currentExercise As GreatestCommonFactorExercise

			Items.Clear()
			For x = 0 To _valueSets.Count - 1
				currentExercise = New GreatestCommonFactorExercise(_valueSets(x))
				currentExercise.ExerciseIndex = x
				Items.Add(currentExercise)
			Next
		End Sub
#End Region
#Region " Create Structure "
		Public Sub CreateStructure()
			For Each item As Items.Exercise In Items
				item.CreateStructure()
			Next
		End Sub
#End Region
#Region " RefreshStructure "
		''' <summary>
		''' Every exercise first gets the same alignment factor and formatting, and only then are
		''' dimensions calculated in a second pass.
		''' </summary>
		Public Sub RefreshStructure()
			Dim currencyAlignmentFactor As Integer

			currencyAlignmentFactor = AcquireCurrencyAlignmentFactor()

			For Each item As GreatestCommonFactorExercise In Items
				item.CurrencyAlignmentFactor = currencyAlignmentFactor
				item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
				item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			Next

			For Each item As GreatestCommonFactorExercise In Items
				item.CalculateDimensions()
			Next

		End Sub
#End Region
		''' <summary>
		''' The widest values and solution across all exercises decide the room left for factor
		''' lists. With columnWidth 300, values 60 and solution 40, itemWidth = 300 - 60 - 40 - 34 =
		''' 166, or 156 when there are several item columns.
		''' </summary>
		Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
			Dim w1 As Integer
			Dim w2 As Integer
			Dim w4 As Integer
			Dim itemWidth As Integer


			For Each item As GreatestCommonFactorExercise In Items
				If item.MaxValuesWidth > w4 Then w4 = item.MaxValuesWidth
				If item.MaxFactorsWidth > w1 Then w1 = item.MaxFactorsWidth
				If item.MaxSolutionWidth > w2 Then w2 = item.MaxSolutionWidth
			Next  'item

			If numberOfItemColumns > 1 Then
				itemWidth = (columnWidth - w4 - w2 - 4 - 30 - 10)
			Else
				itemWidth = (columnWidth - w4 - w2 - 4 - 30)
			End If

			' Giving every exercise the same values and solution widths lines those parts up from
			' row to row.
			For Each item As GreatestCommonFactorExercise In Items
				item.MaxValuesWidth = w4
				item.MaxSolutionWidth = w2
				item.ReCalculateDimensions(itemWidth)
			Next

			For Each item As GreatestCommonFactorExercise In Items
				item.CreateExpandedLines()
			Next

			SetAnswerLines()
		End Sub
		''' <summary>
		''' All exercises use the widest answer-label width so the answer lines line up; visibility
		''' follows the set-level AnswerLine option.
		''' </summary>
		Public Sub SetAnswerLines()
			Dim answerLineLabelWidth As Integer
			Dim w As Integer
			Dim showAnswerLine As Boolean

			showAnswerLine = AnswerLine		' exercise set

			For Each item As Items.Exercise In Items
				answerLineLabelWidth = item.AcquireAnswerLabelWidth()
				If answerLineLabelWidth > w Then w = answerLineLabelWidth
			Next

			For Each item As Items.Exercise In Items
				item.AnswerLineWidth = w
				item.SetAnswerLineVisibility(showAnswerLine)
			Next

		End Sub

		Public Overrides Sub Shuffle()
			Dim tempValueSet As New TCollection(Of GreatestCommonFactorValueSet)
			Dim tempExercise As New Items.ItemCollection
			Dim reorderedIntegers As TCollection(Of Integer)

			' One permutation is applied to both lists, so value set x and exercise x still match
			' after the move; e.g. order 2, 0, 1 puts old set 2 first.
			reorderedIntegers = Utilities.GetScrambledIntegers(_valueSets.Count)

			For x = 0 To _valueSets.Count - 1
				tempValueSet.Add(CType(_valueSets.Item(reorderedIntegers(x)).Clone, GreatestCommonFactorValueSet))
				tempExercise.Add(CType(Items.Item(reorderedIntegers(x)).Clone, Items.Exercise))
			Next

			_valueSets.Clear()
			Items.Clear()

			For Each t In tempValueSet
				_valueSets.Add(CType(t.Clone, GreatestCommonFactorValueSet))
			Next

			For Each item As Items.Exercise In tempExercise
				Items.Add(CType(item.Clone, Items.Exercise))
			Next

			' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
			' Each keeps its old index, the key of its own answer bank entry.
			CreateExercises()
			KeepExerciseIndexes(tempExercise)
			CreateStructure()
			RefreshStructure()

		End Sub

#Region " Document Procedures: Write Xml File "
		''' <summary>
		''' The set element holds its General properties, then the base class content, then a
		''' ValueSets element with one child per pair, which is the layout ReadElement expects.
		''' </summary>
		Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			writer.WriteStartElement(ElementName, "http://www.zallalor.com")
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteElement(writer)

			writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
			For Each t In _valueSets
				writer = t.WriteXml(writer)
			Next
			writer.WriteEndElement()

			writer.WriteEndElement()
			Return writer
		End Function
		Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteOptions(writer)
			Return writer
		End Function
#End Region
#Region " Document Procedures: Read Xml File "
		Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
			If Not iterator Is Nothing Then
				XmlUtilities.ReadProperties(iterator, Me, "General")
				MyBase.ReadElement(iterator)

				Dim i As XPathNodeIterator

				' Finds the first ValueSets element, moves onto it, and reads each child element
				' as one pair from that child's own elements.
				i = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
				i.MoveNext()
				i = i.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

				If i.Count > 0 Then
					While i.MoveNext
						Dim t As New GreatestCommonFactorValueSet
						t.ReadXml(i.Current.SelectChildren(XPathNodeType.Element))
						_valueSets.Add(t)
					End While
				End If

			End If
		End Sub
		Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
			If Not iterator Is Nothing Then
				XmlUtilities.ReadProperties(iterator, Me, "General")
				MyBase.ReadOptions(iterator)
			End If
		End Sub
#End Region
		''' <summary>
		''' Returns True only when the edit dialog is accepted, after the answer-bank entry keyed by
		''' the exercise index gets the recomputed formatted solution; otherwise the function
		''' returns Boolean's default, False.
		''' </summary>
		Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
			If Not item Is Nothing Then
				If item.ItemType = ItemTypeEnumeration.Exercise Then
					Dim e As GreatestCommonFactorExercise = TryCast(item, GreatestCommonFactorExercise)
					If Not e Is Nothing Then
						If e.Edit Then
							AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.AcquireFormattedSolution)
							Return True
						End If
					End If
				End If
			End If
		End Function

		Public Overrides Function Clone() As Object
			' MemberwiseClone copies only the reference to the value-set list, so the copy is
			' given a cloned list of its own before the base class finishes the clone.
			Dim c As GreatestCommonFactor = CType(MemberwiseClone(), GreatestCommonFactor)
			c._valueSets = CType(Me._valueSets.Clone(), TCollection(Of GreatestCommonFactorValueSet))
			c = CType(MyBase.Clone(c), GreatestCommonFactor)
			Return c
		End Function
	End Class
End Namespace
