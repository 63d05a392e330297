' Builds and manages a set of rectangle-measuring exercises, each backed by one
' MeasuringRectanglesValueSet holding a random base width and height drawn from the configured
' ranges. Settings appear in a property grid and are saved as XML properties, while the value sets
' are saved under a ValueSets element and read back on load. ExerciseSetGenerate draws new data
' and SetupAfterOpen rebuilds from loaded data; both run SetSolutions before CreateExercises.
' ExerciseSetUpdate reruns only SetSolutions. Each exercise's ExerciseIndex is its answer bank
' key, which Shuffle preserves and EditItem uses.
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Items
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace Geometry
	Public Class MeasuringRectangles : Inherits ExerciseSet

		''' <summary>
		''' Kept parallel to Items: CreateExercises makes exercise i from value set i, and Shuffle
		''' reorders both alike.
		''' </summary>
		Private _valueSets As New TCollection(Of MeasuringRectanglesValueSet)
		''' <summary>
		''' Copied into every value set by GenerateNewData and SetDimensions; it must be one of the
		''' strings listed on the MeasureToNearest property.
		''' </summary>
		Private _measureToNearest As String = "cm"
		Private _perimeter As Boolean
		Private _area As Boolean
		''' <summary>
		''' The defaults give sizes from 50 to 200 in each direction. The grid validator limits each
		''' of the four bounds to 50 through 1300.
		''' </summary>
		Private _maxWidth As Integer = 200 '1/4 in  25 = 1/4 inch, 40 = 1 cm
		Private _minWidth As Integer = 50 '1/4 in
		Private _maxHeight As Integer = 200 '1/4 in
		Private _minHeight As Integer = 50 '1/4 in

#Region "Properties"


		Public ReadOnly Property ValueSets() As TCollection(Of MeasuringRectanglesValueSet)
			Get
				Return _valueSets
			End Get
		End Property


        ''' <summary>
        ''' These seven strings are the only choices the radio-button editor offers, and
        ''' GetProperties sizes the row from their count. They are the same strings
        ''' MeasuringLinesValueSet's Select Case handles.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("cm", "mm", "1""", "1/2""", "1/4""", "1/8""", "1/16""")> _
        Public Property MeasureToNearest() As String
            Get
                Return _measureToNearest
            End Get
            Set(ByVal value As String)
                _measureToNearest = value
            End Set
        End Property


        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property Perimeter() As Boolean
            Get
                Return _perimeter
            End Get
            Set(ByVal value As Boolean)
                _perimeter = value
            End Set
        End Property


        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property Area() As Boolean
            Get
                Return _area
            End Get
            Set(ByVal value As Boolean)
                _area = value
            End Set
        End Property


        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        Public Property MaxWidth() As Integer
            Get
                Return _maxWidth
            End Get
            Set(ByVal value As Integer)
                _maxWidth = value
            End Set
        End Property


        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        Public Property MinWidth() As Integer
            Get
                Return _minWidth
            End Get
            Set(ByVal value As Integer)
                _minWidth = value
            End Set
        End Property


        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        Public Property MaxHeight() As Integer
            Get
                Return _maxHeight
            End Get
            Set(ByVal value As Integer)
                _maxHeight = value
            End Set
        End Property


        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        Public Property MinHeight() As Integer
            Get
                Return _minHeight
            End Get
            Set(ByVal value As Integer)
                _minHeight = value
            End Set
        End Property

