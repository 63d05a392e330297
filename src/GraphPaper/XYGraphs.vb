' Builds a worksheet of blank coordinate grids. XYGraphs holds the grid settings, shows them in a
' SmartPropertyGrid and reads and writes them as XML under "General". XYGraphsExercise wraps one
' XYGraph and passes layout, colour, drawing and cloning on to it. Generating runs CreateExercises
' then CreateStructure, and opening adds RefreshStructure. Each step walks the Items list filled
' by the step before, so the order matters.
Imports VisualHint.SmartPropertyGrid
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData
Imports System.Drawing.Drawing2D

Namespace GraphPaper

    Public Class XYGraphs

        Inherits ExerciseSet

#Region " Property Implementation "

        ''' <summary>
        ''' Default 10 by 10 grid. The validator attribute on each property limits grid edits to 2
        ''' to 40, but the setters assign directly, so values set in code are not checked.
        ''' </summary>
        Dim _columns As Integer = 10
        Dim _rows As Integer = 10

        ''' <summary>
        ''' Default size of 300, inside the 200 to 800 range that the validator on GraphSize
        ''' enforces for grid edits.
        ''' </summary>
        Dim _graphSize As Integer = 300
        Dim _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid

        ''' <summary>
        ''' Settings for the horizontal scale. _xStyle has a property, but GetProperties adds no row
        ''' for it.
        ''' </summary>
        Dim _xVisible As Boolean = True
        Dim _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        Dim _xIncrement As Integer = 1

        Dim _yVisible As Boolean = True
        Dim _yIncrement As Integer = 1

        ''' <summary>
        ''' The bounds 2 and 40 apply only when the value is edited through the property grid.
        ''' </summary>
        <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> _
        Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(ByVal value As Integer)
                _columns = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> _
        Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(ByVal value As Integer)
                _rows = value
            End Set
        End Property

        ''' <summary>
        ''' The bounds 200 and 800 apply only through the property grid. The setter accepts any
        ''' integer.
        ''' </summary>
        <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
            Public Property GraphSize() As Integer
            Get
                Return _graphSize
            End Get
            Set(ByVal value As Integer)
                _graphSize = value
            End Set
        End Property

        ''' <summary>
        ''' The two display labels pair with the enum values for the radio buttons built in
        ''' GetProperties.
        ''' </summary>
        <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"Solid", "Dots"})> _
        Public Property GraphLineStyle() As GraphingLineStyleEnumeration
            Get
                Return _graphLineStyle
            End Get
            Set(ByVal value As GraphingLineStyleEnumeration)
                _graphLineStyle = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property XVisible() As Boolean
            Get
                Return _xVisible
            End Get
            Set(ByVal value As Boolean)
                _xVisible = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"Numeric", "Alphabetic"})> _
        Public Property XStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _xStyle
            End Get
            Set(ByVal value As GraphingCoordinateStyleEnumeration)
                _xStyle = value
            End Set
        End Property

        ''' <summary>
        ''' The increment range is 1 to 999, enforced only for grid edits.
        ''' </summary>
        <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property XIncrement() As Integer
            Get
                Return _xIncrement
            End Get
            Set(ByVal value As Integer)
                _xIncrement = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property YVisible() As Boolean
            Get
                Return _yVisible
            End Get
            Set(ByVal value As Boolean)
                _yVisible = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
            Public Property YIncrement() As Integer
            Get
                Return _yIncrement
            End Get
            Set(ByVal value As Integer)
                _yIncrement = value
            End Set
        End Property

        ''' <summary>
        ''' Builds this set's property grid. GetInitialProperties2 returns the parent enumerator pe,
        ''' which every row and both scale subcategories hang under. GetFinalProperties runs last,
        ''' so its rows come after these. Every row gets the same ExerciseSetGenerate tag.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            ' Throws before any row is appended, so the grid is never left half built.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            ' categoryGeneral is reused to hold each newly appended row, not only the general
            ' category.
            Dim categoryGeneral As PropertyEnumerator = Nothing
            Dim pe, categoryXScale As PropertyEnumerator

            pe = Nothing

            categoryGeneral = Nothing
            categoryXScale = Nothing

            pe = GetInitialProperties2(propGrid)


            ' Columns and Rows use the up-down editor, which works with the 2 to 40 validator.
            categoryGeneral = propGrid.AppendProperty(pe, 4, "Columns", Me, "Columns", "")
            categoryGeneral.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            categoryGeneral.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            categoryGeneral = propGrid.AppendProperty(pe, 4, "Rows", Me, "Rows", "")
            categoryGeneral.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            categoryGeneral.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            categoryGeneral = propGrid.AppendProperty(pe, 5, "Graph Size", Me, "GraphSize", "")
            categoryGeneral.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            categoryGeneral.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            ' Line Style is a radio-button row rather than a drop-down list.
            categoryGeneral = propGrid.AppendProperty(pe, 3, "Line Style", Me, "GraphLineStyle", "")
            categoryGeneral.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            categoryGeneral.Property.Value.Look = New PropertyRadioButtonLook()
            ' The row height is multiplied by the number of displayed values, so each option gets
            ' its own line. The two labels from the attribute give a multiplier of 2.
            categoryGeneral.Property.HeightMultiplier = categoryGeneral.Property.Value.GetDisplayedValues().Length
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            categoryGeneral.Property.Comment = "Sets the graph line style."

            ' A subcategory under pe. The Visible and Increment rows below are appended to it, not
            ' to pe.
            categoryXScale = propGrid.AppendSubCategory(pe, 1, "Horizontal Scale")
            categoryGeneral = propGrid.AppendProperty(categoryXScale, 2, "Visible", Me, "XVisible", "")
            categoryGeneral.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            categoryGeneral.Property.Value.Look = New PropertyCheckboxLook()
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            categoryGeneral.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

            ' No feel is assigned here, unlike Columns, Rows and Graph Size.
            categoryGeneral = propGrid.AppendProperty(categoryXScale, 5, "Increment", Me, "XIncrement", "")
            categoryGeneral.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            Dim categoryYScale As PropertyEnumerator
            ' Repeats the horizontal-scale pattern for the vertical scale, bound to YVisible and
            ' YIncrement.
            categoryYScale = propGrid.AppendSubCategory(pe, 1, "Vertical Scale")

            categoryGeneral = propGrid.AppendProperty(categoryYScale, 2, "Visible", Me, "YVisible", "")
            categoryGeneral.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            categoryGeneral.Property.Value.Look = New PropertyCheckboxLook()
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            categoryGeneral.Property.Comment = "Determines whether the vertical scale is visible on the graph."

            categoryGeneral = propGrid.AppendProperty(categoryYScale, 5, "Increment", Me, "YIncrement", "")
            categoryGeneral.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            categoryGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            ' Must come after all rows are appended, so the base rows appear at the end.
            GetFinalProperties(propGrid)

        End Sub

