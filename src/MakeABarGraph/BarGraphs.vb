' Builds a bar-graph exercise set whose exercises each get one randomly generated height per data
' label, along with a small options object that chooses which shapes those heights may follow.
' Labels come from a settings file or built-in defaults when the set is constructed.
' GenerateNewData turns RangeLow, RangeHigh and the progression flags into value sets.
' CreateExercises then wraps each value set in a BarGraphsExercise, and CreateStructure and
' RefreshStructure build and format those exercises. Saving writes the general properties followed
' by every value set, and opening reads them back, so SetupAfterOpen rebuilds exercises without
' drawing new data.
Imports System.Collections.Generic
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items

Namespace MakeABarGraph
    ''' <summary>
    ''' Holds five independent on/off choices for the shape of generated heights; several may be on
    ''' at once, and BarGraphs picks among the enabled ones separately for each exercise.
    ''' </summary>
    Public Class GraphProgressions
        Implements IDisposable


        ''' <summary>
        ''' Icons for the five grid rows; the order they are added in New fixes the ImageIndex
        ''' values 0 to 4 used in GetProperties.
        ''' </summary>
        Private myImageList As New ImageList
#Region "Class-Level Variables"
        Private _random As Boolean
        ''' <summary>
        ''' Arc is the only flag that starts on, so a new set draws only arcs until the user changes
        ''' the choices.
        ''' </summary>
        Private _arc As Boolean = True
        Private _reverseArc As Boolean
        Private _ascending As Boolean
        Private _descending As Boolean
#End Region

