' Builds a worksheet activity in which each exercise shows one polygon drawn at random from an
' editable list of polygon kinds. The list in PolygonItems feeds GenerateNewData, which fills
' ValueSets. SetSolutions then computes each set's answer for the chosen Task, CreateExercises
' wraps each set in a PolygonsExercise stored in Items at the same index, and CreateStructure and
' RefreshStructure build and lay out those exercises. Generating, reopening, changing the task and
' refreshing each rerun only the part of that chain they need, so ValueSets and Items must stay
' index-aligned. The class also saves and loads its state as XML and shows its settings in a
' property grid.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Geometry

    Public Class Polygons

        Inherits ExerciseSet

        ''' <summary>
        ''' Holds one value set per exercise: the set at index i backs the exercise at Items(i), and
        ''' the whole list is written out with the document.
        ''' </summary>
        Private _valueSets As New TCollection(Of PolygonsValueSet)()
        Public ReadOnly Property ValueSets() As TCollection(Of PolygonsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Defaults to Identify. The attribute below supplies the two labels the radio buttons
        ''' show. A change here only needs new answers, and recomputing answers is all
        ''' ExerciseSetUpdate does.
        ''' </summary>
        Private _task As PolygonsTaskEnumeration = PolygonsTaskEnumeration.Identify
        <Browsable(True), PropertyValueDisplayedAs(New String() {"Identify", "Identify, Sides, Vertices"})> _
        Public Property Task() As PolygonsTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal value As PolygonsTaskEnumeration)
                _task = value
            End Set
        End Property

        Private _selectPolygonItems As String = String.Empty
        ''' <summary>
        ''' Holds no data of its own. It gives the property grid a row with an edit button for
        ''' choosing which polygons are active.
        ''' </summary>
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property SelectPolygonItems() As String
            Get
                Return _selectPolygonItems
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _selectPolygonItems = value
            End Set
        End Property

        ''' <summary>
        ''' The list of polygon kinds with their Active flags. The first generation fills it with
        ''' defaults, the selector dialog edits it, and it is saved with both documents and options.
        ''' </summary>
        Private _polygonItems As New TCollection(Of PolygonItem)()
        Public ReadOnly Property PolygonItems() As TCollection(Of PolygonItem)
            Get
                Return _polygonItems
            End Get
        End Property

        ''' <summary>
        ''' The drawing size in hundredths of an inch, so the default of 160 is 1.6 inches. The grid
        ''' validator keeps the value between 50 and 500.
        ''' </summary>
        Private _polygonSize As Integer = 160
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object(1) {50, 500})> _
        Public Property PolygonSize() As Integer
            Get
                Return _polygonSize
            End Get
            Set(ByVal value As Integer)
                _polygonSize = value
            End Set
        End Property

        ''' <summary>
        ''' Adds this activity's rows between the shared rows from GetInitialProperties and
        ''' GetFinalProperties. Each Tag names the kind of update that an edit of that row calls
        ''' for.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then Throw (New ArgumentNullException("propGrid"))

            Dim e As PropertyEnumerator = Nothing
            Dim ep As PropertyEnumerator

            e = GetInitialProperties(propGrid)

            ep = propGrid.AppendProperty(e, 2, "Answer Lines", Me, "AnswerLine", "")
            ep.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            ep.Property.Value.Look = New PropertyCheckboxLook()
            ep.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            ep.Property.Comment = "Determines whether an answer line is provided for each exercise."

            ep = propGrid.AppendProperty(e, 3, "Task", Me, "Task", "")
            ep.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            ep.Property.Value.Look = New PropertyRadioButtonLook()
            ' Makes the radio-button row tall enough to show every option. With the two labels
            ' declared on Task, the row is two lines high.
            ep.Property.HeightMultiplier = ep.Property.Value.GetDisplayedValues().Length
            ep.Property.Comment = "Sets the task for this activity."
            ep.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            ep = propGrid.AppendProperty(e, 12, "Polygons", Me, "SelectPolygonItems", "")
            ep.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            ep.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            ep.Property.Comment = "Selects the active polygons."

            ep = propGrid.AppendProperty(e, 5, "Polygon Size", Me, "PolygonSize", "")
            ep.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ep.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            ep.Property.Comment = "Sets the size of the polygon in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

            GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' Sets the XML element name that WriteElement uses and the defaults a new activity starts
        ''' with.
        ''' </summary>
        Public Sub New()

            ElementName = "Geometry.Polygons"
            Name = "Polygons"
            Instructions.Text = "Identify the polygons."
            HasAnswerBank = True

        End Sub

        ''' <summary>
        ''' The order matters. Solutions need the new value sets, exercises wrap those sets, and
        ''' structures need the exercises, so each step must follow the one before it.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()

            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' After loading, ValueSets already come from the file, so no new data is drawn. Solutions,
        ''' exercises and structures are rebuilt from the loaded sets and laid out before the base
        ''' class finishes its setup.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)

        End Sub

        ''' <summary>
        ''' The base refresh runs first. The exercises are then laid out again with the current
        ''' fonts, colors and PolygonSize.
        ''' </summary>
        Public Overrides Sub Refresh()

            MyBase.Refresh()
            RefreshStructure()

        End Sub

        ''' <summary>
        ''' Only the answers depend on Task, so the same value sets and exercises are kept and only
        ''' their solutions are recomputed.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()

            SetSolutions()

            MyBase.ExerciseSetUpdate()

        End Sub

        ''' <summary>
        ''' Rebuilds the default list of 22 polygon kinds, from triangles up to decagons. Twelve are
        ''' set Active explicitly; the rest keep PolygonItem's default.
        ''' </summary>
        Private Sub LoadPolygonItems()

            PolygonItems.Clear()

            Dim newItem As PolygonItem = Nothing

            newItem = New PolygonItem()
            newItem.Name = "Equilateral Triangle"
            newItem.Active = True
            newItem.Sides = 3
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Isosceles Triangle"
            newItem.Active = True
            newItem.Sides = 3
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Right Triangle"
            newItem.Active = True
            newItem.Sides = 3
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Scalene Triangle"
            newItem.Active = True
            newItem.Sides = 3
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Square"
            newItem.Active = True
            newItem.Sides = 4
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Rectangle"
            newItem.Active = True
            newItem.Sides = 4
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Trapezoid"
            newItem.Active = True
            newItem.Sides = 4
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Parallelogram"
            newItem.Active = True
            newItem.Sides = 4
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Rhombus"
            newItem.Active = True
            newItem.Sides = 4
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Irregular Quadrilateral"
            newItem.Sides = 4
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Regular Pentagon"
            newItem.Active = True
            newItem.Sides = 5
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Irregular Pentagon"
            newItem.Sides = 5
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Regular Hexagon"
            newItem.Active = True
            newItem.Sides = 6
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Irregular Hexagon"
            newItem.Sides = 6
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Regular Heptagon"
            newItem.Sides = 7
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Irregular Heptagon"
            newItem.Sides = 7
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Regular Octagon"
            newItem.Active = True
            newItem.Sides = 8
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Irregular Octagon"
            newItem.Sides = 8
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Regular Nonagon"
            newItem.Sides = 9
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Irregular Nonagon"
            newItem.Sides = 9
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Regular Decagon"
            newItem.Sides = 10
            PolygonItems.Add(newItem)

            newItem = New PolygonItem()
            newItem.Name = "Irregular Decagon"
            newItem.Sides = 10
            PolygonItems.Add(newItem)

        End Sub

        ''' <summary>
        ''' Draws one polygon for each exercise from the active list entries and retries draws to
        ''' avoid repeats.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            ' An empty list, as in a new activity, is filled with the defaults before anything is
            ' drawn.
            If PolygonItems.Count = 0 Then

                LoadPolygonItems()

            End If

            ' Active entries are cloned into a separate list so that the random index picks only
            ' from eligible polygons. An entry whose clone is not a PolygonItem is left out.
            Dim activeItems As New TCollection(Of PolygonItem)()
            For Each sourceItem As PolygonItem In PolygonItems
                If sourceItem.Active Then
                    Try
                        Dim clonedItem As PolygonItem = CType(sourceItem.Clone(), PolygonItem)
                        activeItems.Add(clonedItem)
                    Catch e As InvalidCastException
                    End Try
                End If
            Next sourceItem
            ' If nothing is active, the method returns before clearing, so the previous value sets
            ' and exercises stay as they were.
            If activeItems.Count = 0 Then Return

            ValueSets.Clear()
            DuplicateCount = 0
            For i As Integer = 0 To NumberOfExercises - 1
                Dim count As Integer = 0
                ' Each exercise gets up to 1001 draws (count 0 through 1000), and the first draw
                ' that IsDuplicate does not match is kept. If every draw matches, the 1001st is
                ' added anyway and counted as a duplicate. Example: with two active polygons and
                ' three exercises, if the first two exercises hold both polygons and IsEqual
                ' matches them, the third exercise becomes a counted duplicate.
                While count <= 1000
                    Dim valueSet As New PolygonsValueSet()
                    Dim index As Integer = MyRandom.Next(0, activeItems.Count)
                    valueSet.Name = activeItems(index).Name
                    valueSet.Sides = activeItems(index).Sides

                    If Not IsDuplicate(valueSet) Then
                        ValueSets.Add(valueSet)

                        Exit While
                    ElseIf count = 1000 Then
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                    count += 1
                End While
            Next i

            ' This method only sets ShowDuplicates to True when duplicates were counted; it never
            ' sets it back to False.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Checks each set generated so far with PolygonsValueSet.IsEqual and returns False when
        ''' the list is empty.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As PolygonsValueSet) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1
                If ValueSets(i).IsEqual(valueSet) Then
                    Return True
                End If
            Next i
            Return False
        End Function

        ''' <summary>
        ''' Each value set computes its answer for the current Task. Call this after ValueSets or
        ''' Task changes.
        ''' </summary>
        Private Sub SetSolutions()

            For Each valueSet As PolygonsValueSet In ValueSets
                valueSet.CalculateSolution(Task)
            Next valueSet

        End Sub

        ''' <summary>
        ''' Discards all existing exercises and creates one per value set. Each exercise records its
        ''' position as ExerciseIndex, which EditItem uses to find its answer bank entry.
        ''' </summary>
        Public Sub CreateExercises()

            Items.Clear()

            For i As Integer = 0 To ValueSets.Count - 1
                Dim newExercise As New PolygonsExercise(ValueSets(i))
                newExercise.ExerciseIndex = i
                Items.Add(newExercise)
            Next

        End Sub

        ''' <summary>
        ''' Builds each exercise's visual structure, so Items must already be filled by
        ''' CreateExercises.
        ''' </summary>
        Public Sub CreateStructure()

            For Each currentExercise As Exercise In Items
                currentExercise.CreateStructure()
            Next currentExercise

        End Sub

        Public Sub RefreshStructure()

            ' The loop casts every item to PolygonsExercise, so Items is expected to hold only
            ' exercises created by CreateExercises.
            For Each currentExercise As PolygonsExercise In Items
                currentExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, PolygonSize)
                currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                currentExercise.CalculateDimensions()
            Next currentExercise

            ' Runs after the layout loop, so the answer line widths come from the refreshed
            ' exercises.
            SetAnswerLines()

        End Sub

        ''' <summary>
        ''' Gives every exercise the width of the widest answer label so all answer lines match.
        ''' With no items the width stays 0. The AnswerLine property decides whether the lines are
        ''' visible.
        ''' </summary>
        Public Sub SetAnswerLines()

            Dim maximumWidth As Integer
            For Each currentExercise As Exercise In Items
                Dim width As Integer = currentExercise.AcquireAnswerLabelWidth()
                If width > maximumWidth Then
                    maximumWidth = width
                End If
            Next currentExercise

            Dim flag As Boolean = AnswerLine

            For Each currentExercise As Exercise In Items
                currentExercise.AnswerLineWidth = maximumWidth
                currentExercise.SetAnswerLineVisibility(flag)
            Next currentExercise

        End Sub

        Public Overrides Sub Shuffle()

            Dim valueSetClones As New TCollection(Of PolygonsValueSet)()
            Dim exerciseClones As New ItemCollection()
            ' The same scrambled indices reorder both collections, so value set i and exercise i
            ' still belong together after shuffling.
            Dim indices As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            For i As Integer = 0 To ValueSets.Count - 1
                valueSetClones.Add(CType(ValueSets(indices(i)).Clone(), PolygonsValueSet))
                exerciseClones.Add(CType(Items(indices(i)).Clone(), Exercise))
            Next i

            ValueSets.Clear()
            Items.Clear()

            For Each valueSet As PolygonsValueSet In valueSetClones
                ValueSets.Add(CType(valueSet.Clone(), PolygonsValueSet))
            Next valueSet

            For Each currentExercise As Exercise In exerciseClones
                Items.Add(CType(currentExercise.Clone(), Exercise))
                ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
                CType(Items(Items.Count - 1), PolygonsExercise).ValueSet = ValueSets(Items.Count - 1)
            Next currentExercise

        End Sub

        ''' <summary>
        ''' MemberwiseClone shares references, so both collections are replaced with cloned ones and
        ''' the copy does not hold this instance's collection objects. The base class then copies
        ''' its own state onto the result.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim this As Polygons = CType(MemberwiseClone(), Polygons)
            this._valueSets = CType(ValueSets.Clone(), TCollection(Of PolygonsValueSet))
            this._polygonItems = New TCollection(Of PolygonItem)()
            For Each sourceItem As PolygonItem In PolygonItems
                this._polygonItems.Add(CType(sourceItem.Clone(), PolygonItem))
            Next sourceItem
            this = CType(MyBase.Clone(this), Polygons)

            Return this

        End Function

