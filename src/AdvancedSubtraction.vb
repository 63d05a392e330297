' Generates, formats, saves and edits subtraction exercises, each held as a NumberGroup whose
' Numbers(0) is the minuend and Numbers(1) the subtrahend. GenerateNewData creates the empty
' two-number groups and GenerateNumberPairs fills their GeneratedValue from the minuend and
' subtrahend ranges, retrying to avoid duplicates and, when negatives are disallowed, negative
' differences. CreateExercises wraps each group in an AdvancedSubtractionExercise. SetRounding
' derives ModifiedValue from GeneratedValue, and SetDecimalPlaces reads that ModifiedValue, so
' SetRounding must run first; SetFormatting then sets padding and currency display. WriteElement
' and ReadElement round-trip the settings and the groups as XML.
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports VisualHint.SmartPropertyGrid

Public Class AdvancedSubtraction
	Inherits AdvancedOperations

#Region "Class Properties"

	''' <summary>
	''' Minuend settings: range, distribution and rounding flag, read by GenerateNumberPairs and
	''' SetRounding and shown in the grid by GetProperties.
	''' </summary>
	Private _minuend As New MinuendProperties
	Public Property Minuend() As MinuendProperties
		Get
			Return _minuend
		End Get
		Set(ByVal value As MinuendProperties)
			_minuend = value
		End Set
	End Property
	Private _subtrahend As New SubtrahendProperties
	Public Property Subtrahend() As SubtrahendProperties
		Get
			Return _subtrahend
		End Get
		Set(ByVal value As SubtrahendProperties)
			_subtrahend = value
		End Set
	End Property
	''' <summary>
	''' Passed with 100 to Utilities.GetDecimalPlaces in SetDecimalPlaces to build the table that
	''' decimal places are picked from; ignored while Currency is on.
	''' </summary>
	Private _decimals As String = CStr(0)
	<ComponentModel.Browsable(True),
	 ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)),
	 ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
	Public Property Decimals() As String
		Get
			Return _decimals
		End Get
		Set(ByVal value As String)
			_decimals = value
		End Set
	End Property
	Private _currency As Boolean
	<ComponentModel.Browsable(True),
	 PropertyValueDisplayedAs("", "")>
	Public Property Currency() As Boolean
		Get
			Return _currency
		End Get
		Set(ByVal value As Boolean)
			_currency = value
		End Set
	End Property
	''' <summary>
	''' When False, GenerateNumberPairs raises the minuend floor and retries pairs, and
	''' SetDecimalPlaces re-picks subtrahend places in horizontal layout.
	''' </summary>
	Private _allowNegativeDifferences As Boolean
	<PropertyValueDisplayedAs("", ""),
	 ComponentModel.Browsable(True)>
	Public Property AllowNegativeDifferences() As Boolean
		Get
			Return _allowNegativeDifferences
		End Get
		Set(ByVal value As Boolean)
			_allowNegativeDifferences = value
		End Set
	End Property

#End Region

