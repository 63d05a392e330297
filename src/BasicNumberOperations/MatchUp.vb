' Builds a worksheet activity in which arithmetic problems are matched with their answers.
' Settings from a property grid drive the random drawing of operand pairs, which are grouped into
' value sets, one per exercise. Generation runs in a fixed order: draw the data, set the matching
' indexes, compute the solutions, wrap each value set in an exercise, then build each exercise's
' structure, and only then call the base exercise set. RefreshStructure then applies formatting,
' answer-line widths and dimensions, and it runs again after a file is opened and after a shuffle.
' Items(i) is always built from ValueSets(i), and the settings and value sets are saved to XML and
' read back from it.
Imports System.Xml, System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

Namespace BasicNumberOperations
Public Class MatchUp
	Inherits ExerciseSet

#Region " Variables and Properties "

	''' <summary>
	''' Holds one value set per exercise and is the source that CreateExercises builds Items from.
	''' Shuffle empties and refills it in a new order, and Clone gives each copy its own collection.
	''' </summary>
	Private _valueSets As New TCollection(Of MatchUpValueSet)
	Public ReadOnly Property ValueSets() As TCollection(Of MatchUpValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' The number of problems drawn into each value set. The grid limits it to 1 to 30, so with the
	''' default the single exercise holds ten problems.
	''' </summary>
	Private _numberOfMatchUps As Integer = 10
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
	 GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 30)> _
	Public Property NumberOfMatchUps() As Integer
		Get
			Return _numberOfMatchUps
		End Get
		Set(ByVal Value As Integer)
			_numberOfMatchUps = Value
		End Set
	End Property

	''' <summary>
	''' Read as a bit set by GetSelectedOperationArray: 1 is addition, 2 subtraction, 4
	''' multiplication and 8 division, so a value of 5 selects addition and multiplication.
	''' </summary>
	Private _operation As OperationEnumerations = OperationEnumerations.Addition
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute( _
	 New String() {"Addition", "Subtraction", "Multiplication", "Division"})> _
	Public Property Operation() As OperationEnumerations
		Get
			Return _operation
		End Get
		Set(ByVal Value As OperationEnumerations)
			_operation = Value
		End Set
	End Property

	''' <summary>
	''' The grid keeps each end of both operand ranges within 1 to 999, but nothing here makes low
	''' and high agree. GetOperationValuesCollection runs each low through CheckMinValue against its
	''' high before drawing.
	''' </summary>
	Private _firstValueRangeHigh As Integer = 20
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
	 GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
	Public Property FirstValueRangeHigh() As Integer
		Get
			Return _firstValueRangeHigh
		End Get
		Set(ByVal Value As Integer)
			_firstValueRangeHigh = Value
		End Set
	End Property

	Private _firstValueRangeLow As Integer = 1
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
	 GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
	Public Property FirstValueRangeLow() As Integer
		Get
			Return _firstValueRangeLow
		End Get
		Set(ByVal Value As Integer)
			_firstValueRangeLow = Value
		End Set
	End Property

	Private _secondValueRangeHigh As Integer = 20
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
	 GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
	Public Property SecondValueRangeHigh() As Integer
		Get
			Return _secondValueRangeHigh
		End Get
		Set(ByVal Value As Integer)
			_secondValueRangeHigh = Value
		End Set
	End Property

	Private _secondValueRangeLow As Integer = 1
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
	 GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
	Public Property SecondValueRangeLow() As Integer
		Get
			Return _secondValueRangeLow
		End Get
		Set(ByVal Value As Integer)
			_secondValueRangeLow = Value
		End Set
	End Property

	Private _matchingOptions As MatchingEnumeration = MatchingEnumeration.LettersAndLines
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute( _
	 New String() {"Letters", "Lines", "Letters and Lines"})> _
	Public Property MatchingOptions() As MatchingEnumeration
		Get
			Return _matchingOptions
		End Get
		Set(ByVal Value As MatchingEnumeration)
			_matchingOptions = Value
		End Set
	End Property

	''' <summary>
	''' Measured in hundredths of an inch, so the default of 700 is seven inches. RefreshStructure
	''' passes it to every exercise.
	''' </summary>
	Private _matchUpWidth As Integer = 700
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator( _
	 GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 100, 1400)> _
	Public Property MatchUpWidth() As Integer
		Get
			Return _matchUpWidth
		End Get
		Set(ByVal Value As Integer)
			_matchUpWidth = Value
		End Set
	End Property

	''' <summary>
	''' Places this class's settings between the base's initial and final grid properties. Count,
	''' operation and range changes are tagged ExerciseSetGenerate, which here redraws all data.
	''' Matching options are tagged ExerciseSetUpdate, whose override only resets indexes and
	''' solutions. Width is tagged DocumentRefresh.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

		If propGrid Is Nothing Then
			Throw New System.ArgumentNullException("propGrid")
		End If

		Dim parentEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim enumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		parentEnumerator = GetInitialProperties(propGrid)

		enumerator = propGrid.AppendProperty(parentEnumerator, 5, "Number of Match-Ups", Me, _
		 "NumberOfMatchUps", "")

		enumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		enumerator.Property.Comment = "Sets the number of match-up operations in each exercise. " & _
		 "Range 1 to 30."

		enumerator = propGrid.AppendProperty(parentEnumerator, 2, "Operation", Me, _
		 "Operation", "")

		enumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		enumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
		' Makes the row as tall as the number of choices, which gives four rows for the operation
		' checkboxes.
		enumerator.Property.HeightMultiplier = enumerator.Property.Value.GetDisplayedValues.Length
		enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		enumerator.Property.Comment = "Sets the operations. NOTE: If no operations are selected, " & _
		 "the activity will default to the addition operation."

		Dim childEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		enumerator = propGrid.AppendSubCategory(parentEnumerator, 1, "First Value")

		childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range High", Me, _
		 "FirstValueRangeHigh", "")

		childEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & _
		 "1 to 999."
		childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, _
		 "FirstValueRangeLow", "")

		childEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & _
		 "1 to 999."
		childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		enumerator = propGrid.AppendSubCategory(parentEnumerator, 1, "Second Value")

		childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range High", Me, _
		 "SecondValueRangeHigh", "")

		childEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & _
		 "1 to 999."
		childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		childEnumerator = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, _
		 "SecondValueRangeLow", "")

		childEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & _
		 "1 to 999."
		childEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		enumerator = propGrid.AppendProperty(parentEnumerator, 3, "Matching Options", Me, _
		 "MatchingOptions", "")

		enumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		enumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
		' Gives three rows here, one for each matching radio button.
		enumerator.Property.HeightMultiplier = enumerator.Property.Value.GetDisplayedValues.Length
		enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		enumerator.Property.Comment = "Sets how the matches are indicated."

		enumerator = propGrid.AppendProperty(parentEnumerator, 5, "Width", Me, "MatchUpWidth", "")

		enumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		enumerator.Property.Comment = "Sets the width of each match-up exercise in 100ths of an " & _
		 "inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 1400"
		enumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh

		GetFinalProperties(propGrid)

	End Sub

	''' <summary>
	''' With one exercise, generation produces a single value set of NumberOfMatchUps problems. No
	''' answer bank is used.
	''' </summary>
	Public Sub New()
		ElementName = "BasicNumberOperations.MatchUp"
		Name = "Match-Ups"
		Instructions.Text = "Match the answer with the question."
		HasAnswerBank = False
		NumberOfExercises = 1
		OkToPrintForLimited = True
	End Sub