#Region "Class XML Persistence Methods"

        ''' <summary>
        ''' Writes the full activity inside one element named by ElementName: general properties,
        ''' base data, the polygon list and the generated value sets. ReadElement expects the
        ''' Polygons and ValueSets children in this layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("Polygons", "http://www.zallalor.com")
            For Each entry As PolygonItem In PolygonItems
                writer = entry.WriteXml(writer)
            Next entry
            writer.WriteEndElement()

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As PolygonsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next valueSet
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Writes settings only: properties, base options and the polygon list, with no value sets
        ''' and no enclosing element. ReadOptions therefore restores the choices but no exercises.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            writer.WriteStartElement("Polygons", "http://www.zallalor.com")
            For Each entry As PolygonItem In PolygonItems
                writer = entry.WriteXml(writer)
            Next entry
            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Restores what WriteElement wrote. Each list entry and value set is read from the
        ''' children of its element and appended to the current collections. SetupAfterOpen rebuilds
        ''' the exercises from ValueSets.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' The first descendant named Polygons in the namespace holds the list entries as child
            ' elements.
            Dim itemIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)
            itemIterator.MoveNext()

            itemIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)

            If itemIterator.Count > 0 Then
                While itemIterator.MoveNext()
                    Dim newItem As New PolygonItem()
                    Dim iter2 As XPathNodeIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
                    newItem.ReadXml(iter2)
                    PolygonItems.Add(newItem)
                End While
            End If

            Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()

            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                While valueSetIterator.MoveNext()
                    Dim valueSet As New PolygonsValueSet()
                    Dim iter As XPathNodeIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(iter)
                    ValueSets.Add(valueSet)
                End While
            End If

        End Sub

        ''' <summary>
        ''' Unlike ReadElement, this checks that a Polygons element exists before moving to it, so
        ''' options without a polygon list leave PolygonItems untouched.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

            Dim itemIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)
            If itemIterator.Count > 0 Then
                itemIterator.MoveNext()

                itemIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
                If itemIterator.Count > 0 Then
                    While itemIterator.MoveNext()
                        Dim newItem As New PolygonItem()
                        Dim iter2 As XPathNodeIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
                        newItem.ReadXml(iter2)
                        PolygonItems.Add(newItem)
                    End While
                End If
            End If
        End Sub