#Region "SmartPropertyGrid"

	''' <summary>
	''' Appends the subtraction-specific rows to the section returned by GetSecondaryProperties,
	''' then the minuend and subtrahend rows, and finishes with GetFinalProperties.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim enumerator As PropertyEnumerator = Nothing
		Dim prop As PropertyEnumerator = Nothing
		enumerator = GetSecondaryProperties(propGrid)
		prop = propGrid.AppendProperty(enumerator, 6, "Currency", Me, "Currency", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		prop.Property.Value.Look = New PropertyCheckboxLook
		prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		prop.Property.Comment = "Determines whether exercises are formatted as currency."
		prop = propGrid.AppendProperty(enumerator, 8001, "Decimals", Me, "Decimals", "")
		prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		prop.Property.Comment = "Sets the number of decimal places in each number."
		' Currency forces two places in SetDecimalPlaces, so the Decimals row is disabled while it
		' is on.
		If Currency Then propGrid.EnableProperty(prop, False)
		prop = propGrid.AppendProperty(enumerator, 2, "Allow Negative Differences", Me, "AllowNegativeDifferences", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		prop.Property.Value.Look = New PropertyCheckboxLook
		' Tagged ExerciseSetGenerate rather than ExerciseSetUpdate because this flag changes how
		' values are generated, not only how they are displayed.
		prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		prop.Property.Comment = "Determines whether negative differences are allowed. If unchecked and the selected number ranges do not " _
		 & "support non-negative solutions, the range for the minuend will be adjusted to prevent negative differences."
		Minuend.GetProperties(propGrid, enumerator, "Minuend")
		Subtrahend.GetProperties(propGrid, enumerator, "Subtrahend")
		GetFinalProperties(propGrid)
	End Sub

#End Region

	Sub New()
		ElementName = "AdvancedSubtraction"
		Name = "Advanced Subtraction"
		Instructions.Text = My.Resources.InstructionsSubtraction
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' Discards existing groups and builds one group per exercise with exactly two Numbers, then
	''' fills them; every other method indexes Numbers(0) and Numbers(1).
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim group As NumberGroup
		Dim number As Number
		NumberSet.Groups.Clear()
		For Index As Integer = 0 To NumberOfExercises - 1
			group = New NumberGroup
			number = New Number
			group.Numbers.Add(number)
			number = New Number
			group.Numbers.Add(number)
			NumberSet.Groups.Add(group)
		Next
		GenerateNumberPairs()
	End Sub

	''' <summary>
	''' Picks a minuend and subtrahend for every group, counting groups for which no non-duplicate
	''' pair was found in DuplicateCount.
	''' </summary>
	Private Sub GenerateNumberPairs()
		Dim minuend As Long = Me.Minuend.RangeLow
		Dim subtrahend As Long = Me.Subtrahend.RangeLow
		Dim highestMinuend As Long = Me.Minuend.RangeHigh
		Dim highestSubtrahend As Long = Me.Subtrahend.RangeHigh
		Dim minuendDistribution As DistributionEnumeration = Me.Minuend.Distribution
		Dim subtrahendDistribution As DistributionEnumeration = Me.Subtrahend.Distribution
		Dim minuendRanges As TCollection(Of DigitRange)
		Dim subtrahendRanges As TCollection(Of DigitRange)
		Dim highestMinuendValue As Long
		Dim counter As Integer
		Dim group As NumberGroup
		Dim groupNumber As Integer
		Dim numberOne As Number
		Dim numberTwo As Number
		DuplicateCount = 0
		minuend = NumberSet.CheckMinValue(minuend, highestMinuend)
		subtrahend = NumberSet.CheckMinValue(subtrahend, highestSubtrahend)
		' Example: minuend range 5–20 and subtrahend range 10–30 give a minuend range of 10–20;
		' had the minuend high been 8, it would also become 10. The subtrahend can still exceed a
		' drawn minuend, so the retry loop below is still needed.
		If Not AllowNegativeDifferences AndAlso (minuend < subtrahend) Then 'adjust range for the minuend to prevent negatives
			minuend = subtrahend
			If highestMinuend < minuend Then highestMinuend = minuend
		End If
		' The digit ranges are built after the adjustment so random draws match the adjusted
		' bounds.
		minuendRanges = MyMath.Utilities.SetRanges(minuend, highestMinuend)
		subtrahendRanges = MyMath.Utilities.SetRanges(subtrahend, highestSubtrahend)
		For Each group In NumberSet.Groups
			numberOne = group.Numbers.Item(0)
			numberTwo = group.Numbers.Item(1)
			' Up to 1001 attempts per group to find a pair that CheckForDuplicates accepts; if all
			' fail, the last pair drawn stays and the group is counted as a duplicate.
			For counter = 0 To 1000
				If Not AllowNegativeDifferences Then
					' Up to 101 draws per attempt. When rounding is on, the comparison uses the
					' rounded minuend because SetRounding later replaces the displayed minuend
					' with that rounded value.
					For tries As Integer = 0 To 100
						numberOne.GeneratedValue = MyMath.Utilities.GetRandomLong(minuend, highestMinuend, minuendDistribution, minuendRanges)
						If Me.Minuend.Round Then
							highestMinuendValue = MyMath.Utilities.RoundToHighestValue(numberOne.GeneratedValue)
						Else
							highestMinuendValue = numberOne.GeneratedValue
						End If
						numberTwo.GeneratedValue = MyMath.Utilities.GetRandomLong(subtrahend, highestSubtrahend, subtrahendDistribution, subtrahendRanges)
						If highestMinuendValue - numberTwo.GeneratedValue >= 0 Then Exit For
						' After the last failed draw, the subtrahend equals the minuend so the
						' difference is zero.
						If tries = 100 Then numberTwo.GeneratedValue = highestMinuendValue 'default to the lowest possible value
					Next tries
				Else
					numberOne.GeneratedValue = MyMath.Utilities.GetRandomLong(minuend, highestMinuend, minuendDistribution, minuendRanges)
					numberTwo.GeneratedValue = MyMath.Utilities.GetRandomLong(subtrahend, highestSubtrahend, subtrahendDistribution, subtrahendRanges)
				End If
				' groupNumber identifies the current group to CheckForDuplicates, so it must
				' advance in step with the For Each.
				If Not NumberSet.CheckForDuplicates(groupNumber, group) Then Exit For
				If counter = 1000 Then DuplicateCount += 1
			Next
			groupNumber += 1
		Next
		' ShowDuplicates is only ever set to True here, never cleared.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Rebuilds Items from the current groups; ExerciseIndex is the position EditItem later uses to
	''' update the answer bank.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Dim newItem As Items.Item
		Items.Clear()
		For Index As Integer = 0 To NumberSet.Groups.Count - 1
			newItem = New AdvancedSubtractionExercise(NumberSet.Groups.Item(Index))
			CType(newItem, AdvancedSubtractionExercise).CalculateSolution()
			CType(newItem, AdvancedSubtractionExercise).ExerciseIndex = Index
			Items.Add(newItem)
		Next
	End Sub

	''' <summary>
	''' Currency gives every number two places. Vertical layout picks one value per group for both
	''' numbers. Horizontal layout picks separately for each number, re-picking the subtrahend when
	''' negatives are disallowed.
	''' </summary>
	Public Overrides Sub SetDecimalPlaces()
		Dim placesCounter, placesValue As Integer
		Dim placesArray As Integer() = Utilities.GetDecimalPlaces(Me.Decimals, 100)
		Dim multiplier, tempNumberOne, tempNumberTwo As Decimal
		If Me.Currency Then
			For Each group As NumberGroup In NumberSet.Groups
				For Each number As Number In group.Numbers
					number.DecimalPlaces = 2
				Next
			Next
		ElseIf Orientation = OrientationEnumeration.Vertical Then
			For Each group As NumberGroup In NumberSet.Groups
				group.VerticalOrientation = True
				placesValue = placesArray(Utilities.GetDecimalCounter)
				For Each number As Number In group.Numbers
					number.DecimalPlaces = placesValue
				Next
			Next
		Else
			For Each group As NumberGroup In NumberSet.Groups
				group.VerticalOrientation = False
				group.Numbers.Item(0).DecimalPlaces = placesArray(Utilities.GetDecimalCounter)
				If Not AllowNegativeDifferences Then
					' Scales ModifiedValue by its decimal places to compare real magnitudes.
					' Example: minuend 1234 with 2 places is 12.34; subtrahend 567 with 1 place is
					' 56.7, so it is re-picked, while 3 places gives 0.567, which is accepted.
					multiplier = CDec(0.1 ^ group.Numbers.Item(0).DecimalPlaces)
					tempNumberOne = group.Numbers.Item(0).ModifiedValue * multiplier
					placesCounter = 0
					Do 'safeguard against infinite loop
						group.Numbers.Item(1).DecimalPlaces = placesArray(Utilities.GetDecimalCounter)
						multiplier = CDec(0.1 ^ group.Numbers.Item(1).DecimalPlaces)
						tempNumberTwo = group.Numbers.Item(1).ModifiedValue * multiplier
						placesCounter += 1
						' After 50 picks the last choice stands, whatever its size.
						If placesCounter = 50 Then Exit Do
					Loop While tempNumberTwo > tempNumberOne
				Else
					group.Numbers.Item(1).DecimalPlaces = placesArray(Utilities.GetDecimalCounter)
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Recomputes ModifiedValue from GeneratedValue on every call, so toggling Round can be applied
	''' repeatedly without compounding.
	''' </summary>
	Public Overrides Sub SetRounding()
		For Each group As NumberGroup In NumberSet.Groups
			If Minuend.Round Then
				group.Numbers.Item(0).ModifiedValue = Utilities.RoundToHighestValue(group.Numbers.Item(0).GeneratedValue)
				group.Numbers(0).Rounded = True
			Else
				group.Numbers.Item(0).ModifiedValue = group.Numbers.Item(0).GeneratedValue
				group.Numbers(0).Rounded = False
			End If
			If Subtrahend.Round Then
				group.Numbers.Item(1).ModifiedValue = Utilities.RoundToHighestValue(group.Numbers.Item(1).GeneratedValue)
				group.Numbers(1).Rounded = True
			Else
				group.Numbers.Item(1).ModifiedValue = group.Numbers.Item(1).GeneratedValue
				group.Numbers(1).Rounded = False
			End If
		Next
	End Sub

	''' <summary>
	''' Every number gets decimal padding. In currency mode the subtrahend shows the currency format
	''' only in horizontal layout; vertically only the minuend is marked.
	''' </summary>
	Public Overrides Sub SetFormatting()
		For Each group As NumberGroup In NumberSet.Groups
			If Not Currency Then
				group.Numbers.Item(0).DecimalPadding = True
				group.Numbers.Item(0).Currency = False
				group.Numbers.Item(0).SetDecimalFormatting()
				group.Numbers.Item(1).DecimalPadding = True
				group.Numbers.Item(1).Currency = False
				group.Numbers.Item(1).SetDecimalFormatting()
			Else
				group.Numbers.Item(0).DecimalPadding = True
				group.Numbers.Item(0).Currency = True
				group.Numbers.Item(0).SetDecimalFormatting()
				If Orientation = OrientationEnumeration.Vertical Then
					group.Numbers.Item(1).DecimalPadding = True
					group.Numbers.Item(1).Currency = False
					group.Numbers.Item(1).SetDecimalFormatting()
				Else
					group.Numbers.Item(1).DecimalPadding = True
					group.Numbers.Item(1).Currency = True
					group.Numbers.Item(1).SetDecimalFormatting()
				End If
			End If
		Next
	End Sub

