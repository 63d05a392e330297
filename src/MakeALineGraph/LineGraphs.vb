' Defines a line-graph exercise set: it keeps the labels for the x axis, generates random y values
' in a chosen shape and turns each value set into a graph exercise. Labels load from a settings
' file at construction and fall back to defaults. Generation runs GenerateNewData, then
' CreateExercises, then CreateStructure. CreateExercises indexes ValueSets by exercise number, so
' the value sets must exist first. After a file is opened, the saved value sets that ReadElement
' loaded are reused instead of being regenerated.
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.FontManager
Imports ZallaLor.MathResourceStudio5.ColorManager
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml.XPath
Imports System.Xml
Imports System.Drawing.Design
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports VisualHint.SmartPropertyGrid

Namespace MakeALineGraph
    Public Class LineGraphs
        Inherits ExerciseSet

#Region "Properties - NonBrowsable"
        ''' <summary>
        ''' Holds one value set per exercise, rebuilt by GenerateNewData or filled from file by
        ''' ReadElement; exercise i uses element i.
        ''' </summary>
        Private _valueSets As New TCollection(Of LineGraphsValueSet)
        Public ReadOnly Property ValueSets() As TCollection(Of LineGraphsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Each label names one x-axis point, and the label count sets how many values every value
        ''' set gets.
        ''' </summary>
        Private _dataLabels As New TCollection(Of DataLabel)
        Public ReadOnly Property DataLabels() As TCollection(Of DataLabel)
            Get
                Return _dataLabels
            End Get
        End Property

#End Region

#Region "Properties - BrowsableT"
        ''' <summary>
        ''' Together with RangeLow, this bounds the generated y values. The validator limits the
        ''' grid to 0 to 1000, but the setter itself accepts any value.
        ''' </summary>
        Private _rangeHigh As Integer = 100
        <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000)> Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        ''' <summary>
        ''' GenerateNewData passes this value and RangeHigh through CheckMinValue before using them.
        ''' </summary>
        Private _rangeLow As Integer = 10
        <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000)> Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        ''' <summary>
        ''' Flags that choose which data shapes GenerateNewData may pick from; Clone gives each copy
        ''' its own instance.
        ''' </summary>
        Private _graphProgressions As New GraphProgressions
        Public Property GraphProgressions() As GraphProgressions
            Get
                Return _graphProgressions
            End Get
            Set(ByVal value As GraphProgressions)
                _graphProgressions = value
            End Set
        End Property

        ''' <summary>
        ''' Becomes the top of the y scale in every value set; the scale always starts at 0.
        ''' </summary>
        Private _scaleTopValue As Integer = 100
        <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 1000)> <Browsable(True)> Public Property ScaleTopValue() As Integer
            Get
                Return _scaleTopValue
            End Get
            Set(ByVal value As Integer)
                _scaleTopValue = value
            End Set
        End Property

        ''' <summary>
        ''' The grid limits this to 3 to 21, and GenerateNewData also raises any value below 3 to 3.
        ''' </summary>
        Private _gridLines As Integer = 11
        <PropertyValidator(GetType(PropertyValidatorMinMax), 3, 21)> <Browsable(True)> Public Property GridLines() As Integer
            Get
                Return _gridLines
            End Get
            Set(ByVal value As Integer)
                _gridLines = value
            End Set
        End Property

        ''' <summary>
        ''' Width and height are passed to each exercise in RefreshStructure; the grid limits both
        ''' to 200 to 800.
        ''' </summary>
        Private _graphWidth As Integer = 300
        <Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> Public Property GraphWidth() As Integer
            Get
                Return _graphWidth
            End Get
            Set(ByVal value As Integer)
                _graphWidth = value
            End Set
        End Property

        Private _graphHeight As Integer = 300
        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> <Browsable(True)> Public Property GraphHeight() As Integer
            Get
                Return _graphHeight
            End Get
            Set(ByVal value As Integer)
                _graphHeight = value
            End Set
        End Property

        Private _editDataItems As String = String.Empty
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditDataItems() As String
            Get
                Return _editDataItems
            End Get
            Set(ByVal value As String)
                ' The setter discards its argument and stores an empty string, so this row carries
                ' no data and only serves as the edit-button row.
                value = String.Empty
                _editDataItems = value
            End Set
        End Property

        Private _graphTitle As String = "Graph Title"
        <Browsable(True)> _
        Public Property GraphTitle() As String
            Get
                Return _graphTitle
            End Get
            Set(ByVal value As String)
                _graphTitle = value
            End Set
        End Property

        Private _yAxisTitle As String = "Y-Axis Title"
        <Browsable(True)> _
        Public Property YAxisTitle() As String
            Get
                Return _yAxisTitle
            End Get
            Set(ByVal value As String)
                _yAxisTitle = value
            End Set
        End Property

        Private _xAxisTitle As String = "X-Axis Title"
        <Browsable(True)> _
        Public Property XAxisTitle() As String
            Get
                Return _xAxisTitle
            End Get
            Set(ByVal value As String)
                _xAxisTitle = value
            End Set
        End Property

        Private _graphBackgroundColor As Color = Color.White
        <ForceEditor()> <Editor(GetType(EditorColor), GetType(UITypeEditor))> <Browsable(True)> _
        Public Property GraphBackgroundColor() As Color
            Get
                Return _graphBackgroundColor
            End Get
            Set(ByVal value As Color)
                _graphBackgroundColor = value
            End Set
        End Property
#End Region

#Region "Methods - GetProperties"
        ''' <summary>
        ''' Builds the grid in order. The base class's initial rows come first and
        ''' GetFinalProperties closes the list, with the Graph Data, Titles and Graph Size
        ''' subcategories in between. Rows that change how data is generated or how big the graph is
        ''' are tagged ExerciseSetGenerate. The label editor, background colour and titles are
        ''' tagged DocumentRefresh.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim categoryEnum As PropertyEnumerator = Nothing
            Dim subcatEnum As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing


            categoryEnum = GetInitialProperties(propGrid)

            subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Data")
            ' This row uses the edit-button feel on EditDataItems, which holds no text of its own.
            propEnum = propGrid.AppendProperty(subcatEnum, 12, "Edit Data Labels", Me, "EditDataItems", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Opens the data label editor to add or edit data labels."

            propEnum = propGrid.AppendProperty(subcatEnum, 1, "Data High", Me, "RangeHigh", "")
            propEnum.Property.Comment = "Sets the high end of the data values range for the y axis. Valid values: 0 to 1000"
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum = propGrid.AppendProperty(subcatEnum, 1, "Data Low", Me, "RangeLow", "")
            propEnum.Property.Comment = "Sets the low end of the data values range for the y axis. Valid values: 0 to 1000"
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum = propGrid.AppendProperty(subcatEnum, 1, "Scale Top Value", Me, "ScaleTopValue", "")
            propEnum.Property.Comment = "Sets the top end of the scale for the y axis. Valid values: 10 to 1000"
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum = propGrid.AppendProperty(subcatEnum, 4, "Graph Lines", Me, "GridLines", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Comment = "Determines the number of horizontal grid lines in the graph. Range 3 to 21."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum = propGrid.AppendProperty(subcatEnum, 1, "Graph Background Color", Me, "GraphBackgroundColor", "")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "The color used to display the background of the graph. Press the ellipsis button to display the color selection dialog."

            ' The progression checkboxes are appended inside the Graph Data subcategory, after the
            ' background colour row.
            GraphProgressions.GetProperties(propGrid, subcatEnum)

            subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Titles")
            propEnum = propGrid.AppendProperty(subcatEnum, 1, "Graph Title", Me, "GraphTitle", "")
            propEnum.Property.Comment = "Sets the title of the graph."
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum = propGrid.AppendProperty(subcatEnum, 1, "Y-Axis Title", Me, "YAxisTitle", "")
            propEnum.Property.Comment = "Sets the title of the y-axis."
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum = propGrid.AppendProperty(subcatEnum, 1, "X-Axis Title", Me, "XAxisTitle", "")
            propEnum.Property.Comment = "Sets the title of the x-axis."
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Size")
            propEnum = propGrid.AppendProperty(subcatEnum, 5, "Width", Me, "GraphWidth", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Sets the width of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            propEnum = propGrid.AppendProperty(subcatEnum, 5, "Height", Me, "GraphHeight", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Sets the height of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."

            GetFinalProperties(propGrid)
        End Sub
#End Region

#Region "Methods - Constructor"
        ''' <summary>
        ''' Sets up one exercise with no answer bank. Labels are loaded from disk here, so a new set
        ''' has x-axis labels before any data is generated.
        ''' </summary>
        Sub New()
            ElementName = "MakeALineGraph.LineGraphs"
            Name = "Line Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            HasAnswerBank = False
            NumberOfExercises = 1
            LoadDataItems()
        End Sub
#End Region

#Region "Methods - Interface"

#Region "Methods - Interface - Generate"
        ''' <summary>
        ''' Order matters: fresh value sets must exist before CreateExercises indexes them, and
        ''' exercises must exist before their structure is built; the base call comes last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub
