' Builds and manages a set of single-quadrant coordinate-grid exercises. Each exercise holds a
' number of random integer points between zero and the configured axis maxima. GenerateNewData
' fills m_valueSets. CreateExercises wraps each value set in an exercise, CreateStructure builds
' each exercise's grid, and RefreshStructure applies formatting and then measures. That order
' matters because later steps read what earlier ones produced. The settings exposed in
' GetProperties are saved with the value sets by WriteElement and restored by ReadElement. After a
' load, SetupAfterOpen rebuilds the exercises from those value sets instead of generating new
' data.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace Coordinates

    ''' <summary>
    ''' SingleRectangularCoordinates
    ''' </summary>
    Public Class SingleRectangularCoordinates
        Inherits ExerciseSet

#Region " Member Variables "

        ''' <summary>
        ''' Holds one value set per exercise, in exercise order. Items is rebuilt from this list, so
        ''' the two must stay the same length and in the same order.
        ''' </summary>
        Private m_valueSets As New TCollection(Of SingleRectangularCoordinatesValueSet)

#End Region

#Region " Constructors "

        Public Sub New()

            ' WriteElement uses this as the tag name of the set's XML element.
            Me.ElementName = "Coordinates.SingleRectangularCoordinates"

            Me.Name = "Cartesian Coordinates - Single Quadrant"
            Me.Instructions.Text = "Fill in as indicated."
            Me.OkToPrintForLimited = True
            Me.NumberOfExercises = 4

            ' Default font for point labels and coordinates on the grid. Assigning it through the
            ' property also fills EditGridFont.
            Me.GridFont = FontUtilities.GetFontWithSafeStyle("Arial", 8.0!, FontStyle.Regular)

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Passed to each exercise's grid and table as an Integer to choose between the two
        ''' displayed task modes.
        ''' </summary>
        Private _task As SingleRectangularCoordinatesTaskEnumeration = SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints
        <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Identify Points", "Plot Points"})> _
        Public Property Task() As SingleRectangularCoordinatesTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal Value As SingleRectangularCoordinatesTaskEnumeration)
                _task = Value
            End Set
        End Property

        ''' <summary>
        ''' Largest grid size in hundredths of an inch, limited by the property grid to 200–800.
        ''' </summary>
        Private _gridSize As Integer = 300
        <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {200, 800})> _
        Public Property GridSize() As Integer
            Get
                Return _gridSize
            End Get
            Set(ByVal Value As Integer)
                _gridSize = Value
            End Set
        End Property

        ''' <summary>
        ''' Text form of GridFont, shown in the property grid in place of the Font object. It is
        ''' kept in step by the GridFont setter.
        ''' </summary>
        Private _editGridFont As String = String.Empty
        Public Property EditGridFont() As String
            Get
                Return _editGridFont
            End Get
            Set(ByVal Value As String)
                _editGridFont = Value
            End Set
        End Property

        Private _gridFont As Font
        <ComponentModel.Browsable(True)> _
        Public Property GridFont() As Font
            Get
                Return _gridFont
            End Get
            Set(ByVal Value As Font)
                ' Each assignment rebuilds the display text as "name, size, style". A Nothing font
                ' clears the text instead of failing.
                _gridFont = Value
                If _gridFont IsNot Nothing Then
                    EditGridFont = _gridFont.Name & ", " & CStr(_gridFont.Size) & ", " & _gridFont.Style.ToString
                Else
                    EditGridFont = String.Empty
                End If
            End Set
        End Property

        ''' <summary>
        ''' Points per exercise. The property grid limits it to 1–10, and GenerateNewData creates
        ''' this many points in each value set.
        ''' </summary>
        Private _numberOfPoints As Integer = 6
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 10}), _
        ComponentModel.Browsable(True)> _
        Public Property NumberOfPoints() As Integer
            Get
                Return _numberOfPoints
            End Get
            Set(ByVal Value As Integer)
                _numberOfPoints = Value
            End Set
        End Property

        ''' <summary>
        ''' Largest x value a random point may take. Each new value set records it, so changing it
        ''' only takes effect after regeneration.
        ''' </summary>
        Private _xAxisMaxValue As Integer = 9
        <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {4, 10})> _
        Public Property XAxisMaxValue() As Integer
            Get
                Return _xAxisMaxValue
            End Get
            Set(ByVal Value As Integer)
                _xAxisMaxValue = Value
            End Set
        End Property

        Private _yAxisMaxValue As Integer = 9
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {4, 10}), ComponentModel.Browsable(True)> _
        Public Property YAxisMaxValue() As Integer
            Get
                Return _yAxisMaxValue
            End Get
            Set(ByVal Value As Integer)
                _yAxisMaxValue = Value
            End Set
        End Property

        Private _showAxes As Boolean = True
        <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property ShowAxes() As Boolean
            Get
                Return _showAxes
            End Get
            Set(ByVal Value As Boolean)
                _showAxes = Value
            End Set
        End Property

        ''' <summary>
        ''' Vertical gap between point identity rows in hundredths of an inch, forwarded to each
        ''' exercise's table.
        ''' </summary>
        Private _pointIdentitySpacing As Integer = 0
        <ComponentModel.Browsable(True), _
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {0, 50})> _
        Public Property PointIdentitySpacing() As Integer
            Get
                Return _pointIdentitySpacing
            End Get
            Set(ByVal Value As Integer)
                _pointIdentitySpacing = Value
            End Set
        End Property

