' Defines a bar-graph worksheet exercise set whose settings are grid size, scale labels,
' mirroring, physical size and line style, plus the exercise type that holds one BarGraph per
' exercise. BarGraphs exposes the settings in a SmartPropertyGrid and saves and loads them as XML
' properties in the "General" category. The exercise list is rebuilt from these settings rather
' than kept as separate data. Rebuilding runs CreateExercises, then CreateStructure for the grid,
' then RefreshStructure for formatting, exercise numbers and finally dimensions. Each
' BarGraphsExercise forwards layout, color, clone and draw calls to its graph, placing it four
' units to the right of the numbering area.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Components
Imports VisualHint.SmartPropertyGrid

Namespace GraphPaper

    ''' <summary>
    ''' Exercise set that produces blank bar-graph grids. Every setting below is passed unchanged to
    ''' each exercise's BarGraph when the structure is built or refreshed.
    ''' </summary>
    Public Class BarGraphs
        Inherits ExerciseSet

#Region "Properties"
        Private _columns As Integer = 10
        ''' <summary>
        ''' The setter stores any integer. The 2 to 40 range is enforced only by the validator
        ''' attribute when the value is edited in the grid. The default is a 10 by 10 grid together
        ''' with Rows.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40), Browsable(True)> Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(ByVal value As Integer)
                _columns = value
            End Set
        End Property

        Private _rows As Integer = 10
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40), Browsable(True)> Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(ByVal value As Integer)
                _rows = value
            End Set
        End Property

        Private _mirrorScale As Boolean
        ''' <summary>
        ''' Passed to the graph as mirrorCoordinates. Defaults to False, so the scales are not
        ''' repeated on the opposite sides unless the user enables them.
        ''' </summary>
        <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property MirrorScale() As Boolean
            Get
                Return _mirrorScale
            End Get
            Set(ByVal value As Boolean)
                _mirrorScale = value
            End Set
        End Property

        Private _graphSize As Integer = 300
        ''' <summary>
        ''' The default of 300 is three inches under the unit given in the grid comment below. As
        ''' with the other validated properties, only the grid limits it to 200 to 800.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800), Browsable(True)> Public Property GraphSize() As Integer
            Get
                Return _graphSize
            End Get
            Set(ByVal value As Integer)
                _graphSize = value
            End Set
        End Property

        Private _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
        <PropertyValueDisplayedAs("Solid", "Dots"), Browsable(True)> Public Property GraphLineStyle() As GraphingLineStyleEnumeration
            Get
                Return _graphLineStyle
            End Get
            Set(ByVal value As GraphingLineStyleEnumeration)
                _graphLineStyle = value
            End Set
        End Property

        Private _xVisible As Boolean = True
        <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property XVisible() As Boolean
            Get
                Return _xVisible
            End Get
            Set(ByVal value As Boolean)
                _xVisible = value
            End Set
        End Property

        Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        <PropertyValueDisplayedAs("Numeric", "Alphabetic"), Browsable(True)> Public Property XStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _xStyle
            End Get
            Set(ByVal value As GraphingCoordinateStyleEnumeration)
                _xStyle = value
            End Set
        End Property

        Private _xOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        <PropertyValueDisplayedAs("Ascending", "Descending"), Browsable(True)> Public Property XOrder() As GraphingOrderEnumeration
            Get
                Return _xOrder
            End Get
            Set(ByVal value As GraphingOrderEnumeration)
                _xOrder = value
            End Set
        End Property

        Private _xStartPoint As Integer = 1
        ''' <summary>
        ''' The start point may be negative, while XIncrement below must be at least 1. The same
        ''' pairing applies to YStartPoint and YIncrement.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), Browsable(True)> Public Property XStartPoint() As Integer
            Get
                Return _xStartPoint
            End Get
            Set(ByVal value As Integer)
                _xStartPoint = value
            End Set
        End Property

        Private _xIncrement As Integer = 1
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)> Public Property XIncrement() As Integer
            Get
                Return _xIncrement
            End Get
            Set(ByVal value As Integer)
                _xIncrement = value
            End Set
        End Property

        Private _yVisible As Boolean = True
        <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property YVisible() As Boolean
            Get
                Return _yVisible
            End Get
            Set(ByVal value As Boolean)
                _yVisible = value
            End Set
        End Property

        Private _yStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        <PropertyValueDisplayedAs("Numeric", "Alphabetic"), Browsable(True)> Public Property YStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _yStyle
            End Get
            Set(ByVal value As GraphingCoordinateStyleEnumeration)
                _yStyle = value
            End Set
        End Property

        Private _yOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        <PropertyValueDisplayedAs("Ascending", "Descending"), Browsable(True)> Public Property YOrder() As GraphingOrderEnumeration
            Get
                Return _yOrder
            End Get
            Set(ByVal value As GraphingOrderEnumeration)
                _yOrder = value
            End Set
        End Property

        Private _yStartPoint As Integer = 1
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), Browsable(True)> Public Property YStartPoint() As Integer
            Get
                Return _yStartPoint
            End Get
            Set(ByVal value As Integer)
                _yStartPoint = value
            End Set
        End Property

        Private _yIncrement As Integer = 1
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)> Public Property YIncrement() As Integer
            Get
                Return _yIncrement
            End Get
            Set(ByVal value As Integer)
                _yIncrement = value
            End Set
        End Property
