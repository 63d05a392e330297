' Defines a line-graph worksheet set that stores grid and scale settings, shows them for editing
' in a property grid, and builds one LineGraphsExercise per exercise with those settings applied.
' GetProperties binds each grid row to a property of this object by name. ExerciseSetGenerate and
' SetupAfterOpen rebuild the exercises and their grids before calling the base class, and
' SetupAfterOpen also formats them. Refresh reformats the existing exercises without rebuilding
' them. The settings go into each exercise's graph through RefreshStructure, and they are saved
' and restored as XML through the base element and options methods.
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace GraphPaper

    ''' <summary>
    ''' Provides a base to create forms of LineGraphs.
    ''' </summary>
    Public Class LineGraphs
        Inherits ZallaLor.MathResourceStudio5.DocData.ExerciseSet

        ''' <summary>
        ''' Number of grid columns, 10 by default and passed to each graph's Build. The grid
        ''' validator limits edits to 2 through 40, but the setter itself does not check the range,
        ''' so values set in code or read from XML are stored as given.
        ''' </summary>
        Private _columns As Integer = 10
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {2, 40})> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(ByVal value As Integer)
                _columns = value
            End Set
        End Property

        ''' <summary>
        ''' Number of grid rows, 10 by default, with the same 2 to 40 grid limit as Columns and no
        ''' check in the setter.
        ''' </summary>
        Private _rows As Integer = 10
        <System.ComponentModel.Browsable(True)> _
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {2, 40})> _
        Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(ByVal value As Integer)
                _rows = value
            End Set
        End Property

        ''' <summary>
        ''' False by default; it reaches each graph as the mirrorCoordinates argument of
        ''' RefreshStructureFormat.
        ''' </summary>
        Private _mirrorScale As Boolean
        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property MirrorScale() As Boolean
            Get
                Return _mirrorScale
            End Get
            Set(ByVal value As Boolean)
                _mirrorScale = value
            End Set
        End Property

        ''' <summary>
        ''' Graph size, 300 by default. The grid limits edits to 200 through 800, and each refresh
        ''' passes the value to every exercise's graph.
        ''' </summary>
        Private _graphSize As Integer = 300
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {200, 800})> _
        <System.ComponentModel.Browsable(True)> _
        Public Property GraphSize() As Integer
            Get
                Return _graphSize
            End Get
            Set(ByVal value As Integer)
                _graphSize = value
            End Set
        End Property

        ''' <summary>
        ''' Line style of the graph, Solid by default. The grid shows the two choices as the labels
        ''' "Solid" and "Dots", and their count sets the height of the radio-button row in
        ''' GetProperties.
        ''' </summary>
        Private _graphLineStyle As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
        <PropertyValueDisplayedAs("Solid", "Dots")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property GraphLineStyle() As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingLineStyleEnumeration
            Get
                Return _graphLineStyle
            End Get
            Set(ByVal value As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingLineStyleEnumeration)
                _graphLineStyle = value
            End Set
        End Property

        ''' <summary>
        ''' True by default; set to False to hide the horizontal scale.
        ''' </summary>
        Private _xVisible As Boolean = True
        <System.ComponentModel.Browsable(True)> _
        <PropertyValueDisplayedAs("", "")> _
        Public Property XVisible() As Boolean
            Get
                Return _xVisible
            End Get
            Set(ByVal value As Boolean)
                _xVisible = value
            End Set
        End Property

        ''' <summary>
        ''' Numbers by default. The grid labels the two choices "Numeric" and "Alphabetic".
        ''' </summary>
        Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        <System.ComponentModel.Browsable(True)> _
        <PropertyValueDisplayedAs("Numeric", "Alphabetic")> _
        Public Property XStyle() As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingCoordinateStyleEnumeration
            Get
                Return _xStyle
            End Get
            Set(ByVal value As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingCoordinateStyleEnumeration)
                _xStyle = value
            End Set
        End Property

        ''' <summary>
        ''' Ascending by default. The grid labels the two choices "Ascending" and "Descending".
        ''' </summary>
        Private _xOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        <PropertyValueDisplayedAs("Ascending", "Descending")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property XOrder() As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingOrderEnumeration
            Get
                Return _xOrder
            End Get
            Set(ByVal value As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingOrderEnumeration)
                _xOrder = value
            End Set
        End Property

        ''' <summary>
        ''' Value of the first horizontal mark. As an Integer field with no initializer it starts at
        ''' 0, and the grid limits edits to -999 through 999.
        ''' </summary>
        Private _xStartPoint As Integer
        <System.ComponentModel.Browsable(True)> _
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property XStartPoint() As Integer
            Get
                Return _xStartPoint
            End Get
            Set(ByVal value As Integer)
                _xStartPoint = value
            End Set
        End Property

        ''' <summary>
        ''' Step between horizontal marks, 1 by default. The grid minimum of 1 keeps a grid edit
        ''' from setting a zero or negative step.
        ''' </summary>
        Private _xIncrement As Integer = 1
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {1, 999})> _
        <System.ComponentModel.Browsable(True)> _
        Public Property XIncrement() As Integer
            Get
                Return _xIncrement
            End Get
            Set(ByVal value As Integer)
                _xIncrement = value
            End Set
        End Property

        ''' <summary>
        ''' True by default; the vertical counterpart of XVisible.
        ''' </summary>
        Private _yVisible As Boolean = True
        <System.ComponentModel.Browsable(True)> _
        <PropertyValueDisplayedAs("", "")> _
        Public Property YVisible() As Boolean
            Get
                Return _yVisible
            End Get
            Set(ByVal value As Boolean)
                _yVisible = value
            End Set
        End Property

        ''' <summary>
        ''' Numbers by default; the vertical counterpart of XStyle, with the same grid labels.
        ''' </summary>
        Private _yStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        <PropertyValueDisplayedAs("Numeric", "Alphabetic")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property YStyle() As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingCoordinateStyleEnumeration
            Get
                Return _yStyle
            End Get
            Set(ByVal value As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingCoordinateStyleEnumeration)
                _yStyle = value
            End Set
        End Property

        ''' <summary>
        ''' Ascending by default; the vertical counterpart of XOrder.
        ''' </summary>
        Private _yOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        <PropertyValueDisplayedAs("Ascending", "Descending")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property YOrder() As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingOrderEnumeration
            Get
                Return _yOrder
            End Get
            Set(ByVal value As Global.ZallaLor.MathResourceStudio5.GraphPaper.GraphingOrderEnumeration)
                _yOrder = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at 0; the grid limits edits to -999 through 999, as for XStartPoint.
        ''' </summary>
        Private _yStartPoint As Integer
        <System.ComponentModel.Browsable(True)> _
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property YStartPoint() As Integer
            Get
                Return _yStartPoint
            End Get
            Set(ByVal value As Integer)
                _yStartPoint = value
            End Set
        End Property

        ''' <summary>
        ''' Step between vertical marks, 1 by default, with a grid minimum of 1.
        ''' </summary>
        Private _yIncrement As Integer = 1
        <System.ComponentModel.Browsable(True)> _
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {1, 999})> _
        Public Property YIncrement() As Integer
            Get
                Return _yIncrement
            End Get
            Set(ByVal value As Integer)
                _yIncrement = value
            End Set
        End Property

        ''' <summary>
        ''' Populates the property grid and associates the properties to this object for the
        ''' line graphs.
        ''' </summary>
        ''' <param name="propGrid">The property grid to populate.</param>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            ' Fails at once on a null grid, because every later step appends rows to it.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim objPropertyEnumerator As PropertyEnumerator = Nothing
            Dim objPropertyEnumerator2 As PropertyEnumerator = Nothing
            Dim objPropertyEnumeratorGeneral As PropertyEnumerator = Nothing

            ' The enumerator returned by the base class becomes the parent for every row and
            ' subcategory added below.
            objPropertyEnumerator = GetInitialProperties2(propGrid)

            ' The fifth argument must match the public property name exactly, because the grid
            ' binds the row to that property on Me. Renaming a property therefore also means
            ' changing this string.
            objPropertyEnumerator2 = propGrid.AppendProperty(objPropertyEnumerator, 4, "Columns", Me, "Columns", "")
            objPropertyEnumerator2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            objPropertyEnumerator2.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            ' Every row added in this method carries the same ExerciseSetGenerate tag, so a new
            ' row should get it too if it is to behave like its siblings.
            objPropertyEnumerator2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumerator2 = propGrid.AppendProperty(objPropertyEnumerator, 4, "Rows", Me, "Rows", "")
            objPropertyEnumerator2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            objPropertyEnumerator2.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            objPropertyEnumerator2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumerator2 = propGrid.AppendProperty(objPropertyEnumerator, 2, "Mirror Scale", Me, "MirrorScale", "")
            objPropertyEnumerator2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            ' The checkbox feel and look are set together, so the Boolean is edited and drawn as a
            ' checkbox.
            objPropertyEnumerator2.Property.Value.Look = New PropertyCheckboxLook
            objPropertyEnumerator2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumerator2.Property.Comment = "Determines whether the scales are mirrored on the opposite sides of the graph."

            objPropertyEnumerator2 = propGrid.AppendProperty(objPropertyEnumerator, 5, "Graph Size", Me, "GraphSize", "")
            objPropertyEnumerator2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            objPropertyEnumerator2.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            objPropertyEnumerator2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumerator2 = propGrid.AppendProperty(objPropertyEnumerator, 3, "Line Style", Me, "GraphLineStyle", "")
            objPropertyEnumerator2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            objPropertyEnumerator2.Property.Value.Look = New PropertyRadioButtonLook
            ' The row height is scaled to the number of displayed values so each radio button gets
            ' its own line; for example, the two labels "Solid" and "Dots" give a multiplier of 2.
            objPropertyEnumerator2.Property.HeightMultiplier = objPropertyEnumerator2.Property.Value.GetDisplayedValues.Length
            objPropertyEnumerator2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumerator2.Property.Comment = "Sets the graph line style."

            ' The horizontal settings go into their own subcategory under the same parent; the X
            ' rows below attach to this enumerator and not to the top-level one.
            Dim objPropertyEnumeratorHorizontalScale As PropertyEnumerator = propGrid.AppendSubCategory(objPropertyEnumerator, 1, "Horizontal Scale")

            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorHorizontalScale, 2, "Visible", Me, "XVisible", "")
            objPropertyEnumeratorGeneral.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            objPropertyEnumeratorGeneral.Property.Value.Look = New PropertyCheckboxLook
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorHorizontalScale, 3, "Style", Me, "XStyle", "")
            objPropertyEnumeratorGeneral.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            objPropertyEnumeratorGeneral.Property.Value.Look = New PropertyRadioButtonLook
            objPropertyEnumeratorGeneral.Property.HeightMultiplier = objPropertyEnumeratorGeneral.Property.Value.GetDisplayedValues.Length
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the style for the horizontal scale."
            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorHorizontalScale, 3, "Order", Me, "XOrder", "")
            objPropertyEnumeratorGeneral.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            objPropertyEnumeratorGeneral.Property.Value.Look = New PropertyRadioButtonLook
            objPropertyEnumeratorGeneral.Property.HeightMultiplier = objPropertyEnumeratorGeneral.Property.Value.GetDisplayedValues.Length
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the horizontal scale order."

            ' Start Point and Increment get no Feel, so they use the grid's default editor instead
            ' of the up-down editor used for Columns and Rows.
            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorHorizontalScale, 5, "Start Point", Me, "XStartPoint", "")
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorHorizontalScale, 5, "Increment", Me, "XIncrement", "")
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            ' The vertical subcategory repeats the horizontal layout row for row, bound to the Y
            ' properties.
            Dim objPropertyEnumeratorVerticalScale As PropertyEnumerator = propGrid.AppendSubCategory(objPropertyEnumerator, 1, "Vertical Scale")

            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorVerticalScale, 2, "Visible", Me, "YVisible", "")
            objPropertyEnumeratorGeneral.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            objPropertyEnumeratorGeneral.Property.Value.Look = New PropertyCheckboxLook
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral.Property.Comment = "Determines whether the vertical scale is visible on the graph."

            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorVerticalScale, 3, "Style", Me, "YStyle", "")
            objPropertyEnumeratorGeneral.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            objPropertyEnumeratorGeneral.Property.Value.Look = New PropertyRadioButtonLook
            objPropertyEnumeratorGeneral.Property.HeightMultiplier = objPropertyEnumeratorGeneral.Property.Value.GetDisplayedValues.Length
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the style for the vertical scale."
            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorVerticalScale, 3, "Order", Me, "YOrder", "")
            objPropertyEnumeratorGeneral.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            objPropertyEnumeratorGeneral.Property.Value.Look = New PropertyRadioButtonLook
            objPropertyEnumeratorGeneral.Property.HeightMultiplier = objPropertyEnumeratorGeneral.Property.Value.GetDisplayedValues.Length
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the vertical scale order."

            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorVerticalScale, 5, "Start Point", Me, "YStartPoint", "")
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            objPropertyEnumeratorGeneral = propGrid.AppendProperty(objPropertyEnumeratorVerticalScale, 5, "Increment", Me, "YIncrement", "")
            objPropertyEnumeratorGeneral.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            objPropertyEnumeratorGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            ' The base class's final rows are appended after all line-graph rows, so they appear
            ' below them.
            GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' Sets the defaults a new set starts with. ElementName later names the XML element in
        ''' WriteElement, and NumberOfExercises = 2 makes CreateExercises build two exercises.
        ''' </summary>
        Public Sub New()
            ElementName = "GraphPaper.LineGraphs"
            Name = "Line Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            HasAnswerBank = False
            NumberOfExercises = 2

        End Sub

        ''' <summary>
        ''' Replaces all exercises, then builds their grids from the current Columns and Rows, and
        ''' only then lets the base class finish generation. No formatting step runs here.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Initializes the add of the items, creates them, and sets up the object
        ''' for drawing.
        ''' </summary>
        ''' <param name="width">The width of the page.</param>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' After a document is opened, this rebuilds and formats the exercises so their
            ' dimensions exist before the base class receives the page width.
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, then RefreshStructure pushes the current Appearance,
        ''' Numbering and scale settings into every exercise.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()

        End Sub

        ''' <summary>
        ''' Adds nothing to the base update.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Has no body, so calling it leaves the exercises and their graphs unchanged.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

        End Sub

        ''' <summary>
        ''' Discards every existing item and makes new, empty exercises numbered from 0. For
        ''' example, NumberOfExercises = 2 runs the loop for indices 0 and 1, and 0 leaves Items
        ''' empty.
        ''' </summary>
        Public Sub CreateExercises()

            Me.Items.Clear()
            Dim objCoordinateGraphExercise As LineGraphsExercise

            For intLoopExercises As Integer = 0 To NumberOfExercises - 1
                objCoordinateGraphExercise = New LineGraphsExercise
                objCoordinateGraphExercise.ExerciseIndex = intLoopExercises
                Me.Items.Add(objCoordinateGraphExercise)
            Next

        End Sub

        ''' <summary>
        ''' Builds a columns-by-rows grid in each exercise's graph. The loop casts every item to
        ''' LineGraphsExercise, as CreateExercises makes them, so any other item type in Items would
        ''' fail the cast.
        ''' </summary>
        Public Sub CreateStructure()

            Dim objCoordinateGraphExercise As LineGraphsExercise

            For Each objCoordinateGraphExercise In Items
                objCoordinateGraphExercise.CreateStructure(Columns, Rows)
            Next

        End Sub

        ''' <summary>
        ''' Works in two passes. All exercises are formatted first, then each one computes its size
        ''' from its graph's width and height, so the dimensions reflect the new formatting.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim objLineGraphsExercise As LineGraphsExercise

            For Each objLineGraphsExercise In Items
                ' The arguments are positional and must follow the parameter order of
                ' RefreshStructureFormat. A null Appearance font is replaced there by a 12-point
                ' sans-serif font.
                objLineGraphsExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, MirrorScale, GraphSize, XVisible, XStyle, XOrder, XStartPoint, XIncrement, YVisible, YStyle, YOrder, YStartPoint, YIncrement, GraphLineStyle)
                ' Exercise numbers take their font and color from the set's Numbering settings,
                ' which are separate from the graph's Appearance settings.
                objLineGraphsExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each objLineGraphsExercise In Items
                ' Sets each exercise's inner and outer width and its height from the graph size
                ' just applied.
                objLineGraphsExercise.CalculateDimensions()
            Next

        End Sub

        ''' <summary>
        ''' Writes the element and its properties as XML.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' Fails at once on a null writer, before any XML is written.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Opens an element named by ElementName, so the line-graph properties and the base
            ' content are nested together inside it.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            ' Writes this object's properties with the "General" argument, then the base content,
            ' and only then closes the element. ReadElement reads them back in the same order.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Writes the same properties as WriteElement but without a wrapping element, then appends
        ''' the base options.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' A null iterator is ignored, so nothing is read and the current settings stay as they
        ''' are.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Reads this class's properties before the base content, matching the order
                ' WriteElement uses.
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Null-tolerant counterpart of WriteOptions, reading this class's properties first and
        ''' then the base options.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' Returning Nothing from a Boolean function yields False, so a null item or a
            ' non-exercise item reports that nothing was edited.
            If item Is Nothing OrElse item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return Nothing
            ' TryCast gives Nothing for any exercise that is not a LineGraphsExercise; the
            ' function then ends without an explicit Return and yields False.
            Dim objCoordinateGraphExercise As LineGraphsExercise = TryCast(item, LineGraphsExercise)

            If objCoordinateGraphExercise IsNot Nothing Then
                Return objCoordinateGraphExercise.Edit()
            End If

        End Function

        ''' <summary>
        ''' MemberwiseClone copies this class's own fields. They are all Integers, Booleans and
        ''' enumerations, so the copy holds independent values, and the base Clone then processes
        ''' the new object.
        ''' </summary>
        Public Overrides Function [Clone]() As Object
            Dim objSet As LineGraphs

            objSet = MyClass.MemberwiseClone()
            objSet = CType(MyBase.Clone(objSet), Global.ZallaLor.MathResourceStudio5.GraphPaper.LineGraphs)
            Return objSet
        End Function

    End Class

End Namespace
