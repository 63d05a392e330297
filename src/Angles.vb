''' <summary>
''' Generates and manages a set of angle exercises, each built on a value set that holds a base
''' direction and a sweep in degrees. The options edited in the property grid (task, angle type,
''' increments and size) feed GenerateNewData, which fills ValueSets. SetSolutions then stamps the
''' task on each set and computes its answer, and CreateExercises wraps each set in an
''' AnglesExercise in Items. CreateStructure and RefreshStructure build and lay those exercises out.
''' Shuffle reorders value sets and items together, XML reading and writing carry the value sets,
''' and EditItem pushes edited answers into the answer bank.
''' </summary>
Public Class Angles
	Inherits DocData.ExerciseSet

	''' <summary>
	''' Holds the generated angles in exercise order; CreateExercises builds Items from it, so index
	''' e in one matches index e in the other.
	''' </summary>
	Private _valueSets As New MyCollections.TCollection(Of AnglesValueSet)

	'properties
	Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of AnglesValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' Copied into every value set by SetSolutions, so a change needs only new solutions, not new
	''' angles.
	''' </summary>
	Private _task As AnglesTaskEnumeration = AnglesTaskEnumeration.ClassifyAndMeasure
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Classify", "Measure", "Classify and Measure"}), ComponentModel.Browsable(True)> _
	Public Property Task() As AnglesTaskEnumeration
		Get
			Return _task
		End Get
		Set(ByVal value As AnglesTaskEnumeration)
			_task = value
		End Set
	End Property

	Private _angleType As AnglesEnumeration = AnglesEnumeration.InsideAndOutside
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Inside", "Outside", "Inside and Outside"})> _
	Public Property AngleType() As AnglesEnumeration
		Get
			Return _angleType
		End Get
		Set(ByVal value As AnglesEnumeration)
			_angleType = value
		End Set
	End Property

	''' <summary>
	''' Sets the step between possible sweeps in GenerateNewData; with the default, every sweep is a
	''' multiple of 5.
	''' </summary>
	Private _increments As AnglesIncrementEnumeration = AnglesIncrementEnumeration.Degrees5
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"1 Degree", "5 Degrees", "10 Degrees", "15 Degrees"})> _
	Public Property Increments() As AnglesIncrementEnumeration
		Get
			Return _increments
		End Get
		Set(ByVal value As AnglesIncrementEnumeration)
			_increments = value
		End Set
	End Property

	''' <summary>
	''' Drawing space for each angle, which the validator holds to 50 through 500; RefreshStructure
	''' passes it to every exercise.
	''' </summary>
	Private _angleSize As Integer = 160
	<ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 50, 500)> _
	Public Property AngleSize() As Integer
		Get
			Return _angleSize
		End Get
		Set(ByVal value As Integer)
			_angleSize = value
		End Set
	End Property

	''' <summary>
	''' Adds this set's entries between the shared ones from GetInitialProperties and
	''' GetFinalProperties. The tags sort edits by cost: Task is tagged for update, which here only
	''' reruns SetSolutions; angle type and increments are tagged for generation because they change
	''' the random ranges; answer lines and size only need a redraw.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

		If propGrid Is Nothing Then
			Throw New System.ArgumentNullException("propGrid")
		End If

		Dim g As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim p As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		g = Me.GetInitialProperties(propGrid)

		'Modify answerline property
		p = propGrid.AppendProperty(g, 2, "Answer Lines", Me, "AnswerLine", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		p.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
		p.Property.Comment = "Determines whether an answer line is provided for each exercise."

		p = propGrid.AppendProperty(g, 3, "Task", Me, "Task", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
		' One row per radio button, counted from the display names: three here, three for angle
		' type and four for increments.
		p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
		p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		p.Property.Comment = "Sets the specific task for this activity."

		p = propGrid.AppendProperty(g, 3, "Angle Type", Me, "AngleType", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
		p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
		p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		p.Property.Comment = "Sets the angle type."

		p = propGrid.AppendProperty(g, 3, "Increments", Me, "Increments", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
		p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
		p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		p.Property.Comment = "Sets the increment parameters for the generated angle degrees."

		p = propGrid.AppendProperty(g, 5, "Angle Size", Me, "AngleSize", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		p.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
		p.Property.Comment = "Sets the size of the space in which the angle is drawn in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

		Me.GetFinalProperties(propGrid)

	End Sub

	Public Sub New()
		Me.ElementName = "Angles"
		Me.Name = "Angles"
		' Matches the default task, classifying and measuring.
		Me.Instructions.Text = "Classify and measure the angles."
		Me.HasAnswerBank = True
		Me.OkToPrintForLimited = True
	End Sub

	''' <summary>
	''' Order matters: solutions need the new value sets, exercises wrap the solved sets, and
	''' structure needs the exercises; the base call runs last.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()

		Me.GenerateNewData()
		Me.SetSolutions()
		Me.CreateExercises()
		Me.CreateStructure()
		MyBase.ExerciseSetGenerate()

	End Sub

	''' <summary>
	''' Rebuilds exercises from whatever ValueSets already holds, without drawing new angles or
	''' recomputing solutions, then lays them out before the base setup.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

		Me.CreateExercises()
		Me.CreateStructure()
		Me.RefreshStructure()
		MyBase.SetupAfterOpen(width)

	End Sub

	''' <summary>
	''' Only re-lays out the existing exercises after the base refresh; no data or exercises are
	''' rebuilt.
	''' </summary>
	Public Overrides Sub Refresh()

		MyBase.Refresh()
		Me.RefreshStructure()

	End Sub

	''' <summary>
	''' Keeps the same angles and recomputes only the solutions, which is all a task change needs.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()

		Me.SetSolutions()
		MyBase.ExerciseSetUpdate()

	End Sub

	''' <summary>
	''' Draws one base and sweep per exercise. Inside sweeps stay below 180, outside sweeps above
	''' 180, and the mixed type spans both. The step scales the random factor: Inside at 5 degrees
	''' with Next(1, 36) giving 7 yields 35, and Outside at 15 degrees with Next(13, 24) giving 13
	''' yields 195.
	''' </summary>
	Public Overrides Sub GenerateNewData()

		Dim iAngleBase As Integer
		Dim iAngleSweep As Integer
		Dim duplicate As Boolean
		Me.ValueSets.Clear()
		Me.DuplicateCount = 0

		For e As Integer = 0 To Me.NumberOfExercises - 1

			' Counts rejected draws for this exercise only.
			Dim countDuplicate As Integer = 0

			Do

				Select Case Me.AngleType

					Case AnglesEnumeration.Inside

						Select Case Me.Increments
							Case AnglesIncrementEnumeration.Degrees1
								iAngleSweep = MyRandom.Next(1, 180)
							Case AnglesIncrementEnumeration.Degrees5
								iAngleSweep = MyRandom.Next(1, 36) * 5
							Case AnglesIncrementEnumeration.Degrees10
								iAngleSweep = MyRandom.Next(1, 18) * 10
							Case AnglesIncrementEnumeration.Degrees15
								iAngleSweep = MyRandom.Next(1, 12) * 15
							Case Else
								iAngleSweep = MyRandom.Next(1, 180)
						End Select

					Case AnglesEnumeration.Outside

						Select Case Me.Increments
							Case AnglesIncrementEnumeration.Degrees1
								iAngleSweep = MyRandom.Next(181, 360)
							Case AnglesIncrementEnumeration.Degrees5
								iAngleSweep = MyRandom.Next(37, 72) * 5
							Case AnglesIncrementEnumeration.Degrees10
								iAngleSweep = MyRandom.Next(19, 36) * 10
							Case AnglesIncrementEnumeration.Degrees15
								iAngleSweep = MyRandom.Next(13, 24) * 15
							Case Else
								iAngleSweep = MyRandom.Next(181, 360)
						End Select

					Case AnglesEnumeration.InsideAndOutside

						Select Case Me.Increments
							Case AnglesIncrementEnumeration.Degrees1
								iAngleSweep = MyRandom.Next(1, 360)
							Case AnglesIncrementEnumeration.Degrees5
								iAngleSweep = MyRandom.Next(1, 72) * 5
							Case AnglesIncrementEnumeration.Degrees10
								iAngleSweep = MyRandom.Next(1, 36) * 10
							Case AnglesIncrementEnumeration.Degrees15
								iAngleSweep = MyRandom.Next(1, 24) * 15
							Case Else
								iAngleSweep = MyRandom.Next(1, 360)
						End Select

				End Select

				' The base is one of four quarter-turn directions.
				Select Case MyRandom.Next(4)
					Case 0
						iAngleBase = 0
					Case 1
						iAngleBase = 90
					Case 2
						iAngleBase = 180
					Case 3
						iAngleBase = 270
				End Select

				' A draw is a duplicate only when both base and sweep equal an earlier set, so the
				' same sweep at another base is kept. For the first exercise this loop is empty
				' and duplicate keeps its initial False.
				For x As Integer = 0 To e - 1
					If iAngleBase = Me.ValueSets(x).AngleBase And iAngleSweep = Me.ValueSets(x).AngleSweep Then
						duplicate = True
						Exit For
					Else
						duplicate = False
					End If
				Next

				If Not duplicate Then
					Dim vs As New AnglesValueSet
					vs.AngleBase = iAngleBase
					vs.AngleSweep = iAngleSweep
					Me.ValueSets.Add(vs)
					Exit Do
				Else
					' After 1000 rejected draws, the next duplicate is kept and counted anyway;
					' countDuplicate then reaches 1001 and ends the loop, so every exercise gets
					' exactly one value set.
					If countDuplicate = 1000 Then
						Dim vs As New AnglesValueSet
						vs.AngleBase = iAngleBase
						vs.AngleSweep = iAngleSweep
						Me.ValueSets.Add(vs)
						Me.DuplicateCount += 1
					End If
					countDuplicate += 1
				End If

			Loop While countDuplicate <= 1000

		Next

		' Only turns the flag on; nothing here turns it off when there are no duplicates.
		If Me.DuplicateCount > 0 Then
			Me.ShowDuplicates = True
		End If

	End Sub

	''' <summary>
	''' Copies the current task into every value set before it solves itself, so the solutions
	''' follow the task setting.
	''' </summary>
	Private Sub SetSolutions()

		For Each vs As AnglesValueSet In Me.ValueSets
			vs.Task = Me.Task
			vs.CalculateSolution()
		Next

	End Sub

	''' <summary>
	''' Replaces all items with one exercise per value set, handing each exercise its own set;
	''' ExerciseIndex records that position.
	''' </summary>
	Public Sub CreateExercises()

		Me.Items.Clear()
		For e As Integer = 0 To Me.ValueSets.Count - 1
			Dim exer As New AnglesExercise(Me.ValueSets(e))
			exer.ExerciseIndex = e
			Me.Items.Add(exer)
		Next

	End Sub

	Public Sub CreateStructure()

		For Each e As Items.Exercise In Me.Items
			e.CreateStructure()
		Next

	End Sub

	''' <summary>
	''' For each exercise, the format and the number are applied before CalculateDimensions, so the
	''' sizes reflect them. Answer lines come last because their width is taken from the laid-out
	''' labels.
	''' </summary>
	Public Sub RefreshStructure()

		For Each e As AnglesExercise In Me.Items
			e.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.AngleSize)
			e.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
			e.CalculateDimensions()
		Next

		Me.SetAnswerLines()

	End Sub

	''' <summary>
	''' Two passes give every answer line the width of the widest answer label; for example, label
	''' widths 40, 55 and 30 give all three lines a width of 55. With no items, nothing changes.
	''' </summary>
	Public Sub SetAnswerLines()

		Dim e As Items.Exercise
		Dim showAnswerLine As Boolean = MyBase.AnswerLine
		Dim w As Integer
		Dim widest As Integer = 0

		For Each e In Me.Items
			w = e.AcquireAnswerLabelWidth
			If w > widest Then
				widest = w
			End If
		Next

		For Each e In Me.Items
			e.AnswerLineWidth = widest
			e.SetAnswerLineVisibility(showAnswerLine)
		Next

	End Sub

	''' <summary>
	''' One scrambled index list reorders both value sets and items, so each exercise stays paired
	''' with its value set.
	''' </summary>
	Public Overrides Sub Shuffle()

		' The copies are filled before the originals are cleared, because the originals are read
		' through the index list.
		Dim shuffledValueSets As New MyCollections.TCollection(Of AnglesValueSet)
		Dim shuffledItems As New Items.ItemCollection

		Dim shuffledIndices As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

		For e As Integer = 0 To Me.ValueSets.Count - 1
			shuffledValueSets.Add(DirectCast(Me.ValueSets(shuffledIndices(e)).Clone, AnglesValueSet))
			shuffledItems.Add(DirectCast(Me.Items(shuffledIndices(e)).Clone, Items.Exercise))
		Next

		Me.ValueSets.Clear()
		Me.Items.Clear()

		For Each vs As AnglesValueSet In shuffledValueSets
			Me.ValueSets.Add(DirectCast(vs.Clone, AnglesValueSet))
		Next

		For Each e As Items.Exercise In shuffledItems
			Me.Items.Add(DirectCast(e.Clone, Items.Exercise))
		Next

		' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
		' Each keeps its old index, the key of its own answer bank entry.
		Me.CreateExercises()
		Me.KeepExerciseIndexes(shuffledItems)
		Me.CreateStructure()
		Me.RefreshStructure()

	End Sub

	''' <summary>
	''' A null writer throws. The element holds the general properties, the base content and a
	''' ValueSets wrapper with one child per value set in order; ReadElement finds that wrapper by
	''' name.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

		If writer Is Nothing Then
			Throw New System.ArgumentNullException("writer")
		End If

		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each d As AnglesValueSet In Me.ValueSets
			writer = d.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()

		Return writer

	End Function

	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

		If writer Is Nothing Then
			Throw New System.ArgumentNullException("writer")
		End If

		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteOptions(writer)

		Return writer

	End Function

	''' <summary>
	''' A null iterator is ignored rather than rejected. Each element child of the ValueSets wrapper
	''' becomes a new value set, filled from its own child elements and added in document order.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

		If iterator Is Nothing Then
			Exit Sub
		End If

		XmlUtilities.ReadProperties(iterator, Me, "General")

		MyBase.ReadElement(iterator)

		Dim valueIter As Xml.XPath.XPathNodeIterator
		Dim iter As Xml.XPath.XPathNodeIterator

		iter = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		iter.MoveNext()
		iter = iter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

		If iter.Count > 0 Then

			Dim vs As AnglesValueSet

			While iter.MoveNext()

				vs = New AnglesValueSet
				valueIter = iter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
				vs.ReadXml(valueIter)
				Me.ValueSets.Add(vs)

			End While

		End If

	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

		If iterator Is Nothing Then
			Exit Sub
		End If

		XmlUtilities.ReadProperties(iterator, Me, "General")

		MyBase.ReadOptions(iterator)

	End Sub

	''' <summary>
	''' Handles only exercises of this set's type. After a confirmed edit, the answer bank entry
	''' keyed by the exercise index gets the new formatted solution, and True tells the caller the
	''' item changed.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

		If item Is Nothing Then
			Return False
		End If

		If Not item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
			Return False
		End If

		Dim ae As AnglesExercise = TryCast(item, AnglesExercise)

		If ae Is Nothing Then
			Return False
		End If

		If ae.Edit() Then
			Me.AnswerBank.ChangeAnswerBank(ae.ExerciseIndex, ae.AcquireFormattedSolution)
			Return True
		End If

		Return False

	End Function

	''' <summary>
	''' MemberwiseClone would leave the copy sharing the original's value set list, so the copy gets
	''' a cloned list before the base class finishes copying.
	''' </summary>
	Public Overrides Function Clone() As Object

		Dim cl As Angles = DirectCast(MyBase.MemberwiseClone, Angles)
		cl._valueSets = DirectCast(Me.ValueSets.Clone, MyCollections.TCollection(Of AnglesValueSet))
		cl = DirectCast(MyBase.Clone(cl), Angles)

		Return cl

	End Function

End Class