#End Region

#Region "Property Grid Methods"
        ''' <summary>
        ''' Builds the grid page. It starts with GetInitialProperties2, adds five general
        ''' properties, then two subcategories with the same five entries each for the horizontal
        ''' (X) and vertical (Y) scales, and finishes with GetFinalProperties. Each entry binds to a
        ''' property of this object by its name string, so renaming a property requires changing the
        ''' matching string here. Each entry is tagged ExerciseSetGenerate.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim propEnum As PropertyEnumerator = Nothing
            Dim mainCategory As PropertyEnumerator = Nothing
            Dim p As PropertyEnumerator = Nothing

            ' The general properties are appended to the enumerator returned by the base setup,
            ' not to a new category.
            propEnum = GetInitialProperties2(propGrid)

            p = propGrid.AppendProperty(propEnum, 4, "Columns", Me, "Columns", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            p.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            p = propGrid.AppendProperty(propEnum, 4, "Rows", Me, "Rows", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            p.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            p = propGrid.AppendProperty(propEnum, 2, "Mirror Scale", Me, "MirrorScale", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New PropertyCheckboxLook()
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Determines whether the scales are mirrored on the opposite sides of the graph."

            p = propGrid.AppendProperty(propEnum, 5, "Graph Size", Me, "GraphSize", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            p.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            p = propGrid.AppendProperty(propEnum, 3, "Line Style", Me, "GraphLineStyle", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            p.Property.Value.Look = New PropertyRadioButtonLook()
            ' Sizes the radio-button row to the number of displayed values, so each choice gets
            ' its own line. The two values "Solid" and "Dots" give a multiplier of 2.
            p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Sets the graph line style."

            ' mainCategory is reassigned for the vertical scale below, so the horizontal entries
            ' must be appended before that reassignment.
            mainCategory = propGrid.AppendSubCategory(propEnum, 1, "Horizontal Scale")

            p = propGrid.AppendProperty(mainCategory, 2, "Visible", Me, "XVisible", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New PropertyCheckboxLook()
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

            p = propGrid.AppendProperty(mainCategory, 3, "Style", Me, "XStyle", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            p.Property.Value.Look = New PropertyRadioButtonLook()
            p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Sets the style for the horizontal scale."

            p = propGrid.AppendProperty(mainCategory, 3, "Order", Me, "XOrder", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            p.Property.Value.Look = New PropertyRadioButtonLook()
            p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Sets the horizontal scale order."

            p = propGrid.AppendProperty(mainCategory, 5, "Start Point", Me, "XStartPoint", "")
            p.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            p = propGrid.AppendProperty(mainCategory, 5, "Increment", Me, "XIncrement", "")
            p.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            mainCategory = propGrid.AppendSubCategory(propEnum, 1, "Vertical Scale")

            p = propGrid.AppendProperty(mainCategory, 2, "Visible", Me, "YVisible", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New PropertyCheckboxLook()
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Determines whether the vertical scale is visible on the graph."

            p = propGrid.AppendProperty(mainCategory, 3, "Style", Me, "YStyle", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            p.Property.Value.Look = New PropertyRadioButtonLook()
            p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Sets the style for the vertical scale."

            p = propGrid.AppendProperty(mainCategory, 3, "Order", Me, "YOrder", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            p.Property.Value.Look = New PropertyRadioButtonLook()
            p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Sets the vertical scale order."

            p = propGrid.AppendProperty(mainCategory, 5, "Start Point", Me, "YStartPoint", "")
            p.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            p = propGrid.AppendProperty(mainCategory, 5, "Increment", Me, "YIncrement", "")
            p.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Runs after every set-specific property, so the entries it adds come after the scale
            ' subcategories.
            GetFinalProperties(propGrid)
        End Sub
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Defaults give two exercises and no answer bank. The exercises are not created here; they
        ''' are created by ExerciseSetGenerate or SetupAfterOpen.
        ''' </summary>
        Public Sub New()
            ElementName = "GraphPaper.BarGraphs"
            Name = "Bar Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            HasAnswerBank = False
            NumberOfExercises = 2
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Discards all current exercises and builds new ones at the current Columns and Rows
        ''' before the base generation runs. Formatting and dimensions are not applied here;
        ''' RefreshStructure runs from Refresh and SetupAfterOpen.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After a document is loaded, exercises are recreated from the set's properties instead of
        ''' being restored one by one. Formatting and dimensions are completed before the base call
        ''' receives the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' RefreshStructure reads the Appearance and Numbering fonts and colors, so those settings
        ''' are taken in their state after the base refresh.
        ''' </summary>
        Public Overrides Sub Refresh()
            'call the base class first
            MyBase.Refresh()

            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        Public Overrides Sub GenerateNewData()
        End Sub

        ''' <summary>
        ''' Clears Items first, so calling this twice never leaves duplicates. With
        ''' NumberOfExercises = 2 it adds two exercises with indices 0 and 1; with 0 the loop does
        ''' not run and Items stays empty.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()

            For i As Integer = 0 To NumberOfExercises - 1
                Dim exercise As New BarGraphsExercise()
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' The loop variable is typed BarGraphsExercise, so any other kind of item in Items raises
        ''' an InvalidCastException here. The same holds in RefreshStructure.
        ''' </summary>
        Public Sub CreateStructure()
            For Each item As BarGraphsExercise In Items
                item.CreateStructure(Columns, Rows)
            Next
        End Sub

        Public Sub RefreshStructure()
            For Each item As BarGraphsExercise In Items
                ' The sixteen arguments are positional and must stay in the same order as the
                ' parameters of RefreshStructureFormat. Several are Integer or Boolean, so a
                ' swapped pair would still compile.
                item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, MirrorScale, GraphSize, XVisible, XStyle, XOrder, XStartPoint, XIncrement, YVisible, YStyle, YOrder, YStartPoint, YIncrement, GraphLineStyle)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            'dimensions are calculated last, after all components have been refreshed
            For Each item As BarGraphsExercise In Items
                item.CalculateDimensions()
            Next
        End Sub
#End Region

#Region "XML Methods"
        ''' <summary>
        ''' Opens an element named by ElementName in a fixed namespace and writes this class's
        ''' "General" properties. It then lets the base class write its content inside the same
        ''' element before closing it, so base data is nested rather than written as a sibling.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.publisher.example")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes the same "General" properties as WriteElement, but without an enclosing element,
        ''' followed by the base options.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' A Nothing iterator returns without reading anything, and the base ReadElement is skipped
        ''' too. The properties read here are used when SetupAfterOpen rebuilds the exercises.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub
#End Region

#Region "Other"
        ''' <summary>
        ''' Returns False for Nothing, for any item that is not an exercise, and for any exercise of
        ''' another type. Otherwise the result is whatever the exercise's own Edit returns, which
        ''' for BarGraphsExercise is False after a message.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio5.Items.Item) As Boolean
            If item Is Nothing Then
                Return False
            End If

            If item.ItemType <> ItemTypeEnumeration.Exercise Then
                Return False
            End If

            Dim newItem As BarGraphsExercise = TryCast(item, BarGraphsExercise)

            If newItem IsNot Nothing Then
                Return newItem.Edit()
            End If

            Return False
        End Function

        ''' <summary>
        ''' Makes a field-by-field copy of this set, then passes that copy to the base Clone, whose
        ''' result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newSet As BarGraphs = CType(MemberwiseClone(), BarGraphs)
            newSet = CType(MyBase.Clone(newSet), BarGraphs)

            Return newSet
        End Function
#End Region

    End Class

    ''' <summary>
    ''' One exercise, made of the inherited exercise number and a single BarGraph. Every
    ''' positioning, coloring and drawing call is applied to both parts or only to the graph, as
    ''' marked below.
    ''' </summary>
    Public Class BarGraphsExercise
        Inherits ZallaLor.MathResourceStudio5.Items.Exercise

#Region "Properties"
        ''' <summary>
        ''' Each exercise gets its own BarGraph when constructed. Clone replaces it so that copies
        ''' do not share it.
        ''' </summary>
        Private _graph As BarGraph = New BarGraph()
        Public Property Graph() As BarGraph
            Get
                Return _graph
            End Get
            Set(ByVal value As BarGraph)
                _graph = value
            End Set
        End Property
#End Region

#Region "Constructor"
        Public Sub New()
        End Sub
#End Region

#Region "Methods"
        Public Overloads Sub CreateStructure(ByVal columns As Integer, ByVal rows As Integer)
            Graph.Build(columns, rows)
        End Sub

        ''' <summary>
        ''' A Nothing font is replaced by a 12-point sans-serif font before the graph is refreshed,
        ''' so Graph.Refresh does not receive a null font from this method.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration)
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
            End If

            Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle)
        End Sub

        ''' <summary>
        ''' The inner size is the graph alone. The outer width adds the numbering area and the same
        ''' 4-unit gap used in SetLocationLeft. A graph 300 wide with a 30-wide numbering area gives
        ''' an inner width of 300 and an outer width of 334.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerWidth = Graph.Width
            OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
            InnerHeight = Graph.Height
        End Sub

        ''' <summary>
        ''' Places the graph after the numbering area and the 4-unit gap. With left = 50 and a
        ''' numbering width of 30, the graph starts at 84. This offset must match the one in
        ''' CalculateDimensions.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
        End Sub

        ''' <summary>
        ''' The graph's top edge is aligned with the exercise's top edge, with no vertical offset.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            Graph.SetLocationTop(top)
        End Sub

        ''' <summary>
        ''' Only the graph receives the new key color; the base class is not called here.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Graph.RefreshKeyColor(keyColor)
        End Sub

        ''' <summary>
        ''' Shows an information message and always returns False.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
            Return False
        End Function

        Public Overrides Function AcquireFormattedSolution() As String
            Return Nothing
        End Function

        ''' <summary>
        ''' Only the graph's text color changes here; the exercise number is not recolored by this
        ''' override.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            Graph.ApplyFontColorChange(newColor)
        End Sub

        ''' <summary>
        ''' The base position and the graph move by the same amount, so the 4-unit gap set in
        ''' SetLocationLeft is preserved. AdjustLocationTop keeps the tops aligned the same way.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies references, so ExerciseNumber and Graph are replaced with the
        ''' results of their own Clone calls rather than left shared with the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newClone As BarGraphsExercise = CType(MemberwiseClone(), BarGraphsExercise)
            newClone.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
            newClone.Graph = CType(Graph.Clone(), BarGraph)
            Return newClone
        End Function

        ''' <summary>
        ''' Both parts get the same offsets, zoom and format. The number is drawn first, so the
        ''' graph is painted over it wherever they overlap.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