#Region "File Input and Output"

	''' <summary>
	''' Writes the settings, then the base class data, then one child per exercise inside Exercises,
	''' matching the order ReadElement reads them back in.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		XmlUtilities.WriteProperties(writer, Me.Minuend, "Minuend")
		XmlUtilities.WriteProperties(writer, Me.Subtrahend, "Subtrahend")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		For Each exercise As AdvancedSubtractionExercise In Items
			writer = exercise.WriteXml(writer)
		Next
		' The two end calls close Exercises and then the ElementName element opened at the start.
		writer.WriteEndElement() 'exercises
		writer.WriteEndElement() 'element
		Return writer
	End Function

	Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		XmlUtilities.WriteProperties(writer, Me.Minuend, "Minuend")
		XmlUtilities.WriteProperties(writer, Me.Subtrahend, "Subtrahend")
		writer = MyBase.WriteOptions(writer)
		Return writer
	End Function

	''' <summary>
	''' Returns silently on a null iterator. Restores settings, then rebuilds groups from the
	''' Exercises element, appending them to NumberSet.Groups without clearing it first.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
		XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend", "MinuendProperties")
		XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend", "SubtrahendProperties")
		MyBase.ReadElement(iterator)
		Dim iteratorExercises As XPathNodeIterator
		Dim groupIterator As XPathNodeIterator
		Dim group As NumberGroup
		Dim number As Number
		iteratorExercises = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
		iteratorExercises.MoveNext()
		iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
		If iteratorExercises.Count > 0 Then
			Do While iteratorExercises.MoveNext
				group = New NumberGroup
				groupIterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
				' Each child element becomes a Number: its first attribute is parsed as
				' GeneratedValue and its second as DecimalPlaces, so attribute order matters.
				' Invariant culture keeps parsing independent of the user's locale.
				Do While groupIterator.MoveNext
					number = New Number
					groupIterator.Current.MoveToFirstAttribute()
					number.GeneratedValue = Long.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
					groupIterator.Current.MoveToNextAttribute()
					number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
					group.Numbers.Add(number)
					' Moves the navigator back from the attribute to its element.
					groupIterator.Current.MoveToParent()
				Loop
				NumberSet.Groups.Add(group)
			Loop
		End If
	End Sub

	''' <summary>
	''' Same settings sequence as ReadElement, without exercise data.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
		XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend", "MinuendProperties")
		XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend", "SubtrahendProperties")
		MyBase.ReadOptions(iterator)
	End Sub