#End Region

#Region "Exercise Edit Methods"

        ''' <summary>
        ''' Edits only exercises. After a successful edit, the answer bank entry at the exercise's
        ''' ExerciseIndex is replaced with its new formatted solution so the bank and the exercise
        ''' agree.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean

            If item Is Nothing Then Return False
            If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

            Dim polygonExercise As PolygonsExercise = TryCast(item, PolygonsExercise)

            If polygonExercise IsNot Nothing Then
                If polygonExercise.Edit() Then
                    AnswerBank.ChangeAnswerBank(polygonExercise.ExerciseIndex, polygonExercise.AcquireFormattedSolution())
                    Return True
                End If
            End If

            Return False

        End Function

        ''' <summary>
        ''' Opens the polygon selector over the list. On OK, each check state is copied to the entry
        ''' at the same index, which relies on the selector listing items in PolygonItems order. An
        ''' indeterminate state leaves Active unchanged. Any OK regenerates the whole set.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean

            Using checkForm As New PolygonSelector(PolygonItems)

            Dim result As DialogResult = checkForm.ShowDialog()
            If result = System.Windows.Forms.DialogResult.OK Then

                For i As Integer = 0 To checkForm.CheckListValues.Items.Count - 1
                    If checkForm.CheckListValues.GetItemCheckState(i) = CheckState.Checked Then
                        PolygonItems(i).Active = True
                    ElseIf checkForm.CheckListValues.GetItemCheckState(i) = CheckState.Unchecked Then
                        PolygonItems(i).Active = False
                    End If
                Next i
                ExerciseSetGenerate()
                Return True
            End If
            End Using

            Return False

        End Function

#End Region

    End Class

End Namespace