#End Region

#Region "Methods - Interface - SetupAfterOpen"
        ''' <summary>
        ''' Reuses the value sets read from the file instead of generating new data.
        ''' RefreshStructure applies formatting before the base setup runs with the given width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub
#End Region

#Region "Methods - Interface - Refresh"
        ''' <summary>
        ''' Runs the base refresh first, then reformats and resizes every exercise with the current
        ''' appearance and graph settings.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub
#End Region

#Region "Methods - Interface - Item_Changed"
        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub
#End Region

#Region "Methods - Interface - Edit"
        ''' <summary>
        ''' Opens the label editor on the current labels. Only on OK are the labels replaced and the
        ''' whole set regenerated, which draws new random values. Cancelling leaves everything
        ''' unchanged and returns False.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Dim returnVal As Boolean
            Dim labelsEditor As New DataItemsEditor(DataLabels)
            Dim Result As DialogResult
            Result = labelsEditor.ShowDialog()
            If Result = DialogResult.OK Then
                _dataLabels = labelsEditor.DataLabels
                ExerciseSetGenerate()
                returnVal = True
            End If
            Return returnVal
        End Function
#End Region

#End Region

#Region "Methods - Data for Appearance"

#Region "Methods - Data for Appearance - Load Data Items"
        ''' <summary>
        ''' Reads x-axis labels from the XML file named in the app settings. An empty verified path,
        ''' a document that could not be opened, a wrong data file type or a file with no labels
        ''' each ends with the default labels.
        ''' </summary>
        Private Sub LoadDataItems()
            Dim AppFolder As String = FileUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.LineGraphDataLabelsFilePath)
            If AppFolder = "" Then
                _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                Exit Sub
            End If


            Dim XML_Document As XmlDocument
            Dim navigator As XPathNavigator
            Dim iterator As XPathNodeIterator
            Dim DataItem As DataLabel

            XML_Document = New XmlDocument
            ' The document built on the line above is replaced at once by the one the helper
            ' returns; Nothing from the helper means the file could not be used.
            XML_Document = XmlUtilities.GetNewXmlDocumentForRead(AppFolder)
            If XML_Document Is Nothing Then
                _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                Exit Sub
            End If
            navigator = XML_Document.CreateNavigator()
            ' The file must declare itself as LineGraphDataLabels, so other data files are not
            ' read as labels.
            If XmlUtilities.DataFileTypeIsMatch(navigator, "LineGraphDataLabels") = False Then
                _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                Exit Sub
            End If


            ' Moves to the first DataLabels element in the document's namespace and iterates its
            ' element children, one per label.
            iterator = navigator.SelectDescendants("DataLabels", "http://www.zallalor.com", True)
            iterator.MoveNext()
            iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If iterator.Count > 0 Then
                Do While iterator.MoveNext
                    DataItem = New DataLabel
                    DataItem.ReadXml(iterator)
                    DataLabels.Add(DataItem)
                    iterator.Current.MoveToParent()
                Loop
            End If
            ' A file that parsed but produced no labels still falls back to the defaults.
            If DataLabels.Count = 0 Then _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
        End Sub
#End Region

#Region "Methods - Data for Appearance - Visual"

#Region "Methods - Data for Appearance - Visual - Generate New Data"

        ''' <summary>
        ''' Builds NumberOfExercises value sets, each with one y value per data label. The range is
        ''' split into thirds: firstValue is drawn from the bottom third and arcPeak from the top
        ''' third. For example, low 10 and high 100 give increment 30, so firstValue comes from 10
        ''' up toward 40 and arcPeak from 70 up to 100. Each set picks one allowed progression at
        ''' random. Each value is then drawn from a window beside the previous value and clamped to
        ''' lowValue or highValue.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim firstValue, arcPeak As Integer
            Dim value As Integer
            Dim progression As Integer
            Dim lowValue As Integer = RangeLow
            Dim highValue As Integer = RangeHigh
            Dim increment As Integer
            Dim progressionList As List(Of Integer)
            Dim i1, i2 As Integer
            Dim valueSet As LineGraphsValueSet
            Dim newLabel As DataLabel
            ' Keeps the grid line count at the grid's minimum even if code or a file set it lower.
            If GridLines < 3 Then GridLines = 3

            lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)


            ' With no labels there would be no points, so one placeholder label is added to
            ' DataLabels itself and stays there.
            If DataLabels.Count = 0 Then
                newLabel = New DataLabel
                newLabel.Name = "My Data Label"
                DataLabels.Add(newLabel)
            End If

            progressionList = AcquireProgressionList()

            ' One third of the range by integer division; the variable is later reused as the
            ' window for each step.
            increment = (highValue - lowValue) \ 3
            firstValue = MyRandom.Next(lowValue, lowValue + increment)
            arcPeak = MyRandom.Next(highValue - increment, highValue + 1)

            ' i1 is the index where the arcs turn, taken as half the label count passed through
            ' RoundToNextWholeNumber.
            i1 = CInt(MyMath.Utilities.RoundToNextWholeNumber(CDec(DataLabels.Count / 2)))
            ValueSets.Clear()
            For i5 As Integer = 0 To NumberOfExercises - 1
                valueSet = New LineGraphsValueSet

                valueSet.ScaleStart = 0
                valueSet.ScaleEnd = ScaleTopValue
                valueSet.GridLines = GridLines
                ' Each value set gets one progression, picked by random index from the codes
                ' AcquireProgressionList returns.
                progression = progressionList.Item(MyRandom.Next(progressionList.Count))
                For i2 = 0 To DataLabels.Count - 1
                    Dim lGraph As LineGraphValue = New LineGraphValue
                    Select Case progression
                        ' Arc: starts at firstValue, rises through index i1, then falls. Before i1
                        ' - 1, each window is the rise left to arcPeak divided by the steps left
                        ' to i1. The steps around the turn use half windows, which flattens the
                        ' top. Example with firstValue 20, arcPeak 90, six labels and i1 = 3:
                        ' index 1 may climb up to 35, index 2 up to 35 and index 3 up to 11. Index
                        ' 4 may then drop up to 17 and index 5 up to 70, with lowValue as the
                        ' floor.
                        Case 0
                            If i2 = 0 Then
                                value = firstValue
                            ElseIf i2 = i1 - 1 Then
                                increment = (arcPeak - firstValue) \ (i1 - i2)
                                increment \= 2
                                ' A window of at least 1 keeps the random range non-empty when the
                                ' rise is small.
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value, value + increment + 1)
                                If value > highValue Then value = highValue
                            ElseIf i2 = i1 Then
                                increment = (arcPeak - firstValue) \ (DataLabels.Count - i2)
                                increment \= 2
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value, value + increment + 1)
                                If value > highValue Then value = highValue
                            ElseIf i2 = i1 + 1 Then
                                increment = (arcPeak - firstValue) \ (DataLabels.Count - i2)
                                increment \= 2
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value - increment, value)
                                If value < lowValue Then value = lowValue
                            ElseIf i2 > i1 Then
                                increment = (arcPeak - firstValue) \ (DataLabels.Count - i2)
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value - increment, value)
                                If value < lowValue Then value = lowValue
                            Else
                                ' Divisors stay at least 1: this branch only runs for i2 below i1
                                ' - 1, so i1 - i2 is positive, and DataLabels.Count - i2 is at
                                ' least 1 for any valid index.
                                increment = (arcPeak - firstValue) \ (i1 - i2)
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value, value + increment + 1)
                                If value > highValue Then value = highValue
                            End If

                        ' Reverse arc mirrors case 0: it starts at arcPeak, falls to the turn at
                        ' i1, then climbs. It uses the same window sizes with the directions
                        ' swapped, clamping to lowValue on the way down and highValue on the way
                        ' up.
                        Case 1
                            If i2 = 0 Then
                                value = arcPeak
                            ElseIf i2 = i1 - 1 Then
                                increment = (arcPeak - firstValue) \ (i1 - i2)
                                increment \= 2
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value - increment, value)
                                If value < lowValue Then value = lowValue
                            ElseIf i2 = i1 Then
                                increment = (arcPeak - firstValue) \ (DataLabels.Count - i2)
                                increment \= 2
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value - increment, value)
                                If value < lowValue Then value = lowValue
                            ElseIf i2 = i1 + 1 Then
                                increment = (arcPeak - firstValue) \ (DataLabels.Count - i2)
                                increment \= 2
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value, value + increment + 1)
                                If value > highValue Then value = highValue
                            ElseIf i2 > i1 Then
                                increment = (arcPeak - firstValue) \ (DataLabels.Count - i2)
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value, value + increment + 1)
                                If value > highValue Then value = highValue
                            Else
                                increment = (arcPeak - firstValue) \ (i1 - i2)
                                If increment < 1 Then increment = 1
                                value = MyRandom.Next(value - increment, value)
                                If value < lowValue Then value = lowValue
                            End If

                        Case 2
                            ' Ascending: each window is the distance left to arcPeak spread over
                            ' the labels left; for example, value 20, arcPeak 90 and 5 labels left
                            ' give a window of 14. The window is computed before the i2 = 0 check,
                            ' and the first value does not use it.
                            increment = (arcPeak - value) \ (DataLabels.Count - i2)
                            If increment < 1 Then increment = 1
                            If i2 = 0 Then
                                value = firstValue
                            Else
                                value = MyRandom.Next(value, value + increment + 1)
                                If value > highValue Then value = highValue
                            End If

                        Case 3
                            ' Descending: starts at arcPeak and steps down by windows that spread
                            ' the drop left to firstValue over the labels left; for example, value
                            ' 90, firstValue 20 and 5 labels left give 14. lowValue is the floor.
                            If i2 = 0 Then
                                increment = (arcPeak - firstValue) \ (DataLabels.Count - i2)
                                If increment < 1 Then increment = 1
                                value = arcPeak
                            Else
                                increment = (value - firstValue) \ (DataLabels.Count - i2)
                                If increment < 1 Then increment = 1
                                ' The lower bound here is value - increment - 1, so a step can
                                ' fall one further than the computed window.
                                value = MyRandom.Next(value - increment - 1, value)
                                If value < lowValue Then value = lowValue
                            End If

                        Case 4
                            ' Random: each value is drawn on its own between lowValue and
                            ' highValue, and the Case Else branch does the same for any other
                            ' code.
                            value = MyRandom.Next(lowValue, highValue)

                        Case Else
                            value = MyRandom.Next(lowValue, highValue)

                    End Select
                    lGraph.YValue = value
                    ' The label name becomes the x value, so the points follow the label order.
                    lGraph.XValue = DataLabels(i2).Name
                    valueSet.Values.Add(lGraph)
                Next
                ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' Maps each checked flag to its progression code: 0 arc, 1 reverse arc, 2 ascending, 3
        ''' descending, 4 random. If no flag is checked, random is used, so the list always has an
        ''' item for the random index pick in GenerateNewData.
        ''' </summary>
        Private Function AcquireProgressionList() As List(Of Integer)
            Dim returnList As New List(Of Integer)
            If GraphProgressions.Arc Then returnList.Add(0)
            If GraphProgressions.ReverseArc Then returnList.Add(1)
            If GraphProgressions.Ascending Then returnList.Add(2)
            If GraphProgressions.Descending Then returnList.Add(3)
            If GraphProgressions.Random Then returnList.Add(4)
            If returnList.Count = 0 Then returnList.Add(4)
            Return returnList
        End Function
#End Region

#Region "Methods - Data for Appearance - Visual - Create Exercise"
        ''' <summary>
        ''' Rebuilds Items with one exercise per value set, so ValueSets must hold at least
        ''' NumberOfExercises entries before this runs.
        ''' </summary>
        Public Sub CreateExercises()
            Dim exercise As LineGraphsExercise
            Items.Clear()
            For i1 As Integer = 0 To NumberOfExercises - 1
                exercise = New LineGraphsExercise(ValueSets(i1))
                exercise.ExerciseIndex = i1
                Items.Add(exercise)
            Next
        End Sub
#End Region

#Region "Methods - Data for Appearance - Create Structure"
        ''' <summary>
        ''' Iterates Items as LineGraphsExercise, so every item must be of that type or the loop's
        ''' conversion fails.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As LineGraphsExercise In Items
                exercise.CreateStructure()
            Next
        End Sub