#End Region

        ''' <summary>
        ''' Sets the defaults for a new set: two exercises, no answer bank, and allowed for limited
        ''' printing.
        ''' </summary>
        Public Sub New()

            ElementName = "GraphPaper.XYGraphs"
            Name = "XY Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            HasAnswerBank = False
            OkToPrintForLimited = True
            NumberOfExercises = 2

        End Sub

        ''' <summary>
        ''' Rebuilds the exercises and their grids from Columns and Rows before the base generation
        ''' runs. Formatting is not applied here, because RefreshStructure is called only from
        ''' SetupAfterOpen and Refresh.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After a document is read, Items is rebuilt from the restored settings and formatted.
        ''' Only then does the base class get the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, then each graph is reformatted and re-measured with the
        ''' current Appearance and Numbering settings.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()

            MyBase.ExerciseSetUpdate()

        End Sub

        ''' <summary>
        ''' The grids come only from Columns and Rows, so there is no data to regenerate.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            'no op
        End Sub

        ''' <summary>
        ''' Replaces every item with a fresh XYGraphsExercise, indexed from 0. If NumberOfExercises
        ''' is 0 or less, Items ends up empty.
        ''' </summary>
        Public Sub CreateExercises()

            Items.Clear()

            Dim newExercise As XYGraphsExercise

            For exerciseIndex As Integer = 0 To NumberOfExercises - 1

                newExercise = New XYGraphsExercise()
                newExercise.ExerciseIndex = exerciseIndex
                Items.Add(newExercise)

            Next

        End Sub

        ''' <summary>
        ''' The typed For Each variable casts each item to XYGraphsExercise. Any other item type in
        ''' Items would raise InvalidCastException.
        ''' </summary>
        Public Sub CreateStructure()

            Dim exercise As XYGraphsExercise

            For Each exercise In Items
                ' Each exercise's graph is built with the same column and row counts.
                exercise.CreateStructure(Columns, Rows)
            Next

        End Sub

        ''' <summary>
        ''' Runs in two passes. CalculateDimensions reads Graph.Width, Graph.Height and
        ''' ExerciseNumberingAreaWidth, so sizes are measured only after every exercise has its
        ''' format and number applied.
        ''' </summary>
        Public Sub RefreshStructure()

            Dim exercise As XYGraphsExercise
            For Each exercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, GraphSize, XVisible, XIncrement, YVisible, YIncrement, GraphLineStyle)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each exercise In Items
                exercise.CalculateDimensions()
            Next

        End Sub

        ''' <summary>
        ''' Writes one element named by ElementName. The "General" properties come first, then the
        ''' base content inside the same element, and then the element is closed.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Writes the same "General" properties and base options as WriteElement, but without a
        ''' wrapping element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer

        End Function

        ''' <summary>
        ''' A Nothing iterator is ignored quietly: nothing is read and the base is not called.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)
            End If

        End Sub

        ''' <summary>
        ''' Reads the same "General" properties as ReadElement, then the base options. A Nothing
        ''' iterator is ignored.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If

        End Sub

        ''' <summary>
        ''' Delegates only for exercise items that are XYGraphsExercise. Any other input reaches End
        ''' Function with no Return, which gives the VB default of False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

            If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim localItem As XYGraphsExercise = TryCast(item, XYGraphsExercise)
                If localItem IsNot Nothing Then Return localItem.Edit()
            End If

        End Function

        ''' <summary>
        ''' MemberwiseClone copies all of this class's value fields. The copy is then passed to the
        ''' base Clone to finish.
        ''' </summary>
        Public Overrides Function Clone() As Object

            'clone the parent object
            Dim myXYGraphs As XYGraphs

            myXYGraphs = DirectCast(MemberwiseClone(), XYGraphs)

            myXYGraphs = DirectCast(MyBase.Clone(myXYGraphs), XYGraphs)

            Return myXYGraphs

        End Function

    End Class

    ''' <summary>
    ''' An exercise made of one XYGraph, placed to the right of the exercise-number area.
    ''' </summary>
    Public Class XYGraphsExercise

        Inherits Items.Exercise

