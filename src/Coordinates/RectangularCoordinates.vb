' Generates and manages a set of four-quadrant coordinate exercises, each a batch of random
' integer points on a grid. Settings shown in the property grid drive GenerateNewData, which fills
' m_valueSets with one value set per exercise. CreateExercises wraps each value set in a
' RectangularCoordinatesExercise, CreateStructure builds their grids, and RefreshStructure formats
' and then measures them. The value sets are what gets saved and loaded as XML. After a document
' is opened, the exercises are rebuilt from those value sets, and new points are generated only
' when the first set has none.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components

Namespace Coordinates
  Public Class RectangularCoordinates
    Inherits ZallaLor.MathResourceStudio5.DocData.ExerciseSet
    ''' <summary>
    ''' Holds one value set per exercise; CreateExercises gives each exercise the index of its value
    ''' set, and Shuffle reorders this list and Items with the same permutation so the pairing is
    ''' kept.
    ''' </summary>
    Private m_valueSets As New TCollection(Of RectangularCoordinatesValueSet)

    ''' <summary>
    ''' Defaults to identifying points; the display attribute gives one label per option, and
    ''' GetProperties sizes the radio-button row from that label list.
    ''' </summary>
    Private _task As SingleRectangularCoordinatesTaskEnumeration = SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Identify Points", "Plot Points")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Task() As SingleRectangularCoordinatesTaskEnumeration
      Get
        Return Me._task
      End Get
      Set(ByVal Value As SingleRectangularCoordinatesTaskEnumeration)
        Me._task = Value
      End Set
    End Property

    ''' <summary>
    ''' Upper bound on the grid size in hundredths of an inch, validated to 200 through 800 and
    ''' passed to every exercise's grid on each RefreshStructure.
    ''' </summary>
    Private _gridSize As Integer = 300
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property GridSize() As Integer
      Get
        Return Me._gridSize
      End Get
      Set(ByVal Value As Integer)
        Me._gridSize = Value
      End Set
    End Property

    ''' <summary>
    ''' Points per exercise, validated to 1 through 20; only GenerateNewData reads it, so a change
    ''' takes effect when data is regenerated.
    ''' </summary>
    Private _numberOfPoints As Integer = 6
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property NumberOfPoints() As Integer
      Get
        Return Me._numberOfPoints
      End Get
      Set(ByVal Value As Integer)
        Me._numberOfPoints = Value
      End Set
    End Property
    ''' <summary>
    ''' Text form of GridFont shown in the property grid; the GridFont setter writes it, and nothing
    ''' here parses it back into a font.
    ''' </summary>
    Private _editGridFont As String = String.Empty
    Public Property EditGridFont() As String
      Get
        Return Me._editGridFont
      End Get
      Set(ByVal Value As String)
        Me._editGridFont = Value
      End Set
    End Property
    Private _gridFont As Font
    <System.ComponentModel.Browsable(True)> _
    Public Property GridFont() As Font
      Get
        Return Me._gridFont
      End Get
      Set(ByVal Value As Font)
        Me._gridFont = Value
        ' Keeps the displayed text in step with the font, so Arial at 8 points regular becomes
        ' "Arial, 8, Regular"; a null font clears the text.
        If (Me._gridFont) IsNot Nothing Then
          Me.EditGridFont = Me._gridFont.Name & ", " & CStr(Me._gridFont.Size) & ", " & Me._gridFont.Style.ToString
        Else
          Me.EditGridFont = String.Empty
        End If
      End Set
    End Property

    ''' <summary>
    ''' Largest x value a point may take, validated to 4 through 10; GenerateNewData draws x from a
    ''' range that ends at this value inclusive.
    ''' </summary>
    Private _xAxisMaxValue As Integer = 5
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 4, 10)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property XAxisMaxValue() As Integer
      Get
        Return Me._xAxisMaxValue
      End Get
      Set(ByVal Value As Integer)
        Me._xAxisMaxValue = Value
      End Set
    End Property

    Private _yAxisMaxValue As Integer = 5
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 4, 10)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property YAxisMaxValue() As Integer
      Get
        Return Me._yAxisMaxValue
      End Get
      Set(ByVal Value As Integer)
        Me._yAxisMaxValue = Value
      End Set
    End Property

    Private _showAxes As Boolean = True
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property ShowAxes() As Boolean
      Get
        Return Me._showAxes
      End Get
      Set(ByVal Value As Boolean)
        Me._showAxes = Value
      End Set
    End Property

    ''' <summary>
    ''' Vertical gap between point identity rows in hundredths of an inch, passed through to each
    ''' exercise's table.
    ''' </summary>
    Private _pointIdentitySpacing As Integer = 0
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 0, 50)> _
    Public Property PointIdentitySpacing() As Integer
      Get
        Return Me._pointIdentitySpacing
      End Get
      Set(ByVal Value As Integer)
        Me._pointIdentitySpacing = Value
      End Set
    End Property

    ''' <summary>
    ''' Adds this set's rows between the base class's initial and final rows. Each row's tag records
    ''' how a change is handled: the point count and axis maxima are tagged ExerciseSetGenerate
    ''' because they alter the generated points, Task is tagged ExerciseSetUpdate, and layout
    ''' settings are tagged DocumentRefresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
      If (propGrid Is Nothing) Then Throw New System.ArgumentNullException("propGrid")
      Dim pEnumerator As PropertyEnumerator = Nothing
      Dim propEnum As PropertyEnumerator = Nothing

      pEnumerator = Me.GetInitialProperties(propGrid)

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet5, _
        "Point Identity Spacing", _
      Me, _
      "PointIdentitySpacing", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      propEnum.Property.Comment = "Sets the vertical spacing between point identity rows in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 50."

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet2, _
        "Answer Lines", _
      Me, _
      "AnswerLine", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      propEnum.Property.Value.Look = New PropertyCheckboxLook
      propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      propEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet3, _
        "Task", _
      Me, _
      "Task", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      propEnum.Property.Value.Look = New PropertyRadioButtonLook
      ' Makes the radio-button row tall enough to show every displayed option, which is two for
      ' the labels declared on Task.
      propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
      propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      propEnum.Property.Comment = "Sets the exercise task."

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet4, _
        "Number of Points", _
      Me, _
      "NumberOfPoints", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnum.Property.Comment = "Sets the number of coordinate points displayed. Valid values: 1 - 20."
      propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet12, _
        "Grid Font", _
      Me, _
      "EditGridFont", _
      "")
      ' This row is bound to the text property EditGridFont; the font itself is changed through
      ' EditElement1, whose assignment to GridFont refreshes the text.
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
      propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      propEnum.Property.Comment = "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet4, _
        "X Axis Maximum Value", _
      Me, _
      "XAxisMaxValue", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnum.Property.Comment = "Sets the maximum value of the x axis. Valid values: 4 - 9."
      propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet4, _
        "Y Axis Maximum Value", _
      Me, _
      "YAxisMaxValue", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnum.Property.Comment = "Sets the maximum value of the y axis. Valid values: 4 - 9."
      propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet5, _
        "Maximum Grid Size", _
      Me, _
      "GridSize", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnum.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
      propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh


      propEnum = propGrid.AppendProperty(pEnumerator, _
        PropertyOrderEnumeration.ExerciseSet2, _
        "Show Axes Values", _
      Me, _
      "ShowAxes", _
      "")
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      propEnum.Property.Value.Look = New PropertyCheckboxLook
      propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      propEnum.Property.Comment = "Determines whether the axes values are shown on the grid."
      Me.GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' GridFont is set through its property rather than its field so that EditGridFont already has
    ''' its text after construction.
    ''' </summary>
    Public Sub New()
      'set up identification properties
      Me.ElementName = "Coordinates.RectangularCoordinates"
      Me.Name = "Cartesian Coordinates - Four Quadrants"
      Me.Instructions.Text = "Fill in as indicated."
      Me.HasAnswerBank = False
      Me.NumberOfExercises = 4
      Me.GridFont = FontUtilities.GetFontWithSafeStyle("Arial", 8, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Order matters: points must exist before exercises are created around them, and grids are
    ''' built from those exercises before the base class step runs.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
      Me.GenerateNewData()
      Me.CreateExercises()
      Me.CreateStructure()
      MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Reuses the value sets read from the file and only generates points when the first set has
    ''' none, so it expects ReadElement to have filled at least one set; exercises are then rebuilt,
    ''' formatted and measured before the base class step.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
      If (Me.m_valueSets(0).Coordinates.Count = 0) Then
        Me.GenerateNewData()
      End If
      Me.CreateExercises()
      Me.CreateStructure()
      Me.RefreshStructure()
      MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then every exercise is reformatted with the current settings.
    ''' </summary>
    Public Overrides Sub Refresh()
      MyBase.Refresh()
      Me.RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
      MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Builds one value set per exercise. Each point gets up to 11 random draws to avoid repeating
    ''' a point already in its own set. Each set gets up to 101 attempts to differ from earlier
    ''' sets. On the last attempt a repeat is kept rather than looping on, and kept duplicate sets
    ''' are counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
      Me.m_valueSets.Clear()
      Me.DuplicateCount = 0
      Dim rectangularCoordinate As RectangularCoordinate = Nothing
      Dim rectangularCoordinates As TCollection(Of RectangularCoordinate) = Nothing

      Dim minimumX, minimumY As Integer
      For i As Integer = 0 To Me.NumberOfExercises - 1
        Dim valueSet As New RectangularCoordinatesValueSet
        For k As Integer = 0 To 100
          rectangularCoordinates = New TCollection(Of RectangularCoordinate)
          For j As Integer = 0 To Me.NumberOfPoints - 1
            rectangularCoordinate = New RectangularCoordinate
            For l As Integer = 0 To 10
              ' The bounds are recomputed on every draw from the current axis maxima.
              minimumX = MyMath.Utilities.ChangePositiveToNegative(Me.XAxisMaxValue)
              minimumY = MyMath.Utilities.ChangePositiveToNegative(Me.YAxisMaxValue)
              ' Random.Next excludes its upper bound, so adding one makes the maximum reachable:
              ' with XAxisMaxValue 5 the largest possible x is 5.
              rectangularCoordinate.CoordinateX = Me.MyRandom.Next(minimumX, Me.XAxisMaxValue + 1)
              rectangularCoordinate.CoordinateY = Me.MyRandom.Next(minimumY, Me.YAxisMaxValue + 1)
              If (Me.IsDuplicateCoordinate(rectangularCoordinate, rectangularCoordinates) = False) Then
                rectangularCoordinates.Add(rectangularCoordinate)
                Exit For
              Else
                ' After the eleventh repeated draw the point is added anyway, so every set ends
                ' with exactly NumberOfPoints points.
                If (l = 10) Then
                  rectangularCoordinates.Add(rectangularCoordinate)
                End If
              End If
            Next
          Next
          ' The same valueSet object is reused across attempts; each attempt replaces its
          ' coordinate list and records the axis maxima used.
          valueSet.Coordinates = rectangularCoordinates
          valueSet.XAxisMaxValue = Me.XAxisMaxValue
          valueSet.YAxisMaxValue = Me.YAxisMaxValue
          ' An accepted set is added and ends the attempts; a set still repeating on attempt 100
          ' is added and counted.
          If (Me.IsDuplicate(valueSet) = False) Then
            Me.m_valueSets.Add(valueSet)
            Exit For
          Else
            If (k = 100) Then
              Me.m_valueSets.Add(valueSet)
              Me.DuplicateCount += 1
            End If
          End If
        Next
      Next
      ' ShowDuplicates is only switched on here, never back off.
      If (Me.DuplicateCount > 0) Then
        Me.ShowDuplicates = True
      End If
    End Sub

    ''' <summary>
    ''' Compares x and y values only; an empty list has no duplicates, so the first point of a set
    ''' is always accepted.
    ''' </summary>
    Private Function IsDuplicateCoordinate(ByVal coordinate As RectangularCoordinate, ByVal coordinates As TCollection(Of RectangularCoordinate)) As Boolean
      For i As Integer = 0 To coordinates.Count - 1
        If (coordinates(i).CoordinateX = coordinate.CoordinateX AndAlso coordinates(i).CoordinateY = coordinate.CoordinateY) Then
          Return True
        End If
      Next
      Return False
    End Function

    ''' <summary>
    ''' Returns True as soon as any earlier set has the same point at the same position, walking the
    ''' positions of each earlier set; with no earlier sets it returns False.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As RectangularCoordinatesValueSet) As Boolean
      For i As Integer = 0 To Me.m_valueSets.Count - 1
        For j As Integer = 0 To Me.m_valueSets(i).Coordinates.Count - 1
          If (Me.m_valueSets(i).Coordinates(j).CoordinateX = valueSet.Coordinates(j).CoordinateX AndAlso Me.m_valueSets(i).Coordinates(j).CoordinateY = valueSet.Coordinates(j).CoordinateY) Then
            Return True
          End If
        Next
      Next
      Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from the value sets, computing each set's solution before wrapping it;
    ''' ExerciseIndex ties each exercise back to its value set and its answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
      Me.Items.Clear()
      Dim exercise As RectangularCoordinatesExercise
      For i As Integer = 0 To Me.m_valueSets.Count - 1
        Me.m_valueSets(i).CalculateSolution()
        exercise = New RectangularCoordinatesExercise(Me.m_valueSets(i))
        exercise.ExerciseIndex = i
        Me.Items.Add(exercise)
      Next
    End Sub

    ''' <summary>
    ''' Every item is cast to RectangularCoordinatesExercise, as CreateExercises makes them.
    ''' </summary>
    Public Sub CreateStructure()
      For Each exercise As RectangularCoordinatesExercise In Me.Items
        exercise.CreateStructure()
      Next
    End Sub

    ''' <summary>
    ''' Formats and numbers every exercise before measuring any, because CalculateDimensions reads
    ''' the grid and table sizes the refresh just set; answer-line visibility is applied last.
    ''' </summary>
    Public Sub RefreshStructure()
      For Each exercise As RectangularCoordinatesExercise In Me.Items
        exercise.RefreshStructureFormat(Me.Appearance.MyFont, _
                                        Me.Appearance.MyColor, _
                                        Me.Appearance.MyKeyColor, _
                                        Me.GridSize, _
                                        Me.ShowAxes, _
                                        Me.Task, _
                                        Me.PointIdentitySpacing, _
                                        Me.GridFont)
        exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
      Next
      For Each exercise As RectangularCoordinatesExercise In Me.Items
        exercise.CalculateDimensions()
      Next
      Me.SetAnswerLines()
    End Sub

    Public Sub SetAnswerLines()
      For Each exercise As Exercise In Me.Items
        exercise.SetAnswerLineVisibility(Me.AnswerLine)
      Next
    End Sub

    ''' <summary>
    ''' Scrambles value sets and exercises with the same index list so each exercise stays paired
    ''' with its value set; both lists are rebuilt from clones of the reordered entries.
    ''' </summary>
    Public Overrides Sub Shuffle()
      Dim scrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.m_valueSets.Count)
      Dim valueSets As New TCollection(Of RectangularCoordinatesValueSet)
      Dim exercises As New ItemCollection
      For i As Integer = 0 To Me.m_valueSets.Count - 1
        valueSets.Add(m_valueSets(scrambledIntegers(i)).Clone())
        exercises.Add(DirectCast(Me.Items(scrambledIntegers(i)).Clone(), Exercise))
      Next
      Me.m_valueSets.Clear()
      Me.Items.Clear()

      For Each valueSet As RectangularCoordinatesValueSet In valueSets
        Me.m_valueSets.Add(valueSet.Clone())
      Next
      For Each exercise As Exercise In exercises
        Me.Items.Add(DirectCast(exercise.Clone(), Exercise))
      Next
    End Sub

    ''' <summary>
    ''' Writes the set element with its general properties and the base content, then a ValueSets
    ''' element with one child per value set, which is the layout ReadElement walks.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
      writer.WriteStartElement(Me.ElementName, "http://www.mathworksheets.example")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteElement(writer)

      writer.WriteStartElement("ValueSets", "http://www.mathworksheets.example")

      For Each valueSet As RectangularCoordinatesValueSet In Me.m_valueSets
        writer = valueSet.WriteXml(writer)
      Next
      writer.WriteEndElement()
      writer.WriteEndElement()
      Return writer
    End Function
    ''' <summary>
    ''' Saves settings only; value sets are not written here.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteOptions(writer)
      Return writer
    End Function

    ''' <summary>
    ''' Reads settings and base content, then finds the first ValueSets element and builds one value
    ''' set from the child elements of each of its children. Sets are appended to m_valueSets in
    ''' file order.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If (iterator Is Nothing = False) Then
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.mathworksheets.example", True)
        valueSetsIterator.MoveNext()

        Dim beginPosition As XPathNodeIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)

        If (beginPosition.Count > 0) Then
          Dim valueSet As RectangularCoordinatesValueSet
          Do While beginPosition.MoveNext
            valueSet = New RectangularCoordinatesValueSet
            valueSet.ReadXml(beginPosition.Current.SelectChildren(XPathNodeType.Element))
            Me.m_valueSets.Add(valueSet)
          Loop
        End If
      End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
      If (iterator Is Nothing = False) Then
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
      End If
    End Sub

    ''' <summary>
    ''' Only exercise items of this type are edited; when the editor reports a change, the answer
    ''' bank entry at the exercise's index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean
      If (item Is Nothing = False AndAlso item.ItemType = ZallaLor.MathResourceStudio5.Enumerations.ItemTypeEnumeration.Exercise) Then
        Dim exercise As RectangularCoordinatesExercise = TryCast(item, RectangularCoordinatesExercise)
        If (exercise Is Nothing = False) Then
          If (exercise.Edit) Then
            Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
            Return True
          End If
        End If
      End If
      Return False
    End Function

    ''' <summary>
    ''' The Using block disposes the dialog on both return paths; on OK the font goes through
    ''' GridFont so EditGridFont follows.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
      Using formGridFont As New FormFontDialog
      formGridFont.HideColorOption = True
      formGridFont.MyFont = Me.GridFont
      If (formGridFont.ShowDialog = Windows.Forms.DialogResult.OK) Then
        Me.GridFont = formGridFont.MyFont
        Return True
      End If
      End Using
      Return False
    End Function


    ''' <summary>
    ''' The memberwise copy would share the value-set list with this set, so the list is replaced by
    ''' its clone before the base class finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim clonedSet As RectangularCoordinates = Me.MemberwiseClone
      clonedSet.m_valueSets = DirectCast(Me.m_valueSets.Clone(), TCollection(Of RectangularCoordinatesValueSet))
      clonedSet = DirectCast(MyBase.Clone(clonedSet), RectangularCoordinates)
      Return clonedSet
    End Function
  End Class
End Namespace