#Region "Property Definitions----------------------------------------------------------------------------------"
        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Random() As Boolean
            Get
                Return _random
            End Get
            Set(ByVal value As Boolean)
                _random = value
            End Set
        End Property

        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Arc() As Boolean
            Get
                Return _arc
            End Get
            Set(ByVal value As Boolean)
                _arc = value
            End Set
        End Property

        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property ReverseArc() As Boolean
            Get
                Return _reverseArc
            End Get
            Set(ByVal value As Boolean)
                _reverseArc = value
            End Set
        End Property

        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Ascending() As Boolean
            Get
                Return _ascending
            End Get
            Set(ByVal value As Boolean)
                _ascending = value
            End Set
        End Property

        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Descending() As Boolean
            Get
                Return _descending
            End Get
            Set(ByVal value As Boolean)
                _descending = value
            End Set
        End Property

        ''' <summary>
        ''' Appends a Graph Progressions subcategory under the given enumerator with one checkbox
        ''' row per flag, each bound by name to the matching property on this instance, so ticking a
        ''' box sets the flag directly. It also points the grid at this object's image list,
        ''' replacing whatever list the grid held before.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
            Dim csubEnum As PropertyEnumerator = Nothing
            Dim cpropEnum As PropertyEnumerator = Nothing
            propGrid.ImageList = myImageList

            csubEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Progressions")
            cpropEnum = propGrid.AppendProperty(csubEnum, 2, "Arc", Me, "Arc", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            cpropEnum.Property.Value.Look = New PropertyCheckboxLook()
            ' ImageIndex 0 to 4 follows the order images are added in New: arc, reverse arc,
            ' ascend, descend, random; reordering either side puts the wrong icon on a row.
            cpropEnum.Property.ImageIndex = 0
            ' Every progression row carries the ExerciseSetGenerate tag, the same tag BarGraphs
            ' puts on its range and scale rows.
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum.Property.Comment = "Data progresses in an arc."

            cpropEnum = propGrid.AppendProperty(csubEnum, 2, "Reverse Arc", Me, "ReverseArc", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            cpropEnum.Property.Value.Look = New PropertyCheckboxLook()
            cpropEnum.Property.ImageIndex = 1
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum.Property.Comment = "Data progresses in a reverse arc."

            cpropEnum = propGrid.AppendProperty(csubEnum, 2, "Ascending", Me, "Ascending", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            cpropEnum.Property.Value.Look = New PropertyCheckboxLook()
            cpropEnum.Property.ImageIndex = 2
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum.Property.Comment = "Data progresses in an ascending line."

            cpropEnum = propGrid.AppendProperty(csubEnum, 2, "Descending", Me, "Descending", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            cpropEnum.Property.Value.Look = New PropertyCheckboxLook()
            cpropEnum.Property.ImageIndex = 3
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum.Property.Comment = "Data progresses in a descending line."

            cpropEnum = propGrid.AppendProperty(csubEnum, 2, "Random", Me, "Random", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            cpropEnum.Property.Value.Look = New PropertyCheckboxLook()
            cpropEnum.Property.ImageIndex = 4
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum.Property.Comment = "Data is random."
        End Sub
#End Region

        ''' <summary>
        ''' Adds the icons in the order GetProperties indexes them; the string keys are not used for
        ''' lookup anywhere in this class.
        ''' </summary>
        Public Sub New()

            myImageList.Images.Add("1", My.Resources.graphprogressionarc)
            myImageList.Images.Add("2", My.Resources.graphprogressionreversearc)
            myImageList.Images.Add("3", My.Resources.graphprogressionascend)
            myImageList.Images.Add("4", My.Resources.graphprogressiondescend)
            myImageList.Images.Add("5", My.Resources.graphprogressionrandom)
        End Sub

#Region "Xml Reading and Writing"
        Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
            ' The five flags are written as a DataProgressions group through XmlUtilities; a null
            ' writer is returned unchanged.
            If writer IsNot Nothing Then writer = XmlUtilities.WriteProperties(writer, Me, "DataProgressions")
            Return writer
        End Function

        Public Function ReadProperties(ByVal navigator As System.Xml.XPath.XPathNavigator) As Boolean
            Return True
        End Function
#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls


        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Only marks the object as disposed, so repeated calls leave it in the same state.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' An exercise set of bar graphs that owns the labels naming the bars, the value sets holding
    ''' their heights, and the size, title and color settings handed to each exercise when it is
    ''' refreshed.
    ''' </summary>
    Public Class BarGraphs
        Inherits DocData.ExerciseSet
        ''' <summary>
        ''' Creates a new instance of BarGraphs and initializes defaults values.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' ElementName is also the element name WriteElement opens for this set.
            Me.ElementName = "MakeABarGraph.BarGraphs"
            Name = "Bar Graphs"
            With Instructions
                .Text = My.Resources.InstructionsCompleteGraph
            End With
            HasAnswerBank = False
            OkToPrintForLimited = True
            ' GenerateNewData and CreateExercises both loop over NumberOfExercises, which keeps
            ' value sets and exercises paired by index.
            NumberOfExercises = 1
            ' Field initializers have already run at this point, so LoadDataItems replaces the
            ' empty label collection with file or default labels.
            LoadDataItems()
        End Sub

