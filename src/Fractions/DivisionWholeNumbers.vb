' Builds a worksheet of division exercises that pair a whole number with a proper fraction, in
' either order. GenerateNewData draws the value sets, UpdateValueSets computes each solution,
' CreateExercises wraps value set i in exercise i, and CreateStructure and RefreshStructure lay
' the exercises out; ExerciseSetGenerate runs these steps in that order. Exercise i and value set
' i stay paired by position, and Shuffle, Clone and the answer bank depend on that pairing.
' Settings are shown in a property grid and saved to and read from XML together with the value
' sets.
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
	Public Class DivisionWholeNumbers
		Inherits DocData.ExerciseSet

		''' <summary>
		''' Holds one value set per exercise, in exercise order; Items is always rebuilt from this
		''' list.
		''' </summary>
		Private _valueSets As New MyCollections.TCollection(Of DivisionWholeNumbersValueSet)
		Private _task As TaskEnumeration = TaskEnumeration.WholeNumbersByFractions
		''' <summary>
		''' Pipe-separated list of allowed denominators, which GetRandomIntegerArray expands into
		''' the pool that GenerateNewData draws from.
		''' </summary>
		Private _denominators As String = "3|4|5|6|8"
		''' <summary>
		''' Whole numbers are drawn from RangeLow to RangeHigh inclusive, so the defaults give 1
		''' through 9.
		''' </summary>
		Private _rangeHigh As Integer = 9
		Private _rangeLow As Integer = 1

		Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of DivisionWholeNumbersValueSet)
			Get
				Return _valueSets
			End Get
		End Property

		<PropertyValueDisplayedAs("Whole Numbers by Fractions", "Fractions by Whole Numbers", "Mixed")> _
		<System.ComponentModel.Browsable(True)> _
		Public Property Task() As TaskEnumeration
			Get
				Return _task
			End Get
			Set(ByVal value As TaskEnumeration)
				_task = value
			End Set
		End Property

		<System.ComponentModel.Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor)), System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
		Public Property Denominators() As String
			Get
				Return _denominators
			End Get
			Set(ByVal value As String)
				_denominators = value
			End Set
		End Property

		<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999), System.ComponentModel.Browsable(True)> _
		Public Property RangeHigh() As Integer
			Get
				Return _rangeHigh
			End Get
			Set(ByVal value As Integer)
				_rangeHigh = value
			End Set
		End Property

		<System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999)> _
		Public Property RangeLow() As Integer
			Get
				Return _rangeLow
			End Get
			Set(ByVal value As Integer)
				_rangeLow = value
			End Set
		End Property

		Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
			If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

			Dim oPropEnum As PropertyEnumerator = Nothing
			Dim oPropEnumNoTest As PropertyEnumerator = Nothing
			Dim oPropEnumRanges As PropertyEnumerator = Nothing

			oPropEnum = GetInitialProperties(propGrid)
			oPropEnumNoTest = propGrid.AppendProperty(oPropEnum, 2, "Answer Lines", Me, "AnswerLine", "")
			oPropEnumNoTest.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			oPropEnumNoTest.Property.Value.Look = New PropertyCheckboxLook
			' Answer Lines carries the refresh tag, while Task, Denominators and both ranges carry
			' the generate tag because they change the drawn values.
			oPropEnumNoTest.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
			oPropEnumNoTest.Property.Comment = "Determines whether an answer line is provided for each exercise."

			oPropEnumNoTest = propGrid.AppendProperty(oPropEnum, 3, "Task", Me, "Task", "")
			oPropEnumNoTest.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			oPropEnumNoTest.Property.Value.Look = New PropertyRadioButtonLook
			' The Task attribute lists three displayed values, so the row is made three lines
			' tall, one line per radio button.
			oPropEnumNoTest.Property.HeightMultiplier = oPropEnumNoTest.Property.Value.GetDisplayedValues().Length
			oPropEnumNoTest.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
			oPropEnumNoTest.Property.Comment = "Sets the task for this activity."

			oPropEnumNoTest = propGrid.AppendProperty(oPropEnum, 1, "Denominators", Me, "Denominators", "")
			oPropEnumNoTest.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
			oPropEnumNoTest.Property.Comment = "Sets the possible denominator values."

			oPropEnumRanges = propGrid.AppendSubCategory(oPropEnum, 1, "Cardinal Numbers")
			' The bounds match the validators on RangeHigh and RangeLow and are formatted for the
			' current culture, giving "1 to 99,999" under en-US.
			Dim strCommentRanges As String = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (99999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
			oPropEnumNoTest = propGrid.AppendProperty(oPropEnumRanges, 1, "Range High", Me, "RangeHigh", "")
			oPropEnumNoTest.Property.Comment = "Sets the high end of the value range. Valid values: " & strCommentRanges
			oPropEnumNoTest.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
			oPropEnumNoTest = propGrid.AppendProperty(oPropEnumRanges, 1, "Range Low", Me, "RangeLow", "")
			oPropEnumNoTest.Property.Comment = "Sets the low end of the value range. Valid values: " & strCommentRanges
			oPropEnumNoTest.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

			GetFinalProperties(propGrid)
		End Sub

		Public Sub New()
			MyBase.New()
			ElementName = "Fractions.DivisionWholeNumbers"
			Name = "Division with Whole Numbers"
			Instructions.Text = "Divide."
			HasAnswerBank = True
		End Sub

		Public Overrides Sub ExerciseSetGenerate()
			' Solutions need value sets, exercises need solved value sets, and layout needs
			' exercises, so these steps cannot be reordered.
			GenerateNewData()
			UpdateValueSets()
			CreateExercises()
			CreateStructure()
			MyBase.ExerciseSetGenerate()
		End Sub

		Public Overrides Sub ExerciseSetUpdate()
			' Only the solutions are recomputed; the value sets and exercises are kept as they
			' are.
			UpdateValueSets()
			MyBase.ExerciseSetUpdate()
		End Sub

		Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
			' After a document is read, only the value sets exist, so the exercises and their
			' layout are rebuilt from them.
			CreateExercises()
			CreateStructure()
			RefreshStructure()
			MyBase.SetupAfterOpen(width)
		End Sub

		Public Overrides Sub Refresh()
			MyBase.Refresh()
			RefreshStructure()
		End Sub

		Public Overrides Sub GenerateNewData()
			Dim rndDen() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
			Dim denominator, numerator As Integer
			Dim blnDupCheck As Boolean
			Dim taskValue As Integer
			Dim fraction1, fraction2 As Fraction
			Dim temp As Integer
			Dim wholeNumber As Integer
			Dim cardNum As Integer
			Dim minRange, maxRange As Integer
			minRange = RangeLow
			maxRange = RangeHigh
			' The low bound is adjusted against the high bound before drawing, so that the random
			' range below stays usable.
			minRange = MyMath.Utilities.CheckMinValue(minRange, maxRange)

			ValueSets.Clear()
			DuplicateCount = 0
			Dim oVs As DivisionWholeNumbersValueSet

			For exer As Integer = 0 To NumberOfExercises - 1
				' Each exercise gets up to 1001 attempts to find a pair that does not repeat an
				' earlier exercise.
				For counter As Integer = 0 To 1000
					Select Case Task
						Case TaskEnumeration.WholeNumbersByFractions
							taskValue = 0
						Case TaskEnumeration.FractionsByWholeNumbers
							taskValue = 1
						Case TaskEnumeration.Mixed
							' Under Mixed, the order is chosen separately for each exercise: 0
							' divides the whole number by the fraction, and 1 divides the fraction
							' by the whole number.
							taskValue = MyRandom.Next(2)
					End Select
					numerator = 0
					wholeNumber = 0
					' The upper bound of Next is exclusive, so adding 1 makes RangeHigh itself
					' reachable.
					cardNum = MyRandom.Next(minRange, maxRange + 1)
					' The whole number is stored as a fraction with zero numerator and
					' denominator, and its value is carried as the cardinal number.
					fraction1 = New Fraction(wholeNumber, numerator, cardNum)
					denominator = rndDen(MyMath.Utilities.GetRandomCounter200)
					' temp lies between 1 and denominator minus 1, so the fraction is always
					' proper; with denominator 4 it is 1/4, 2/4 or 3/4.
					temp = MyRandom.Next(1, denominator)
					cardNum = 0
					fraction2 = New Fraction(temp, denominator, cardNum)

					'Always check for duplicates, except exercise 0.
					For dupes As Integer = 0 To exer - 1
						' Earlier sets are stored in their final order, so for task 1 the
						' candidate is compared with its two fractions swapped, the same way it
						' would be stored.
						If (taskValue = 0 And fraction1 = ValueSets.Item(dupes).Fraction1 And fraction2 = ValueSets.Item(dupes).Fraction2) Or (taskValue <> 0 And fraction2 = ValueSets.Item(dupes).Fraction1 And fraction1 = ValueSets.Item(dupes).Fraction2) Then
							blnDupCheck = True
							Exit For
						Else
							blnDupCheck = False
						End If
					Next

					If Not blnDupCheck Then
						oVs = New DivisionWholeNumbersValueSet
						' Task 0 stores the whole number first as the dividend, and task 1 stores
						' the fraction first.
						If taskValue = 0 Then
							oVs.Fraction1 = fraction1
							oVs.Fraction2 = fraction2
						Else
							oVs.Fraction1 = fraction2
							oVs.Fraction2 = fraction1
						End If
						oVs.Task = taskValue
						ValueSets.Add(oVs)
						Exit For
					Else 'Take last duplicate.
						' Only on the final attempt is a duplicate accepted; it is counted so the
						' document can report how many repeats it holds.
						If counter = 1000 Then
							oVs = New DivisionWholeNumbersValueSet
							If taskValue = 0 Then
								oVs.Fraction1 = fraction1
								oVs.Fraction2 = fraction2
							Else
								oVs.Fraction1 = fraction2
								oVs.Fraction2 = fraction1
							End If
							oVs.Task = taskValue
							ValueSets.Add(oVs)
							DuplicateCount += 1
						End If
					End If
				Next
			Next
			If DuplicateCount > 0 Then ShowDuplicates = True
		End Sub

		Private Sub UpdateValueSets()
			For Each vs As DivisionWholeNumbersValueSet In ValueSets
				vs.CalculateSolution()
			Next
		End Sub

		Public Sub CreateExercises()
			Me.Items.Clear()
			For i As Integer = 0 To ValueSets.Count - 1
				Dim oEx As New DivisionWholeNumbersExercise(ValueSets.Item(i))
				oEx.ExerciseIndex = i
				Me.Items.Add(oEx)
			Next
		End Sub

		Private Sub CreateStructure()
			For Each ex As Items.Exercise In Me.Items
				ex.CreateStructure()
			Next
		End Sub

		Private Sub RefreshStructure()
			Dim font As Drawing.Font = Appearance.MyFont
			' The small font is 70% of the main size, so 10 pt becomes 7 pt; it is disposed of at
			' the end of this method.
			Dim newSize As Single = CType((font.Size * 0.7), Single)
			Dim smallFont As Drawing.Font = New Drawing.Font(font.FontFamily, newSize, font.Style)

			For Each ex As DivisionWholeNumbersExercise In Me.Items
				ex.RefreshStructureFormat(font, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
				ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			Next

			' Answer label widths are measured only after the fonts have been applied, and
			' dimensions are calculated only after the line widths have been set.
			SetAnswerLines()

			For Each ex As DivisionWholeNumbersExercise In Me.Items
				ex.CalculateDimensions()
			Next
			smallFont.Dispose()
		End Sub

		Private Sub SetAnswerLines()
			' Every answer line gets the widest label width so that the lines align; with widths
			' of 40, 55 and 30, all three become 55. With no items, the width stays 0.
			Dim oldAlW, alW As Integer
			Dim blnAnswerLines As Boolean = Me.AnswerLine
			For Each ex As Items.Exercise In Me.Items
				alW = ex.AcquireAnswerLabelWidth()
				If alW > oldAlW Then oldAlW = alW
			Next
			For Each ex As Items.Exercise In Me.Items
				ex.AnswerLineWidth = oldAlW
				ex.SetAnswerLineVisibility(blnAnswerLines)
			Next
		End Sub

		Public Overrides Sub Shuffle()
			Dim scrambled As MyCollections.TCollection(Of Integer)
			Dim newVSList As New MyCollections.TCollection(Of DivisionWholeNumbersValueSet)
			Dim newEList As New Items.ItemCollection

			' scrambled is a permutation of the positions, and the value set and exercise at the
			' same position move together so they stay paired.
			scrambled = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

			For i As Integer = 0 To ValueSets.Count - 1
				newVSList.Add(CType(ValueSets.Item(scrambled.Item(i)).Clone(), DivisionWholeNumbersValueSet))
				newEList.Add(CType(Me.Items.Item(scrambled.Item(i)).Clone(), Items.Exercise))
			Next

			ValueSets.Clear()
			Me.Items.Clear()

			For Each vs As DivisionWholeNumbersValueSet In newVSList
				ValueSets.Add(CType(vs.Clone(), DivisionWholeNumbersValueSet))
			Next
			For Each ex As Items.Exercise In newEList
				Me.Items.Add(CType(ex.Clone(), Items.Exercise))
			Next

			' Exercises are rebuilt from the shuffled value sets so that each exercise shares its value
			' set. Each keeps its old index, the key of its own answer bank entry.
			CreateExercises()
			Me.KeepExerciseIndexes(newEList)
			CreateStructure()
			RefreshStructure()
		End Sub

		Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")
			' The options, the base element, and then a ValueSets element with one child per value
			' set are nested inside this element; ReadElement expects this same layout.
			writer.WriteStartElement(ElementName, "http://www.zallalor.com")
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteElement(writer)
			writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
			For Each vs As DivisionWholeNumbersValueSet In ValueSets
				writer = vs.WriteXml(writer)
			Next
			writer.WriteEndElement()
			writer.WriteEndElement() 'Earlier writer.WriteStartElement(ElementName)
			Return writer
		End Function

		Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteOptions(writer)
			Return writer
		End Function

		Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
			If iterator Is Nothing Then Exit Sub
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadElement(iterator)
			' Only the first ValueSets element found is read, and each of its child elements
			' becomes one value set.
			Dim vsIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			vsIterator.MoveNext()
			vsIterator = vsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

			If vsIterator.Count > 0 Then
				Dim vl As DivisionWholeNumbersValueSet
				Do While vsIterator.MoveNext
					Dim viterator As System.Xml.XPath.XPathNodeIterator
					vl = New DivisionWholeNumbersValueSet
					viterator = vsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
					vl.ReadXml(viterator)
					' Value sets are appended to whatever ValueSets already holds; SetupAfterOpen
					' then builds the exercises from them.
					ValueSets.Add(vl)
				Loop
			End If
		End Sub

		Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
			If iterator Is Nothing Then Exit Sub
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadOptions(iterator)
		End Sub

		Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
			If item Is Nothing Then Return False
			If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
			Dim oEx As DivisionWholeNumbersExercise = TryCast(item, DivisionWholeNumbersExercise)
			If oEx Is Nothing Then Return False
			If oEx.Edit Then
				' The answer bank entry is keyed by ExerciseIndex, which Shuffle preserves, so the
				' edited solution replaces that exercise's own entry.
				AnswerBank.ChangeAnswerBank(oEx.ExerciseIndex, oEx.AcquireFormattedSolution())
				Return True
			End If
			Return False
		End Function

		Public Overrides Function Clone() As Object
			Dim copy As DivisionWholeNumbers = CType(Me.MemberwiseClone(), DivisionWholeNumbers)
			copy._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of DivisionWholeNumbersValueSet))
			' The base Clone copies the items, and the loop below relies on item i corresponding
			' to value set i.
			copy = CType(Clone(copy), DivisionWholeNumbers)
			' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
			For i As Integer = 0 To copy.Items.Count - 1
				CType(copy.Items(i), DivisionWholeNumbersExercise)._valueSet = copy.ValueSets(i)
			Next
			Return copy
		End Function
	End Class
End Namespace