#End Region

#Region "Edit"

	''' <summary>
	''' Returns Nothing, which is False here, for a null item, a non-exercise, another exercise type
	''' or a cancelled edit. On success, the answer bank entry at ExerciseIndex is updated to the
	''' new formatted solution.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		If item Is Nothing Then Return Nothing
		If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return Nothing
		Dim exercise As AdvancedSubtractionExercise = TryCast(item, AdvancedSubtractionExercise)
		If exercise Is Nothing Then Return Nothing
		If Not exercise.Edit Then Return Nothing
		AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
		Return True
	End Function

#End Region

#Region "Duplicate"

	''' <summary>
	''' MemberwiseClone shares references, so NumberSet, Minuend and Subtrahend are replaced with
	''' their own clones before the result goes through the Clone(Object) overload.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim item As AdvancedSubtraction
		item = CType(MyBase.MemberwiseClone, AdvancedSubtraction)
		item.NumberSet = CType(Me.NumberSet.Clone, MyMath.NumberSet)
		item.Minuend = CType(Me.Minuend.Clone, MinuendProperties)
		item.Subtrahend = CType(Me.Subtrahend.Clone, SubtrahendProperties)
		item = CType(Clone(item), AdvancedSubtraction)
		Return item
	End Function

#End Region

End Class