#End Region

#Region " GetProperties "

        ''' <summary>
        ''' Adds this set's own rows between the base class's initial and final property groups.
        ''' Each row's Tag decides what runs after an edit. Layout-only settings use
        ''' DocumentRefresh. The point count and axis maxima use ExerciseSetGenerate because they
        ''' are copied into the value sets when data is generated.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim tempPropEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            propEnum = GetInitialProperties(propGrid)

            tempPropEnum = propGrid.AppendProperty(propEnum, 5, "Point Identity Spacing", Me, "PointIdentitySpacing", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            tempPropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            tempPropEnum.Property.Comment = "Sets the vertical spacing between point identity rows in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 50."

            tempPropEnum = propGrid.AppendProperty(propEnum, 2, "Answer Lines", Me, "AnswerLine", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            tempPropEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            tempPropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            tempPropEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

            tempPropEnum = propGrid.AppendProperty(propEnum, 3, "Task", Me, "Task", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            tempPropEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Makes the row tall enough to show each radio option on its own line; Task has two
            ' displayed values.
            tempPropEnum.Property.HeightMultiplier = tempPropEnum.Property.Value.GetDisplayedValues.Length
            tempPropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            tempPropEnum.Property.Comment = "Sets the exercise task."

            tempPropEnum = propGrid.AppendProperty(propEnum, 4, "Number of Points", Me, "NumberOfPoints", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            tempPropEnum.Property.Comment = "Sets the number of coordinate points displayed. Valid values: 1 - 10."
            tempPropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Binds the text property rather than GridFont. The font itself is changed through
            ' EditElement1's dialog.
            tempPropEnum = propGrid.AppendProperty(propEnum, 12, "Grid Font", Me, "EditGridFont", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            tempPropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            tempPropEnum.Property.Comment = "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            tempPropEnum = propGrid.AppendProperty(propEnum, 4, "X Axis Maximum Value", Me, "XAxisMaxValue", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            tempPropEnum.Property.Comment = "Sets the maximum value of the x axis. Valid values: 4 - 9."
            tempPropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            tempPropEnum = propGrid.AppendProperty(propEnum, 4, "Y Axis Maximum Value", Me, "YAxisMaxValue", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            tempPropEnum.Property.Comment = "Sets the maximum value of the y axis. Valid values: 4 - 9."
            tempPropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            tempPropEnum = propGrid.AppendProperty(propEnum, 5, "Maximum Grid Size", Me, "GridSize", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            tempPropEnum.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
            tempPropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            tempPropEnum = propGrid.AppendProperty(propEnum, 2, "Show Axes Values", Me, "ShowAxes", "")
            tempPropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            tempPropEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            tempPropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            tempPropEnum.Property.Comment = "Determines whether the axes values are shown on the grid."

            ' Must run after all rows are appended so the base class's final rows come last.
            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region " Generate "

        ''' <summary>
        ''' Order is required. New value sets must exist before exercises wrap them, and exercises
        ''' must exist before their grids are built from those sets.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            Me.GenerateNewData()
            Me.CreateExercises()
            Me.CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