#Region "Class-Level Variables"
        ''' <summary>
        ''' One value set per exercise, filled by GenerateNewData or ReadElement; CreateExercises
        ''' reads it by index.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of BarGraphsValueSet)
        ''' <summary>
        ''' Bar labels in display order; each generated height takes its XValue from the label at
        ''' the same position.
        ''' </summary>
        Private _dataLabels As New MyCollections.TCollection(Of DataLabel)
        ''' <summary>
        ''' Together with _rangeLow, this bounds generated heights; the defaults give a 10 to 100
        ''' range.
        ''' </summary>
        Private _rangeHigh As Integer = 100
        Private _rangeLow As Integer = 10
        ''' <summary>
        ''' Each BarGraphs has its own options object, and Clone gives the copy a fresh one.
        ''' </summary>
        Private _graphProgressions As New GraphProgressions
        Private _scaleTopValue As Integer = 100
        Private _gridLines As Integer = 11
        Private _graphWidth As Integer = 300
        Private _graphHeight As Integer = 300
        ''' <summary>
        ''' Backing for the edit-button row; it stays empty because the setter discards input.
        ''' </summary>
        Private _editDataItems As String = String.Empty
        Private _graphTitle As String = "Graph Title"
        Private _yAxisTitle As String = "Y-Axis Title"
        Private _xAxisTitle As String = "X-Axis Title"
        Private _graphBackgroundColor As Color = Color.White
#End Region

#Region "Properites------------------------------------------------------------------------------------"
        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of BarGraphsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        Public ReadOnly Property DataLabels() As MyCollections.TCollection(Of DataLabel)
            Get
                Return _dataLabels
            End Get
        End Property

        <System.ComponentModel.Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        Public Property GraphProgressions() As GraphProgressions
            Get
                Return _graphProgressions
            End Get
            Set(ByVal value As GraphProgressions)
                _graphProgressions = value
            End Set
        End Property

        ''' <summary>
        ''' Becomes ScaleEnd of every value set, with ScaleStart fixed at 0; nothing in this class
        ''' ties it to RangeHigh.
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 1000)> _
        Public Property ScaleTopValue() As Integer
            Get
                Return _scaleTopValue
            End Get
            Set(ByVal value As Integer)
                _scaleTopValue = value
            End Set
        End Property

        ''' <summary>
        ''' Copied into every value set by GenerateNewData, which raises values below 3 to 3 before
        ''' copying.
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 3, 21)> _
        Public Property GridLines() As Integer
            Get
                Return _gridLines
            End Get
            Set(ByVal value As Integer)
                _gridLines = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
        Public Property GraphWidth() As Integer
            Get
                Return _graphWidth
            End Get
            Set(ByVal value As Integer)
                _graphWidth = value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
        <System.ComponentModel.Browsable(True)> _
        Public Property GraphHeight() As Integer
            Get
                Return _graphHeight
            End Get
            Set(ByVal value As Integer)
                _graphHeight = value
            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(MathResourceStudio5.Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditDataItems() As String
            Get
                Return _editDataItems
            End Get
            Set(ByVal value As String)
                ' The incoming text is replaced by an empty string, so the row never stores a
                ' value and serves only as the edit button described in GetProperties.
                value = String.Empty
                _editDataItems = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        Public Property GraphTitle() As String
            Get
                Return _graphTitle
            End Get
            Set(ByVal value As String)
                _graphTitle = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        Public Property YAxisTitle() As String
            Get
                Return _yAxisTitle
            End Get
            Set(ByVal value As String)
                _yAxisTitle = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        Public Property XAxisTitle() As String
            Get
                Return _xAxisTitle
            End Get
            Set(ByVal value As String)
                _xAxisTitle = value
            End Set
        End Property

        <ForceEditor()> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Editor(GetType(MathResourceStudio5.Properties.Editors.EditorColor), _
            GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property GraphBackgroundColor() As Color
            Get
                Return _graphBackgroundColor
            End Get
            Set(ByVal value As Color)
                _graphBackgroundColor = value
            End Set
        End Property
#End Region

#Region "Get Properties"
        ''' <summary>
        ''' Builds the grid between the base class's initial and final rows in three subcategories:
        ''' Graph Data, Titles and Graph Size. Range, scale, grid line, progression and size rows
        ''' are tagged ExerciseSetGenerate, while the label editor, background color and title rows
        ''' are tagged DocumentRefresh.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim categoryEnum As PropertyEnumerator = Nothing
            Dim csubEnum As PropertyEnumerator = Nothing
            Dim cpropEnum As PropertyEnumerator = Nothing

            ' GetInitialProperties supplies the category that every subcategory below is appended
            ' to.
            categoryEnum = GetInitialProperties(propGrid)

            csubEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Data")
            cpropEnum = propGrid.AppendProperty(csubEnum, 12, "Edit Data Labels", Me, "EditDataItems", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            cpropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            cpropEnum.Property.Comment = "Opens the data labels editor to add or edit labels for the x axis."
            cpropEnum = propGrid.AppendProperty(csubEnum, 1, "Data High", Me, "RangeHigh", "")
            cpropEnum.Property.Comment = "Sets the high end of the data values range for the y axis. Valid values: 1 to 1000"
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum = propGrid.AppendProperty(csubEnum, 1, "Data Low", Me, "RangeLow", "")
            cpropEnum.Property.Comment = "Sets the low end of the data values range for the y axis. Valid values: 1 to 1000"
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum = propGrid.AppendProperty(csubEnum, 1, "Scale Top Value", Me, "ScaleTopValue", "")
            cpropEnum.Property.Comment = "Sets the top end of the scale for the y axis. Valid values: 10 to 1000"
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum = propGrid.AppendProperty(csubEnum, 4, "Graph Lines", Me, "GridLines", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            cpropEnum.Property.Comment = "Determines the number of horizontal grid lines in the graph. Range 3 to 21."
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum = propGrid.AppendProperty(csubEnum, 1, "Graph Background Color", Me, _
                "GraphBackgroundColor", "")
            cpropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            cpropEnum.Property.Comment = "The color used to display the background of the graph. Press the ellipsis button to display the color selection dialog."

            ' The progression checkboxes nest inside the Graph Data subcategory, because csubEnum
            ' is passed as their parent.
            GraphProgressions.GetProperties(propGrid, csubEnum)

            csubEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Titles")
            cpropEnum = propGrid.AppendProperty(csubEnum, 1, "Graph Title", Me, "GraphTitle", "")
            cpropEnum.Property.Comment = "Sets the title of the graph."
            cpropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            cpropEnum = propGrid.AppendProperty(csubEnum, 1, "Y-Axis Title", Me, "YAxisTitle", "")
            cpropEnum.Property.Comment = "Sets the title of the y-axis."
            cpropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            cpropEnum = propGrid.AppendProperty(csubEnum, 1, "X-Axis Title", Me, "XAxisTitle", "")
            cpropEnum.Property.Comment = "Sets the title of the x-axis."
            cpropEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            csubEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Size")
            cpropEnum = propGrid.AppendProperty(csubEnum, 5, "Width", Me, "GraphWidth", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum.Property.Comment = "Sets the width of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            cpropEnum = propGrid.AppendProperty(csubEnum, 5, "Height", Me, "GraphHeight", "")
            cpropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            cpropEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            cpropEnum.Property.Comment = "Sets the height of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            ' Base-class rows come last, after the graph-specific groups.
            GetFinalProperties(propGrid)
        End Sub
#End Region

#Region "Exercise Generation---------------------------------------------------------------------------------"

        ''' <summary>
        ''' Order matters: value sets must exist before CreateExercises indexes them, and exercises
        ''' must exist before CreateStructure walks Items.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Used after opening a saved set. Value sets come from ReadElement, so no new data is
        ''' generated and the saved heights are kept. RefreshStructure applies the current format
        ''' and size before the base class receives the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Rebuild the structure (rows, columns, etc.) and update widths and heights of the cells.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Refresh()
            ' The base refresh runs first; then every exercise is reformatted and re-measured.
            MyBase.Refresh()
            RefreshStructure()
        End Sub

#End Region

#Region "Data Items labels -----------------------------------------------------------------------------"

        ''' <summary>
        ''' Loads bar labels from the file named in application settings. It falls back to
        ''' MakeBarGraphUtilities defaults when the verified path is empty, when no document comes
        ''' back, when the data file type check fails, or when the file yields no labels.
        ''' </summary>
        Private Sub LoadDataItems()
            Dim filePath As String = FileUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.BarGraphDataLabelsFilePath)
            If filePath = String.Empty Then
                _dataLabels = MakeBarGraphUtilities.GetDefaultItems()
            Else
                Dim reader As XmlDocument = New XmlDocument
                reader = XmlUtilities.GetNewXmlDocumentForRead(filePath)
                If reader Is Nothing Then
                    _dataLabels = MakeBarGraphUtilities.GetDefaultItems()
                    Return
                End If
                Dim navigator As System.Xml.XPath.XPathNavigator = reader.CreateNavigator()
                If Not XmlUtilities.DataFileTypeIsMatch(navigator, "BarGraphDataLabels") Then
                    _dataLabels = MakeBarGraphUtilities.GetDefaultItems()
                Else
                    Dim iterator As System.Xml.XPath.XPathNodeIterator
                    ' Takes the first DataLabels element in the document's namespace; its element
                    ' children are the individual labels.
                    iterator = navigator.SelectDescendants("DataLabels", "http://www.zallalor.com", True)
                    iterator.MoveNext()

                    iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                    Dim newDataLabel As DataLabel
                    If iterator.Count > 0 Then
                        While iterator.MoveNext()
                            newDataLabel = New DataLabel
                            newDataLabel.ReadXml(iterator)
                            ' Labels are appended through DataLabels, which returns the same
                            ' _dataLabels collection created by the field initializer.
                            DataLabels.Add(newDataLabel)
                            iterator.Current.MoveToParent()
                        End While
                    End If
                    ' A file with a DataLabels element but no label children still ends with the
                    ' default labels.
                    If DataLabels.Count = 0 Then
                        _dataLabels = MakeBarGraphUtilities.GetDefaultItems()
                    End If
                End If
            End If
        End Sub

#End Region

#Region "Exercise Set Update"

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region "Data Generation"

        ''' <summary>
        ''' Rebuilds ValueSets from scratch, giving each exercise one height per data label that
        ''' follows a progression drawn at random from the enabled ones. Except for random data,
        ''' heights start near one end of the data range and move toward the other in random steps,
        ''' clamped at RangeHigh while rising and at RangeLow while falling.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim low As Integer = RangeLow
            Dim high As Integer = RangeHigh
            Dim progression As Integer
            Dim arcPoint As Integer
            Dim sectionRange As Integer
            Dim change As Integer

            ' Fewer than three grid lines is raised to three before the value is copied into each
            ' value set.
            If GridLines < 3 Then GridLines = 3

            low = MyMath.Utilities.CheckMinValue(low, high)

            ' With no labels the inner loop would run zero times and leave every value set empty,
            ' so a single placeholder label is added.
            If DataLabels.Count = 0 Then
                Dim item As New DataLabel
                item.Name = "My Data Label"
                DataLabels.Add(item)
            End If

            Dim progressionList As List(Of Integer) = AcquireProgressionList()
            ' The range is split into thirds. With low 10 and high 100, sectionRange is 30,
            ' startRangeHigh is drawn with bounds 10 and 40, and endRangeLow with bounds 70 and
            ' 101, so rising data starts in the bottom third and heads for the top third.
            sectionRange = (high - low) \ 3
            Dim startRangeHigh As Integer = MyRandom.Next(low, low + sectionRange)
            Dim endRangeLow As Integer = MyRandom.Next(high - sectionRange, high + 1)
            ' arcPoint is the index of the arc's peak or trough; with six labels, 6 / 2 is already
            ' whole, so arcPoint is 3.
            arcPoint = CType(MyMath.Utilities.RoundToNextWholeNumber(CDec(DataLabels.Count / 2)), Integer)

            ' Old sets are discarded first, so after the loop the count equals NumberOfExercises.
            ValueSets.Clear()

            Dim i As Integer
            Dim j As Integer
            ' loopArcPoint carries the previous bar's height to the next label, and every
            ' progression except random builds on it.
            Dim loopArcPoint As Integer
            Dim newValueSet As BarGraphsValueSet
            Dim graphValue As BarGraphValue

            For i = 0 To NumberOfExercises - 1
                newValueSet = New BarGraphsValueSet
                newValueSet.ScaleStart = 0
                newValueSet.ScaleEnd = ScaleTopValue
                newValueSet.GridLines = GridLines
                ' Each exercise picks its own progression, so with several flags on, exercises in
                ' one set can differ in shape.
                progression = progressionList(MyRandom.Next(progressionList.Count))

                For j = 0 To DataLabels.Count - 1
                    graphValue = New BarGraphValue
                    Select Case progression
                        ' Arc: climb from startRangeHigh toward endRangeLow until arcPoint, then
                        ' fall. Each step is the gap between those two values shared over the
                        ' labels left, halved at arcPoint - 1, arcPoint and arcPoint + 1, and
                        ' never below 1, so the random draw always has a nonempty span.
                        Case 0 ' Arc
                            If j = 0 Then
                                loopArcPoint = startRangeHigh
                            ElseIf j = arcPoint - 1 Then
                                ' Example with six labels, start 30 and end 80 (gap 50): bar 1
                                ' rises with step bound 50 \ 2 = 25, bar 2 with 50 \ 1 \ 2 = 25,
                                ' and bar 3 with 50 \ 3 \ 2 = 8; bar 4 falls with 50 \ 2 \ 2 = 12,
                                ' and bar 5 with 50 \ 1 = 50, floored at RangeLow.
                                change = (endRangeLow - startRangeHigh) \ (arcPoint - j)
                                change = change \ 2
                                ' A small gap divided among many labels gives 0, so the step is
                                ' raised to 1.
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint, loopArcPoint + change + 1)
                                If loopArcPoint > high Then loopArcPoint = high

                            ElseIf j = arcPoint Then
                                change = (endRangeLow - startRangeHigh) \ (DataLabels.Count - j)
                                change = change \ 2
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint, loopArcPoint + change + 1)
                                If loopArcPoint > high Then loopArcPoint = high
                            ElseIf j = arcPoint + 1 Then
                                change = (endRangeLow - startRangeHigh) \ (DataLabels.Count - j)
                                change = change \ 2
                                If change < 1 Then change = 1
                                ' From the bar after the peak the direction turns: the new height
                                ' is drawn below the previous one and floored at RangeLow.
                                loopArcPoint = MyRandom.Next(loopArcPoint - change, loopArcPoint)
                                If loopArcPoint < low Then loopArcPoint = low
                            ElseIf j > arcPoint Then
                                change = (endRangeLow - startRangeHigh) \ (DataLabels.Count - j)
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint - change, loopArcPoint)
                                If loopArcPoint < low Then loopArcPoint = low
                            Else
                                ' The divisors here never reach zero: this branch runs only for j
                                ' below arcPoint - 1, and j never reaches DataLabels.Count in the
                                ' falling branches.
                                change = (endRangeLow - startRangeHigh) \ (arcPoint - j)
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint, loopArcPoint + change + 1)
                                If loopArcPoint > high Then loopArcPoint = high
                            End If

                        ' Reverse arc mirrors the arc, starting at endRangeLow and falling with
                        ' the same step sizes to a trough at arcPoint before rising again. It is
                        ' floored at RangeLow on the way down and capped at RangeHigh on the way
                        ' up.
                        Case 1 ' Reverse Arc
                            If j = 0 Then
                                loopArcPoint = endRangeLow
                            ElseIf j = arcPoint - 1 Then
                                change = (endRangeLow - startRangeHigh) \ (arcPoint - j)
                                change = change \ 2
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint - change, loopArcPoint)
                                If loopArcPoint < low Then loopArcPoint = low

                            ElseIf j = arcPoint Then
                                change = (endRangeLow - startRangeHigh) \ (DataLabels.Count - j)
                                change = change \ 2
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint - change, loopArcPoint)
                                If loopArcPoint < low Then loopArcPoint = low
                            ElseIf j = arcPoint + 1 Then
                                change = (endRangeLow - startRangeHigh) \ (DataLabels.Count - j)
                                change = change \ 2
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint, loopArcPoint + change + 1)
                                If loopArcPoint > high Then loopArcPoint = high
                            ElseIf j > arcPoint Then
                                change = (endRangeLow - startRangeHigh) \ (DataLabels.Count - j)
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint, loopArcPoint + change + 1)
                                If loopArcPoint > high Then loopArcPoint = high
                            Else
                                change = (endRangeLow - startRangeHigh) \ (arcPoint - j)
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint - change, loopArcPoint)
                                If loopArcPoint < low Then loopArcPoint = low
                            End If
                        Case 2 ' Ascend
                            ' Ascending: each step is the distance still left to endRangeLow
                            ' shared over the remaining labels, so the line tends to finish near
                            ' endRangeLow. With start 30, end 80 and six labels, bar 1 rises with
                            ' step bound (80 - 30) \ 5 = 10. The step worked out at j = 0 uses the
                            ' previous exercise's last height but is overwritten before use.
                            change = (endRangeLow - loopArcPoint) \ (DataLabels.Count - j)
                            If change < 1 Then change = 1
                            If j = 0 Then
                                loopArcPoint = startRangeHigh
                            Else
                                loopArcPoint = MyRandom.Next(loopArcPoint, loopArcPoint + change + 1)
                                If loopArcPoint > high Then loopArcPoint = high
                            End If

                        ' Descending: start at endRangeLow, then drop each bar by up to the
                        ' remaining distance to startRangeHigh shared over the labels left,
                        ' floored at RangeLow; the step computed at j = 0 is not used.
                        Case 3 ' Descend
                            If j = 0 Then
                                change = (endRangeLow - startRangeHigh) \ (DataLabels.Count - j)
                                If change < 1 Then change = 1
                                loopArcPoint = endRangeLow
                            Else
                                change = (loopArcPoint - startRangeHigh) \ (DataLabels.Count - j)
                                If change < 1 Then change = 1
                                loopArcPoint = MyRandom.Next(loopArcPoint - change - 1, loopArcPoint)
                                If loopArcPoint < low Then loopArcPoint = low
                            End If
                        Case 4 ' Random
                            ' Random ignores the previous height and draws each bar independently
                            ' with bounds low and high.
                            loopArcPoint = MyRandom.Next(low, high)
                        Case Else
                            loopArcPoint = MyRandom.Next(low, high)
                    End Select
                    ' Heights and labels are paired by position, so entry j of the value set names
                    ' its bar with DataLabels(j).
                    graphValue.YValue = loopArcPoint
                    graphValue.XValue = DataLabels(j).Name
                    newValueSet.Values.Add(graphValue)
                Next
                ValueSets.Add(newValueSet)
            Next
        End Sub
#End Region

#Region "Data Generation Helpers"
        ''' <summary>
        ''' Turns the flags into the codes that the Select Case in GenerateNewData switches on, from
        ''' 0 for arc to 4 for random. When every flag is off, random is added, so the list is never
        ''' empty and the random index pick always has an entry.
        ''' </summary>
        Private Function AcquireProgressionList() As List(Of Integer)
            Dim list As New List(Of Integer)
            If GraphProgressions.Arc Then
                list.Add(0) ' value represents arc
            End If
            If GraphProgressions.ReverseArc Then
                list.Add(1) ' value represents reverse arc
            End If
            If GraphProgressions.Ascending Then
                list.Add(2) ' value represents ascending line
            End If
            If GraphProgressions.Descending Then
                list.Add(3) ' value represents descending line
            End If
            If GraphProgressions.Random Then
                list.Add(4) ' value represents random
            End If
            If list.Count = 0 Then
                list.Add(4)
            End If
            Return list
        End Function

#End Region

#Region "Exercise Creation"
        ''' <summary>
        ''' Replaces Items with one BarGraphsExercise per exercise, each built on the value set at
        ''' the same index; ValueSets must already hold at least NumberOfExercises entries, as it
        ''' does after GenerateNewData or ReadElement.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim exercise As BarGraphsExercise
            Dim i As Integer
            For i = 0 To NumberOfExercises - 1
                exercise = New BarGraphsExercise(ValueSets(i))
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next
        End Sub

#End Region

#Region "CreateStructure"
        ''' <summary>
        ''' Like a constructor but can be called more than once. 
        ''' This method calls the constructors for all child objects.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CreateStructure()
            Dim exercise As BarGraphsExercise
            ' The loop variable is typed BarGraphsExercise, so Items is expected to hold only the
            ' exercises CreateExercises added.
            For Each exercise In Items
                exercise.CreateStructure()
            Next
        End Sub
#End Region

#Region "Refresh Methods"

        ''' <summary>
        ''' Pushes the set's fonts, colors, size, titles and background color into every exercise,
        ''' then measures each one in a second pass, so no exercise is measured before all of them
        ''' have been formatted.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim exercise As BarGraphsExercise
            For Each exercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, GraphWidth, _
                    GraphHeight, GraphTitle, YAxisTitle, XAxisTitle, GraphBackgroundColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub
#End Region

#Region "Character Output"
        ''' <summary>
        ''' Adds xml for this element to the XmlTextWriter
        ''' </summary>
        ''' <param name="writer">A valid XmlTextWriter</param>
        ''' <returns>The XmlTextWriter passed</returns>
        ''' <remarks></remarks>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            ' Value sets go last, inside a ValueSets element, which is the element ReadElement
            ' searches for when the set is opened.
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each graphValueSet As BarGraphsValueSet In ValueSets
                writer = graphValueSet.WriteXml(writer)
            Next

            ' The first end closes ValueSets; the second closes the set element opened above.
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Options carry only the General properties and the base options; value sets are not
            ' part of them.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function
#End Region

#Region "Read XML----------------------------------------------------------------------------------"

        ''' <summary>
        ''' Reads the General properties, then turns every element child of the first ValueSets
        ''' descendant into a new BarGraphsValueSet, and hands the iterator to the base class last.
        ''' Sets are appended in document order, which is the index order CreateExercises later
        ''' pairs with exercises.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                Dim buttonIterator As System.Xml.XPath.XPathNodeIterator
                Dim valueSetIterator As System.Xml.XPath.XPathNodeIterator
                buttonIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                buttonIterator.MoveNext()

                buttonIterator = buttonIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Dim shape As BarGraphsValueSet
                If buttonIterator.Count > 0 Then
                    While buttonIterator.MoveNext()
                        shape = New BarGraphsValueSet
                        ' Each value set reads from an iterator over its own element children, not
                        ' over the value-set element itself.
                        valueSetIterator = buttonIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        shape.ReadXml(valueSetIterator)
                        ValueSets.Add(shape)
                    End While
                End If
                MyBase.ReadElement(iterator)
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub
#End Region

        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' Only exercise items that are BarGraphsExercise are edited; any other item falls
            ' through, and the function returns False, the Boolean default.
            If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim thisExercise As BarGraphsExercise = TryCast(item, BarGraphsExercise)
                If thisExercise IsNot Nothing Then
                    Return thisExercise.Edit
                End If
            End If
        End Function

        Public Overrides Function EditElement1() As Boolean
            ' Opens the labels editor on the current labels. On OK the edited labels replace the
            ' collection and the whole set is regenerated, discarding existing heights; on cancel
            ' nothing changes and False is returned. The Using block disposes the dialog on both
            ' paths, including the early return.
            Using dlgLabels As New DataItemsEditor(DataLabels)
            Dim returnValue As DialogResult = dlgLabels.ShowDialog
            If returnValue = DialogResult.OK Then
                _dataLabels = dlgLabels.DataLabels
                ExerciseSetGenerate()
                Return True
            End If
            End Using
        End Function
#Region "ICloneable Members"
        Public Overloads Overrides Function Clone() As Object
            ' Starts from a shallow member copy, then gives the clone its own value-set and label
            ' collections through their Clone methods.
            Dim newMe As BarGraphs = CType(Me.MemberwiseClone, BarGraphs)
            newMe._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of BarGraphsValueSet))
            newMe._dataLabels = CType(DataLabels.Clone, MyCollections.TCollection(Of DataLabel))
            ' The clone gets its own options object with the five flags copied, so toggling
            ' progressions on one set leaves the other unchanged; the result then passes through
            ' the base Clone overload, whose return value is handed back.
            newMe._graphProgressions = New GraphProgressions
            newMe._graphProgressions.Arc = GraphProgressions.Arc
            newMe._graphProgressions.ReverseArc = GraphProgressions.ReverseArc
            newMe._graphProgressions.Ascending = GraphProgressions.Ascending
            newMe._graphProgressions.Descending = GraphProgressions.Descending
            newMe._graphProgressions.Random = GraphProgressions.Random
            newMe = CType(Me.Clone(newMe), BarGraphs)
            Return newMe
        End Function
#End Region
    End Class
End Namespace