#End Region


        '****************************************************************************************
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            ' Every later step appends to the grid, so a missing grid is rejected at once.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim myMainIter As PropertyEnumerator = Nothing
            Dim myIter As PropertyEnumerator = Nothing


            ' Base-class properties come first and GetFinalProperties closes the list. The
            ' properties below are appended under the enumerator returned here.
            myMainIter = GetInitialProperties(propGrid)

            ' ===== General ===========================================================================
            myIter = propGrid.AppendProperty(myMainIter, 3, "Measure to Nearest", Me, "MeasureToNearest", "")
            myIter.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            myIter.Property.Value.Look = New PropertyRadioButtonLook
            ' One line per option: seven displayed values make the row seven lines tall, so every
            ' radio button shows.
            myIter.Property.HeightMultiplier = myIter.Property.Value.GetDisplayedValues.Length
            ' The unit and the four size limits are tagged for regeneration. Perimeter and Area
            ' are tagged for update, matching ExerciseSetUpdate, which reruns only SetSolutions.
            myIter.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myIter.Property.Comment = "Sets the measuring task."

            myIter = propGrid.AppendProperty(myMainIter, 2, "Perimeter", Me, "Perimeter", "")
            myIter.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myIter.Property.Value.Look = New PropertyCheckboxLook
            myIter.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            myIter.Property.Comment = "Sets the additional task of calculating the perimeter of the rectangle."

            myIter = propGrid.AppendProperty(myMainIter, 2, "Area", Me, "Area", "")
            myIter.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myIter.Property.Value.Look = New PropertyCheckboxLook
            myIter.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            myIter.Property.Comment = "Sets the additional task of calculating the area of the rectangle."

            Dim myIter2 As PropertyEnumerator = Nothing
            ' Width and Height each get a sub-category with a Minimum and a Maximum spin editor
            ' bound to the matching properties.
            myIter = propGrid.AppendSubCategory(myMainIter, 1, "Width")
            myIter2 = propGrid.AppendProperty(myIter, 5, "Minimum", Me, "MinWidth", "")
            myIter2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myIter2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myIter2.Property.Comment = "Sets the minimum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"
            myIter2 = propGrid.AppendProperty(myIter, 5, "Maximum", Me, "MaxWidth", "")
            myIter2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myIter2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myIter2.Property.Comment = "Sets the maximum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

            myIter = propGrid.AppendSubCategory(myMainIter, 1, "Height")
            myIter2 = propGrid.AppendProperty(myIter, 5, "Minimum", Me, "MinHeight", "")
            myIter2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myIter2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myIter2.Property.Comment = "Sets the minimum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"
            myIter2 = propGrid.AppendProperty(myIter, 5, "Maximum", Me, "MaxHeight", "")
            myIter2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myIter2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            myIter2.Property.Comment = "Sets the maximum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"


            GetFinalProperties(propGrid)

        End Sub
        '****************************************************************************************


		'*****************************************************************
		Public Sub New()

			MyBase.New()
            ' WriteElement opens an XML element with this name for the set.
            Me.ElementName = "Geometry.MeasuringRectangles"
			Me.Name = "Measuring Rectangles"
			Me.Instructions.Text = "Measure the rectangles."
			Me.HasAnswerBank = True
            Me.OkToPrintForLimited = True

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub ExerciseSetGenerate()

			' Order matters. Solutions are set on the fresh value sets before exercises are built
			' from them, and the exercises build their structure after that.
			Me.GenerateNewData()
			Me.SetSolutions()
			Me.CreateExercises()
			Me.CreateStructure()
			MyBase.ExerciseSetGenerate()

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

			' The value sets come from ReadElement, so their dimensions are recomputed with the
			' loaded MeasureToNearest first. The remaining steps repeat the generate path, plus a
			' formatting refresh.
			Me.SetDimensions()
			Me.SetSolutions()
			Me.CreateExercises()
			Me.CreateStructure()
			Me.RefreshStructure()
			MyBase.SetupAfterOpen(width)

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub Refresh()

			' The base refresh runs first, then fonts, numbering and sizes are reapplied to every
			' exercise.
			MyBase.Refresh()
			Me.RefreshStructure()

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub ExerciseSetUpdate()

			' Perimeter and Area are the only settings applied here, so toggling them needs no new
			' random data.
			Me.SetSolutions()
			MyBase.ExerciseSetUpdate()

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub GenerateNewData()

			Dim i As Integer
			Dim numLoops As Integer
			Dim valueSet As MeasuringRectanglesValueSet
			Dim width As Integer
			Dim height As Integer
			Dim maximumWidth As Integer
			Dim minimumWidth As Integer
			Dim maximumHeight As Integer
			Dim minimumHeight As Integer

			minimumWidth = Me.MinWidth
			maximumWidth = Me.MaxWidth
			minimumHeight = Me.MinHeight
			maximumHeight = Me.MaxHeight

			' The limits are copied to locals and each minimum goes through CheckMinValue against
			' its maximum before drawing. The property values themselves stay unchanged.
			minimumWidth = MyMath.Utilities.CheckMinValue(minimumWidth, maximumWidth)
			minimumHeight = MyMath.Utilities.CheckMinValue(minimumHeight, maximumHeight)

			' Earlier value sets are discarded, so each call starts from an empty list and a
			' duplicate count of zero.
			Me.ValueSets.Clear()

			Me.DuplicateCount = 0

			' One value set per exercise; a NumberOfExercises of zero or less skips the loop and
			' leaves ValueSets empty.
			For i = 0 To Me.NumberOfExercises - 1

				numLoops = 0

				Do

					valueSet = New MeasuringRectanglesValueSet
					' Random.Next excludes its upper bound, hence the + 1. With the defaults, each
					' side is drawn from 50 to 200 inclusive.
					width = Me.MyRandom.Next(minimumWidth, maximumWidth + 1)
					height = Me.MyRandom.Next(minimumHeight, maximumHeight + 1)

					valueSet.MeasureToNearest = Me.MeasureToNearest
					valueSet.BaseWidth = width
					valueSet.BaseHeight = height
					' SetDimensions must run before the duplicate check, because IsDuplicate
					' compares Width and Height, not the base values.
					valueSet.SetDimensions()

					'If unique
					If Me.IsDuplicate(valueSet) = False Then
						'Add it and terminate the Do loop
						Me.ValueSets.Add(valueSet)
						Exit Do
					Else
						'after some number of tries, accept it
						If numLoops = 1000 Then
							Me.ValueSets.Add(valueSet)
							Me.DuplicateCount += 1
						End If
					End If

					numLoops += 1

				Loop Until numLoops > 1000

			Next

			' Flags the set whenever at least one duplicate had to be accepted.
			If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

		End Sub
		'*****************************************************************


		'*****************************************************************
		Private Function IsDuplicate(ByVal valueSet As MeasuringRectanglesValueSet) As Boolean

			Dim i As Integer

			For i = 0 To Me.ValueSets.Count - 1
				' Each check scans every value set accepted so far. A match needs both Width and
				' Height equal, so an equal width with a different height is not a duplicate.
				If Me.ValueSets(i).Width = valueSet.Width And Me.ValueSets(i).Height = valueSet.Height Then
					Return True
				End If
			Next

			Return False

		End Function
		'*****************************************************************


		'*****************************************************************
		Private Sub SetDimensions()

			Dim vs As MeasuringRectanglesValueSet

			' The set's current unit is pushed into each value set before recomputing, so a
			' changed MeasureToNearest also reaches value sets read from file.
			For Each vs In Me.ValueSets
				vs.MeasureToNearest = Me.MeasureToNearest
				vs.SetDimensions()
			Next

		End Sub
		'*****************************************************************


		'*****************************************************************
		Private Sub SetSolutions()

			Dim vs As MeasuringRectanglesValueSet

			For Each vs In ValueSets
                ' Both task flags are copied into every value set before it recalculates, so no
                ' value set keeps flags from an earlier setting.
                vs.Area = Me.Area
                vs.Perimeter = Me.Perimeter
				vs.CalculatePerimeterArea()
			Next

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Sub CreateExercises()

			Dim i As Integer
            Dim ex As MeasuringRectanglesExercise

            ' destroy any pre-existing measuring rectangles
            Me.Items.Clear()

			For i = 0 To Me.ValueSets.Count - 1
                ex = New MeasuringRectanglesExercise(Me.ValueSets(i))
                ' The list position becomes the exercise's answer bank key, which EditItem later
                ' passes to ChangeAnswerBank.
                ex.ExerciseIndex = i
                Me.Items.Add(ex)
			Next

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Sub CreateStructure()

			Dim ex As Exercise

			' Items is iterated as the base Exercise type, so this works for any exercise the list
			' holds.
			For Each ex In Me.Items
				ex.CreateStructure()
			Next

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Sub RefreshStructure()

            Dim ex As MeasuringRectanglesExercise
			' The root font is 70 percent of the appearance font with the same family and style; a
			' 20 pt font gives 14 pt.
			Dim format As Font = Appearance.MyFont
			Dim size As Single = CSng(format.Size * 0.7)
			Dim rootFormat As New Font(format.FontFamily, size, format.Style)


			' The loop variable is typed MeasuringRectanglesExercise, so every item in Items must
			' be one; CreateExercises adds only that type.
			For Each ex In Me.Items
				ex.RefreshStructureFormat(format, rootFormat, Appearance.MyKeyColor)
                ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                ex.CalculateDimensions()
			Next

			' Only the font created here is disposed; the appearance font is not created in this
			' method. Exercises must not keep rootFormat after RefreshStructureFormat returns.
			rootFormat.Dispose()

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub Shuffle()

			Dim shuffledValueSets As New TCollection(Of MeasuringRectanglesValueSet)
			Dim exercises As New ItemCollection
			Dim indices As TCollection(Of Integer)
			Dim i As Integer
			Dim valueSet As MeasuringRectanglesValueSet
			Dim ex As Exercise

			' Position i takes the value set and the exercise at indices(i), so both lists are
			' reordered alike. For indices 2, 0, 1, the new first item is the old third.
			indices = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

			For i = 0 To Me.ValueSets.Count - 1
				shuffledValueSets.Add(CType(Me.ValueSets.Item(indices.Item(i)).Clone, MeasuringRectanglesValueSet))
                exercises.Add(CType(Me.Items.Item(indices.Item(i)).Clone, Exercise))
			Next

            ' Clearing and refilling from clones keeps the shuffled order; CreateExercises below
            ' rebuilds Items again from these value sets.
            Me.ValueSets.Clear()
            Me.Items.Clear()
			For Each valueSet In shuffledValueSets
				Me.ValueSets.Add(CType(valueSet.Clone, MeasuringRectanglesValueSet))
			Next
            For Each ex In exercises
                Me.Items.Add(CType(ex.Clone, Exercise))
            Next

            ' Exercises are rebuilt on the shuffled value sets so that each shares its value set.
            ' Each keeps its old index, the key of its own answer bank entry.
            Me.CreateExercises()
            Me.KeepExerciseIndexes(exercises)
            Me.CreateStructure()
            ' Structure and formatting are rebuilt because the exercises are new objects.
            Me.RefreshStructure()

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

			Dim vs As MeasuringRectanglesValueSet

			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			' Layout: General properties, then base-class data, then a ValueSets element with one
			' child per value set. ReadElement reads them back in this layout.
			writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteElement(writer)


			writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

			For Each vs In Me.ValueSets
				writer = vs.WriteXml(writer)
			Next

			writer.WriteEndElement() 'valueSets
			writer.WriteEndElement() 'ElementName

			Return writer

		End Function
		'*****************************************************************


		'*****************************************************************
		Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			' Options carry only the settings, not the value sets, so ReadOptions restores
			' settings without any generated rectangles.
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteOptions(writer)

			Return writer

		End Function
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

			If iterator IsNot Nothing Then

				' Settings are read before the value sets, so MeasureToNearest is already loaded
				' when SetupAfterOpen later recomputes dimensions.
				XmlUtilities.ReadProperties(iterator, Me, "General")
				MyBase.ReadElement(iterator)

				' Finds the first ValueSets element below the current node. MoveNext positions on
				' it, and each of its element children is one value set.
				Dim mrVSsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
				Dim vsIterator As XPathNodeIterator
				Dim vs As MeasuringRectanglesValueSet

				mrVSsIterator.MoveNext()
				mrVSsIterator = mrVSsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

				If mrVSsIterator.Count > 0 Then

					'for each valueSet
					' every value set read a new value set is created before it is read
					Do While mrVSsIterator.MoveNext

						vs = New MeasuringRectanglesValueSet
						' The value set's ReadXml receives the child elements of one value-set
						' element, not the element itself.
						vsIterator = mrVSsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

						vs.ReadXml(vsIterator)
						' Value sets are appended to the existing list without clearing it, so
						' this expects a set whose ValueSets list is still empty.
						Me.ValueSets.Add(vs)

					Loop

				End If

			End If

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

			If iterator IsNot Nothing Then
				XmlUtilities.ReadProperties(iterator, Me, "General")
				MyBase.ReadOptions(iterator)
			End If

		End Sub
		'*****************************************************************


		'*****************************************************************
		Public Overrides Function EditItem(ByVal item As Item) As Boolean

			If item IsNot Nothing Then
				' Only exercise items of this set's exercise type can be edited; anything else
				' returns False.
				If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim ex As MeasuringRectanglesExercise = TryCast(item, MeasuringRectanglesExercise)
                    If ex IsNot Nothing Then
                        If ex.Edit() Then
                            ' After a successful edit, the answer bank entry keyed by the
                            ' exercise's index is replaced with its new formatted solution.
                            Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                            Return True
                        End If
                    End If
                End If
            End If

            Return False

        End Function
        '*****************************************************************


        '****************************************************************
        Public Overrides Function Clone() As Object

            ' MemberwiseClone would share the value set collection, so the copy gets a cloned
            ' collection of its own. It is then passed to Clone(mrs) and that result is returned.
            Dim mrs As MeasuringRectangles = CType(Me.MemberwiseClone, MeasuringRectangles)

            mrs._valueSets = CType(Me.ValueSets.Clone, TCollection(Of MeasuringRectanglesValueSet))
            mrs = CType(Clone(mrs), MeasuringRectangles)

            Return mrs

        End Function
        '*******************************************************************

    End Class
End Namespace