#End Region

#Region " Generate "

	''' <summary>
	''' The order matters. Matching indexes and solutions are worked out on the newly drawn value
	''' sets before exercises are wrapped around them, and CreateExercises clears Items so that no
	''' earlier exercise is left behind.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()

		GenerateNewData()
		SetMatchingIndexes()
		SetSolutions()
		CreateExercises()
		CreateStructure()

		MyBase.ExerciseSetGenerate()

	End Sub

	''' <summary>
	''' After a file is opened the value sets come from ReadElement, so no new data or matching
	''' indexes are drawn. Solutions, exercises and structures are rebuilt from the sets that were
	''' read, and RefreshStructure applies the formatting before the base setup runs.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		SetSolutions()
		CreateExercises()
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub [Refresh]()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	''' <summary>
	''' Keeps the drawn operands and only reassigns the matching indexes and recomputes the
	''' solutions, which is all that a change to the matching options needs.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		SetMatchingIndexes()
		SetSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	Public Overrides Sub GenerateNewData()

		Dim selectedOperationsArray As New ArrayList()
		selectedOperationsArray = GetSelectedOperationArray()

		'This is a check to see if any operations were selected and in this activity it will be a
		'problem so I am sending it back
		If selectedOperationsArray.Count = 0 Then
			Return
		End If

		' DuplicateCount counts the problems that had to be accepted as duplicates across every
		' value set in this run. A count above zero turns ShowDuplicates on.
		ValueSets.Clear()
		DuplicateCount = 0

		Dim valueSet As MatchUpValueSet
		For i As Integer = 0 To NumberOfExercises - 1
			valueSet = New MatchUpValueSet()
			valueSet.AddOperationValuesCollection(GetOperationValuesCollection( _
			 selectedOperationsArray))
			ValueSets.Add(valueSet)
		Next

		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If

	End Sub

	''' <summary>
	''' Draws NumberOfMatchUps problems for one value set, trying to keep each one distinct from
	''' those already drawn. Each problem picks its own operation at random from the selected ones,
	''' so a single set can mix operations.
	''' </summary>
	Private Function GetOperationValuesCollection(ByVal selectedOperations As ArrayList) _
	 As TCollection(Of OperationValues)

		Dim operationValuesCollection As New TCollection(Of OperationValues)
		Dim OpArrayPos As Integer
		Dim selectedOperation As OperationEnumeration
		Dim currentValues As OperationValues
		Dim v1, v2 As Integer

		'Get the appropriate low/high ranges for the operation values
		Dim v1Low As Integer = FirstValueRangeLow()
		Dim v1High As Integer = FirstValueRangeHigh()
		Dim v2Low As Integer = SecondValueRangeLow()
		Dim v2High As Integer = SecondValueRangeHigh()

		'Check the ranges to make sure that they are correct
		v1Low = MathResourceStudio5.MyMath.Utilities.CheckMinValue(v1Low, v1High)
		v2Low = MathResourceStudio5.MyMath.Utilities.CheckMinValue(v2Low, v2High)

		'Begin generating the operations
		For k As Integer = 0 To NumberOfMatchUps - 1

			Dim countCheck As Integer = 0

			' Each problem gets up to 1001 attempts. An attempt that is not a duplicate is added
			' at once. On the attempt where countCheck is 1000, the duplicate is added anyway and
			' counted, countCheck then becomes 1001, and the Until condition ends the loop.
			Do
				'Get the random operation
				OpArrayPos = MyRandom.Next(0, selectedOperations.Count)
				selectedOperation = selectedOperations.Item(OpArrayPos)

				'Get the random values based on the Operation chosen and the value ranges
				currentValues = New OperationValues()

				Select Case selectedOperation
					Case OperationEnumeration.Addition
						v1 = MyRandom.Next(v1Low, v1High + 1)
						v2 = MyRandom.Next(v2Low, v2High + 1)
					Case OperationEnumeration.Subtraction
						' Redraws until the first value is at least the second, so the difference
						' is not negative. Up to 101 second values are tried for each of up to 101
						' first values. If no pair qualifies, the last pair drawn is kept.
						For x As Integer = 0 To 100
							v1 = MyRandom.Next(v1Low, v1High + 1)
							For y As Integer = 0 To 100
								v2 = MyRandom.Next(v2Low, v2High + 1)
								If v1 >= v2 Then Exit For
							Next y
							If v1 >= v2 Then Exit For
						Next x
					Case OperationEnumeration.Multiplication
						v1 = MyRandom.Next(v1Low, v1High + 1)
						v2 = MyRandom.Next(v2Low, v2High + 1)
					Case OperationEnumeration.Division
						v1 = MyRandom.Next(v1Low, v1High + 1)
						v2 = MyRandom.Next(v2Low, v2High + 1)
						' Makes the dividend a product of the two draws so the quotient is a whole
						' number. For example, draws of 6 and 4 give 24 ÷ 4 = 6. The dividend can
						' therefore be larger than FirstValueRangeHigh.
						v1 = v1 * v2
				End Select

				currentValues.Value1 = v1
				currentValues.Value2 = v2
				currentValues.Operation = selectedOperation

				If IsDuplicate(currentValues, operationValuesCollection) = False Then
					operationValuesCollection.Add(currentValues)
					Exit Do
				Else
					If countCheck = 1000 Then
						operationValuesCollection.Add(currentValues)
						DuplicateCount += 1
					End If
				End If

				countCheck += 1

			Loop Until countCheck > 1000

		Next k

		Return operationValuesCollection

	End Function

	''' <summary>
	''' Two problems count as the same only when both values and the operation match, in that order.
	''' So 3 + 4 and 4 + 3 are both allowed.
	''' </summary>
	Private Shared Function IsDuplicate(ByVal opValues As OperationValues, ByVal _
	 opValuesCollection As TCollection(Of OperationValues)) As Boolean

		For i As Integer = 0 To opValuesCollection.Count - 1
			If opValuesCollection(i).Value1 = opValues.Value1 And opValuesCollection(i).Value2 _
			 = opValues.Value2 And opValuesCollection(i).Operation = opValues.Operation Then
				Return True
			End If
		Next

		Return False

	End Function

	''' <summary>
	''' Each Select tests one bit by listing every value from 0 to 15 that has the bit set, and it
	''' adds operations in a fixed order. For example, 6 gives subtraction then multiplication. A
	''' value with no listed bits, such as 0 or anything above 15, falls back to addition alone.
	''' </summary>
	Private Function GetSelectedOperationArray() As ArrayList

		Dim selectedFlags As Integer
		Dim operationArray As New ArrayList()

		selectedFlags = CInt(Operation)

		Select Case selectedFlags
			Case 1, 3, 5, 7, 9, 11, 13, 15
				operationArray.Add(OperationEnumeration.Addition)
		End Select

		Select Case selectedFlags
			Case 2, 3, 6, 7, 10, 11, 14, 15
				operationArray.Add(OperationEnumeration.Subtraction)
		End Select

		Select Case selectedFlags
			Case 4, 5, 6, 7, 12, 13, 14, 15
				operationArray.Add(OperationEnumeration.Multiplication)
		End Select

		Select Case selectedFlags
			Case 8, 9, 10, 11, 12, 13, 14, 15
				operationArray.Add(OperationEnumeration.Division)
		End Select

		If operationArray.Count = 0 Then
			operationArray.Add(OperationEnumeration.Addition)
		End If

		Return operationArray

	End Function

#End Region

#Region " MatchUp Specific "

	''' <summary>
	''' Sets the matching indexes on each value set. It is called on generate and on update, but not
	''' after a file is opened.
	''' </summary>
	Private Sub SetMatchingIndexes()
		For Each valueSet As MatchUpValueSet In ValueSets
			valueSet.SetMatchingIndexes()
		Next
	End Sub

	Private Sub SetSolutions()
		For Each valueSet As MatchUpValueSet In ValueSets
			valueSet.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' Creates exactly one exercise per value set. ExerciseIndex is set to the exercise's position,
	''' and EditItem uses that index as the key when it updates the answer bank.
	''' </summary>
	Public Sub CreateExercises()

		'creates only the exercises that have to be here to Add String on them
		Items.Clear()
		Dim newExercise As MatchUpExercise

		For i As Integer = 0 To ValueSets.Count - 1
			newExercise = New MatchUpExercise(ValueSets(i))
			newExercise.ExerciseIndex = i
			Items.Add(newExercise)
		Next

	End Sub

	Public Sub CreateStructure()
		For Each currentExercise As Exercise In Items
			currentExercise.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Formatting goes first so that answer-label widths are read once fonts and width are applied.
	''' Dimensions come last, after SetAnswerLines has fixed each answer line's width.
	''' </summary>
	Public Sub RefreshStructure()

		For Each matchExercise As MatchUpExercise In Items
			matchExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, _
			 Appearance.MyKeyColor, MatchUpWidth, MatchingOptions)
			matchExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next

		SetAnswerLines()

		For Each matchExercise As MatchUpExercise In Items
			matchExercise.CalculateDimensions()
		Next

	End Sub

	''' <summary>
	''' Two passes: the first finds the widest answer label, and the second gives every exercise
	''' that width so the answer lines line up. With no items the width stays zero.
	''' </summary>
	Public Sub SetAnswerLines()

		Dim currentAnswerLabelWidth As Integer
		Dim maxAnswerLabelWidth As Integer

		Dim showAnswerLine As Boolean = AnswerLine
		Dim currentExercise As Exercise

		For Each currentExercise In Items
			currentAnswerLabelWidth = currentExercise.AcquireAnswerLabelWidth()
			If currentAnswerLabelWidth > maxAnswerLabelWidth Then
				maxAnswerLabelWidth = currentAnswerLabelWidth
			End If
		Next

		For Each currentExercise In Items
			currentExercise.AnswerLineWidth = maxAnswerLabelWidth
			currentExercise.SetAnswerLineVisibility(showAnswerLine)
		Next

	End Sub

	''' <summary>
	''' Reorders value sets and exercises with the same scrambled index list, so they stay paired.
	''' The exercises are then rebuilt on the shuffled sets, and the shuffled exercise clones go to
	''' KeepExerciseIndexes.
	''' </summary>
	Public Overrides Sub Shuffle()

		Dim valueSetsArray As New TCollection(Of MatchUpValueSet)
		Dim exerciseCollection As New ItemCollection()
		Dim scrambledInts As TCollection(Of Integer) = _
		 MathResourceStudio5.MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

		For i As Integer = 0 To ValueSets.Count - 1
			'add to arrays
			valueSetsArray.Add(CType(ValueSets(scrambledInts(i)).Clone, MatchUpValueSet))
			exerciseCollection.Add(CType(Items(scrambledInts(i)).Clone, Exercise))
		Next

		ValueSets.Clear()
		Items.Clear()

		For Each valueSet As MatchUpValueSet In valueSetsArray
			ValueSets.Add(CType(valueSet.Clone, MatchUpValueSet))
		Next

		For Each currentExercise As Exercise In exerciseCollection
			Items.Add(CType(currentExercise.Clone, Exercise))
		Next

		' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
		' Each keeps its old index, the key of its own answer bank entry.
		CreateExercises()
		KeepExerciseIndexes(exerciseCollection)
		CreateStructure()
		RefreshStructure()

	End Sub

	''' <summary>
	''' Writes this class's General properties and then the base element inside one element named by
	''' ElementName. After those comes a ValueSets wrapper that holds each value set in collection
	''' order, which is the layout ReadElement expects.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) _
	 As System.Xml.XmlTextWriter

		'check for nulls on incoming objects
		If writer Is Nothing Then
			Throw New System.ArgumentNullException("writer")
		End If

		'write start element
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")

		'write out properties associated only with this branch
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		'write out base properties
		writer = MyBase.WriteElement(writer)

		'write out other elements (collections)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each valueSet As MatchUpValueSet In ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()

		'write end element
		writer.WriteEndElement()

		Return writer

	End Function

	''' <summary>
	''' Saves only the settings, with no value sets, so a saved option set can be applied without
	''' carrying generated problems with it.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) _
	 As System.Xml.XmlTextWriter

		'check for nulls on incoming objects
		If writer Is Nothing Then
			Throw New System.ArgumentNullException("writer")
		End If

		'write out properties associated only with this branch
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		'write out base properties
		writer = MyBase.WriteOptions(writer)

		Return writer

	End Function

	''' <summary>
	''' Mirrors WriteElement by reading General properties, then base properties, then the value
	''' sets. Value sets are added without clearing the collection first, so the reading is meant
	''' for a fresh instance ahead of SetupAfterOpen.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

		If iterator Is Nothing = False Then

			'read in my properties
			XmlUtilities.ReadProperties(iterator, Me, "General")

			'read in base properties
			MyBase.ReadElement(iterator)

			'now read in any collections
			'ValueSets
			Dim matchUpValueSetsIterator As XPathNodeIterator = iterator.Current. _
			 SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			Dim matchUpValueSetIterator As XPathNodeIterator

			' Uses the first ValueSets element found under the current node. Each of its child
			' elements becomes one value set, read from that child's own child elements.
			matchUpValueSetsIterator.MoveNext()
			matchUpValueSetIterator = matchUpValueSetsIterator.Current.SelectChildren( _
			 XPathNodeType.Element)

			'place my collection into the temp collection for setup
			If matchUpValueSetIterator.Count > 0 Then
				Dim valueSet As MatchUpValueSet

				Do While matchUpValueSetIterator.MoveNext
					valueSet = New MatchUpValueSet()
					valueSet.ReadXml(matchUpValueSetIterator.Current.SelectChildren( _
					 XPathNodeType.Element))
					ValueSets.Add(valueSet)
				Loop
			End If

		End If

	End Sub

	''' <summary>
	''' Reads back only the settings written by WriteOptions and leaves the value sets unchanged.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

		If iterator Is Nothing = False Then

			'read in my properties
			XmlUtilities.ReadProperties(iterator, Me, "General")

			'read in base properties
			MyBase.ReadOptions(iterator)

		End If

	End Sub

	''' <summary>
	''' Returns True only when the item is a match-up exercise and its Edit call reports a change.
	''' In that case the answer bank entry keyed by its ExerciseIndex is replaced with the new
	''' formatted solution. In every other case the function ends with Boolean's default, False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean

		If item Is Nothing = False Then

			If item.ItemType = ItemTypeEnumeration.Exercise Then

				Dim editedExercise As MatchUpExercise = TryCast(item, MatchUpExercise)

				If editedExercise Is Nothing = False Then
					If editedExercise.Edit() = True Then
						AnswerBank.ChangeAnswerBank( _
						 editedExercise.ExerciseIndex, editedExercise. _
						 AcquireFormattedSolution())
						Return True
					End If
				End If

			End If

		End If

	End Function

	''' <summary>
	''' A memberwise copy alone would leave both objects sharing one value-set collection, so the
	''' copy is given a cloned collection before the items are cloned.
	''' </summary>
	Public Overrides Function Clone() As Object

		Dim activity As MatchUp = CType(Me.MemberwiseClone, MatchUp)

		'clone collections
		activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of MatchUpValueSet))

		'clone items
		activity = CType(Clone(activity), MatchUp)

		Return activity

	End Function

#End Region

End Class
End Namespace