#End Region

#Region " Setup "

        ''' <summary>
        ''' No data is generated here, because ReadElement has already loaded the value sets.
        ''' Exercises and grids are rebuilt from them and formatted before the base setup runs with
        ''' the page width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            Me.CreateExercises()
            Me.CreateStructure()
            Me.RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

#End Region

#Region " Refresh "

        ''' <summary>
        ''' The base refresh runs first, then every exercise is re-formatted and re-measured.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            Me.RefreshStructure()
        End Sub

#End Region

#Region " ExerciseSetUpdate "

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region " GenerateNewData "

        ''' <summary>
        ''' Replaces all value sets and resets DuplicateCount. Each exercise gets up to 101 attempts
        ''' at a set that IsDuplicate does not reject. On the attempt where y is 100, the set is
        ''' kept anyway and counted as a duplicate. Each point similarly gets 11 tries (a from 0 to
        ''' 10) to avoid repeating a point already in its set; the 11th is kept even if repeated.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim x As Integer 'code counter
            Dim y As Integer
            Dim z As Integer
            Dim a As Integer
            Dim newCoordinate As SingleRectangularCoordinate = Nothing
            Dim newCoordinates As TCollection(Of SingleRectangularCoordinate) = Nothing
            Dim newValueSet As SingleRectangularCoordinatesValueSet

            ' Clearing first keeps IsDuplicate from comparing against sets from a previous
            ' generation.
            Me.m_valueSets.Clear()
            Me.DuplicateCount = 0

            For x = 0 To Me.NumberOfExercises - 1
                newValueSet = New SingleRectangularCoordinatesValueSet
                y = 0

                ' The points collection is rebuilt on every attempt, so a rejected set leaves
                ' nothing behind.
                Do
                    newCoordinates = New TCollection(Of SingleRectangularCoordinate)
                    For z = 0 To Me.NumberOfPoints - 1
                        newCoordinate = New SingleRectangularCoordinate
                        For a = 0 To 10
                            ' The upper bound is the axis maximum plus one. With an exclusive
                            ' upper bound this gives 0 through the maximum, for example 0–9 for
                            ' the default 9.
                            newCoordinate.CoordinateX = MyRandom.Next(0, Me.XAxisMaxValue + 1)
                            newCoordinate.CoordinateY = MyRandom.Next(0, Me.YAxisMaxValue + 1)
                            If Not Me.IsDuplicateCoordinate(newCoordinate, newCoordinates) Then
                                newCoordinates.Add(newCoordinate)
                                Exit For
                            Else
                                ' When a is 10, all 11 draws were repeats, so the last one is
                                ' added to keep the point count exact.
                                If a = 10 Then
                                    newCoordinates.Add(newCoordinate)
                                End If
                            End If
                        Next
                    Next
                    ' The axis maxima are stored with the set so each exercise keeps the range it
                    ' was generated with.
                    newValueSet.Coordinates = newCoordinates
                    newValueSet.XAxisMaxValue = Me.XAxisMaxValue
                    newValueSet.YAxisMaxValue = Me.YAxisMaxValue

                    If Not Me.IsDuplicate(newValueSet) Then
                        Me.m_valueSets.Add(newValueSet)
                        Exit Do
                    Else
                        ' Attempt index 100 is the last one. After the increment, y becomes 101,
                        ' which ends the loop with the set added.
                        If y = 100 Then
                            Me.m_valueSets.Add(newValueSet)
                            Me.DuplicateCount += 1
                        End If
                    End If

                    y += 1
                Loop Until y = 101

            Next

            ' ShowDuplicates is only set here, never cleared. A later generation with no
            ' duplicates leaves it as it was.
            If Me.DuplicateCount > 0 Then
                Me.ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Linear search by value. Returns True if any point in the collection has the same x and
        ''' y. An empty collection returns False.
        ''' </summary>
        Private Function IsDuplicateCoordinate(ByVal coordinate As SingleRectangularCoordinate, ByVal coordinates As TCollection(Of SingleRectangularCoordinate)) As Boolean
            Dim x As Integer

            For x = 0 To coordinates.Count - 1
                If coordinates(x).CoordinateX = coordinate.CoordinateX AndAlso coordinates(x).CoordinateY = coordinate.CoordinateY Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Compares the candidate with every stored set index by index. It returns True as soon as
        ''' any single position holds the same point in both. For example, if stored set 0 starts
        ''' with (3,4) and the candidate also starts with (3,4), the candidate is rejected even if
        ''' all its other points differ.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As SingleRectangularCoordinatesValueSet) As Boolean
            Dim x As Integer
            Dim y As Integer

            For x = 0 To Me.m_valueSets.Count - 1
                For y = 0 To Me.m_valueSets(x).Coordinates.Count - 1
                    If Me.m_valueSets(x).Coordinates(y).CoordinateX = valueSet.Coordinates(y).CoordinateX AndAlso Me.m_valueSets(x).Coordinates(y).CoordinateY = valueSet.Coordinates(y).CoordinateY Then
                        Return True
                    End If
                Next
            Next

            Return False
        End Function