#Region " Property Implementation "

        Dim _graph As XYGraph

        Public Property Graph() As XYGraph
            Get
                Return _graph
            End Get
            Set(ByVal value As XYGraph)
                _graph = value
            End Set
        End Property

#End Region

        Public Sub New()

            ' The graph is created here, so the methods below can use Graph without a null check
            ' unless the property is later set to Nothing.
            Graph = New XYGraph()

        End Sub

        ''' <summary>
        ''' Declared Overloads because its signature differs from any inherited CreateStructure.
        ''' </summary>
        Public Overloads Sub CreateStructure(ByVal columns As Integer, ByVal rows As Integer)

            Graph.Build(columns, rows)

        End Sub

        Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, _
                                      ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, _
                                      ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration)

            ' A missing font falls back to a 12-point sans-serif font, so Graph.Refresh always
            ' gets one.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
            Graph.Refresh(font, color, keyColor, graphSize, horizontalVisible, horizontalIncrement, verticalVisible, verticalIncrement, graphLineStyle)

        End Sub

        ''' <summary>
        ''' The 4 matches the gap used in SetLocationLeft. For example, a 300-wide graph with a
        ''' 30-wide numbering area gives OuterWidth 334. The height includes only the graph.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()

            InnerWidth = Graph.Width
            OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
            InnerHeight = Graph.Height

        End Sub

        ''' <summary>
        ''' The graph starts after the numbering area plus a 4-unit gap. For example, left 100 with
        ''' numbering width 30 puts the graph at 134.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

            MyBase.SetLocationLeft(left, columnWidth)
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)

        End Sub

        ''' <summary>
        ''' The graph's top edge lines up with the exercise's top.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)

            MyBase.SetLocationTop(top)
            Graph.SetLocationTop(top)

        End Sub

        ''' <summary>
        ''' Only the graph receives the key colour; the exercise number is not changed here.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

            Graph.RefreshKeyColor(keyColor)

        End Sub

        ''' <summary>
        ''' Shows a message that no editor is available and returns the default False.
        ''' </summary>
        Public Overrides Function Edit() As Boolean

            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)

        End Function

        ''' <summary>
        ''' There is no solution text for a blank graph.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String

            Return Nothing

        End Function

        ''' <summary>
        ''' Only the graph receives the new font colour.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

            Graph.ApplyFontColorChange(newColor)

        End Sub

        ''' <summary>
        ''' The exercise and its graph are moved by the same amount, so they keep the offset set in
        ''' SetLocationLeft.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)

        End Sub

        ''' <summary>
        ''' Moves the graph together with the exercise, so the two tops stay aligned.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)

        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the ExerciseNumber and Graph references. Both are then replaced
        ''' with their own Clone results, so the copy does not keep the source's references.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim myXYGraphsExercise As XYGraphsExercise

            myXYGraphsExercise = DirectCast(MemberwiseClone(), XYGraphsExercise)

            'clone objects
            myXYGraphsExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), Components.XLabel)
            myXYGraphsExercise.Graph = DirectCast(Graph.Clone(), XYGraph)

            Return myXYGraphsExercise

        End Function

        ''' <summary>
        ''' The number and the graph are drawn with the same offsets, zoom and key flag. The graph
        ''' is drawn after the number.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            Return Nothing

        End Function

    End Class

End Namespace