#End Region

#Region "Methods - Data for Appearance - Refresh Structure"
        ''' <summary>
        ''' Each exercise first gets the appearance font and colours, graph size, titles, background
        ''' colour and numbering style. Dimensions are computed in a second pass, only after every
        ''' exercise has been formatted.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each exercise As LineGraphsExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, _
                                                    Appearance.MyColor, _
                                                    Appearance.MyKeyColor, _
                                                    GraphWidth, _
                                                    GraphHeight, _
                                                    GraphTitle, _
                                                    YAxisTitle, _
                                                    XAxisTitle, _
                                                    GraphBackgroundColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As LineGraphsExercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub

#End Region

#End Region

#End Region

#Region "Methods - XML"

#Region "Methods - XML - Write"
        ''' <summary>
        ''' Writes an element named by ElementName holding the General properties, then the base
        ''' class content, then a ValueSets element with each value set; ReadElement expects this
        ''' layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As LineGraphsValueSet In ValueSets
                ' Each value set writes its own content into the open ValueSets element.
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function
#End Region

#Region "Methods - XML - Write Options"
        ''' <summary>
        ''' Saves only settings, the General properties and the base options, without the value sets
        ''' that WriteElement includes.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

#End Region

#Region "Methods - XML - Read"
        ''' <summary>
        ''' Mirrors WriteElement: it reads the General properties, turns each child of the first
        ''' ValueSets element into a value set appended to ValueSets, then reads the base content.
        ''' Each value set's ReadXml receives an iterator over that set's own child elements.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            Dim valueSet As LineGraphsValueSet
            Dim subIterator As XPathNodeIterator
            Dim childIterator As XPathNodeIterator
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            subIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            subIterator.MoveNext()
            subIterator = subIterator.Current.SelectChildren(XPathNodeType.Element)
            If subIterator.Count > 0 Then
                Do While subIterator.MoveNext()
                    valueSet = New LineGraphsValueSet
                    childIterator = subIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(childIterator)
                    ValueSets.Add(valueSet)
                Loop
            End If
            MyBase.ReadElement(iterator)
        End Sub
#End Region

#Region "Methods - XML - Read Options"
        ''' <summary>
        ''' Reads back only the settings that WriteOptions writes.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub
#End Region

#End Region

#Region "Methods - Items"
        ''' <summary>
        ''' Only exercise items that are LineGraphsExercise are edited; any other item, including
        ''' Nothing, returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean

            If item Is Nothing Then Return False
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As LineGraphsExercise = TryCast(item, LineGraphsExercise)
                If exercise IsNot Nothing Then Return exercise.Edit()
            End If
            Return False
        End Function

#End Region

#Region "Methods - IClonable"
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references, so the copy gets its own value set and label
            ' collections from Clone, plus a new GraphProgressions with the same five flags. The
            ' copy is then passed to the Clone overload that takes an object, and that result is
            ' returned.
            Dim returnval As LineGraphs = CType(MemberwiseClone(), LineGraphs)
            returnval._valueSets = CType(ValueSets.Clone, TCollection(Of LineGraphsValueSet))
            returnval._dataLabels = CType(DataLabels.Clone, TCollection(Of DataLabel))
            returnval._graphProgressions = New GraphProgressions
            returnval._graphProgressions.Arc = GraphProgressions.Arc
            returnval._graphProgressions.ReverseArc = GraphProgressions.ReverseArc
            returnval._graphProgressions.Ascending = GraphProgressions.Ascending
            returnval._graphProgressions.Descending = GraphProgressions.Descending
            returnval._graphProgressions.Random = GraphProgressions.Random
            returnval = CType(Clone(returnval), LineGraphs)
            Return returnval
        End Function
#End Region
    End Class


End Namespace