#End Region

#Region " CreateExercises "

        ''' <summary>
        ''' Rebuilds Items from m_valueSets. It runs after generation and after a file load.
        ''' </summary>
        Public Sub CreateExercises()
            Dim x As Integer 'code counter

            'Do not incorporate the structure - SetupAfterOpen() or ExerciseSetGenerate() handles that.
            Me.Items.Clear()
            Dim newExercise As SingleRectangularCoordinatesExercise

            For x = 0 To Me.m_valueSets.Count - 1
                ' The solution is calculated before the exercise is created, so the exercise wraps
                ' a set that is already solved.
                Me.m_valueSets(x).CalculateSolution()
                newExercise = New SingleRectangularCoordinatesExercise(Me.m_valueSets(x))
                ' The position in the set is stored so EditItem can update the matching AnswerBank
                ' entry.
                newExercise.ExerciseIndex = x
                Me.Items.Add(newExercise)
            Next

        End Sub

#End Region

#Region " CreateStructure "

        ''' <summary>
        ''' Builds each exercise's grid from its value set. Only formatting is left for
        ''' RefreshStructure.
        ''' </summary>
        Public Sub CreateStructure()
            For Each coordinatesExercise As SingleRectangularCoordinatesExercise In Me.Items
                coordinatesExercise.CreateStructure()
            Next
        End Sub

#End Region

#Region " RefreshStructure "

        ''' <summary>
        ''' All exercises are formatted before any is measured, because CalculateDimensions reads
        ''' the grid and table sizes that formatting produces.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim coordinatesExercise As SingleRectangularCoordinatesExercise

            For Each coordinatesExercise In Me.Items
                coordinatesExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.GridSize, Me.ShowAxes, Me.Task, Me.PointIdentitySpacing, Me.GridFont)
                coordinatesExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next

            For Each coordinatesExercise In Me.Items
                coordinatesExercise.CalculateDimensions()
            Next

            ' Answer-line visibility is applied last, after formatting has rebuilt the tables.
            Me.SetAnswerLines()
        End Sub

#End Region

#Region " SetAnswerLines "

        Public Sub SetAnswerLines()
            For Each currentExercise As Exercise In Me.Items
                currentExercise.SetAnswerLineVisibility(Me.AnswerLine)
            Next
        End Sub

#End Region

#Region " Shuffle "

        ''' <summary>
        ''' Reorders value sets and exercises with the same scrambled index list, so value set i
        ''' still belongs to exercise i. The reordered clones are collected first, then both lists
        ''' are cleared and refilled with fresh clones.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim valueSets As New TCollection(Of SingleRectangularCoordinatesValueSet)
            Dim shuffledExercises As New ItemCollection
            ' The list holds each index from 0 to Count minus 1 once, in scrambled order.
            Dim newOrderList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.m_valueSets.Count)
            Dim i As Integer

            For i = 0 To Me.m_valueSets.Count - 1
                valueSets.Add(DirectCast(Me.m_valueSets(newOrderList(i)).Clone, SingleRectangularCoordinatesValueSet))
                shuffledExercises.Add(DirectCast(Me.Items(newOrderList(i)).Clone, Exercise))
            Next

            ' Both lists can be cleared safely because the temporary collections hold independent
            ' clones.
            Me.m_valueSets.Clear()
            Me.Items.Clear()

            For Each valueSet As SingleRectangularCoordinatesValueSet In valueSets
                Me.m_valueSets.Add(DirectCast(valueSet.Clone, SingleRectangularCoordinatesValueSet))
            Next

            For Each currentExercise As Exercise In shuffledExercises
                Me.Items.Add(DirectCast(currentExercise.Clone, Exercise))
            Next

        End Sub

#End Region

#Region " WriteElement "

        ''' <summary>
        ''' Writes the "General" properties, then the base class content, then a ValueSets element
        ''' with one child per value set. ReadElement expects this same order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            'write single rectangle coordinate values
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            ' Each value set writes its own child element and returns the writer to continue with.
            For Each valueSet As SingleRectangularCoordinatesValueSet In Me.m_valueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement() 'ElementName

            Return writer
        End Function

        ''' <summary>
        ''' Saves only the settings, without the value sets, so the options can be applied to
        ''' another set.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

#End Region

#Region " ReadElement "

        ''' <summary>
        ''' Reads the settings and base content, then appends one value set for each element under
        ''' the first ValueSets element. Existing value sets are not cleared first. Exercises are
        ''' not created here; SetupAfterOpen does that.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)

                ' Searches all descendants, including the current node, for ValueSets in the
                ' program's namespace.
                Dim itNodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                Dim itChildNodes As XPathNodeIterator
                Dim valueSet As SingleRectangularCoordinatesValueSet

                ' Moves onto the first match so its element children can be selected.
                itNodes.MoveNext()
                itNodes = itNodes.Current.SelectChildren(XPathNodeType.Element)

                If itNodes.Count > 0 Then 'backward compatibility
                    Do While itNodes.MoveNext()
                        valueSet = New SingleRectangularCoordinatesValueSet
                        itChildNodes = itNodes.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(itChildNodes)
                        ' Each child's own element children are passed to ReadXml, which fills the
                        ' set's fields.
                        Me.m_valueSets.Add(valueSet)
                    Loop
                End If
            End If
        End Sub

#End Region

#Region " ReadOptions "

        ''' <summary>
        ''' Reads the same "General" settings that WriteOptions wrote, leaving the value sets
        ''' unchanged.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region

#Region " EditItem "

        ''' <summary>
        ''' Only exercise items are handled. When the exercise's Edit reports a change, the answer
        ''' bank entry at its ExerciseIndex is replaced with the new formatted solution. In every
        ''' other case the function returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then
                Return False
            End If

            Dim coordinatesExercise As SingleRectangularCoordinatesExercise = TryCast(item, SingleRectangularCoordinatesExercise)

            If coordinatesExercise IsNot Nothing AndAlso coordinatesExercise.Edit Then
                Me.AnswerBank.ChangeAnswerBank(coordinatesExercise.ExerciseIndex, coordinatesExercise.AcquireFormattedSolution)
                Return True
            End If
        End Function

#End Region

#Region " EditElement1 "

        ''' <summary>
        ''' Opens the font dialog with the current GridFont. Choosing OK assigns the font, which
        ''' also updates EditGridFont, and returns True. Any other result leaves the function's
        ''' default False.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using newFontDialog As New FormFontDialog
                newFontDialog.HideColorOption = True
                newFontDialog.MyFont = Me.GridFont

                If newFontDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Me.GridFont = newFontDialog.MyFont
                    Return True
                End If
            End Using
        End Function

#End Region

#Region " Clone "

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing m_valueSets with this set. The
        ''' collection is therefore cloned separately before the base class copies its own state
        ''' into newSet.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newSet As SingleRectangularCoordinates

            newSet = DirectCast(Me.MemberwiseClone, SingleRectangularCoordinates)
            ' Cloning the collection keeps a shuffle or regeneration of the copy from changing the
            ' original's list.
            newSet.m_valueSets = DirectCast(Me.m_valueSets.Clone, TCollection(Of SingleRectangularCoordinatesValueSet))
            newSet = DirectCast(MyBase.Clone(newSet), SingleRectangularCoordinates)

            Return newSet
        End Function

#End Region

    End Class

End Namespace
