Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components
Namespace MakeALineGraph
''' <summary>
''' A line graph with its data table placed to its right. Layout, colour and drawing calls are
''' passed on to both parts.
''' </summary>
Public Class LineGraphsExercise
    Inherits Exercise


#Region " Fields "

    Private _graph As New LineGraph
    Private _table As New LineGraphTable
    Private _valueSet As LineGraphsValueSet

#End Region

#Region " Properties "

    Public Property Graph() As LineGraph
        Get
            Return _graph
        End Get
        Set(ByVal Value As LineGraph)
            _graph = Value
        End Set
    End Property

    Public Property Table() As LineGraphTable
        Get
            Return _table
        End Get
        Set(ByVal Value As LineGraphTable)
            _table = Value
        End Set
    End Property
    Public Property ValueSet() As LineGraphsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal Value As LineGraphsValueSet)
            _valueSet = Value
        End Set
    End Property
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Graph and Table start as new objects and hold no data from this value set until
    ''' CreateStructure runs.
    ''' </summary>
    Public Sub New(ByVal valueset As LineGraphsValueSet)
        Me.ValueSet = valueset
    End Sub

#End Region

#Region " Methods "


    Public Shadows Sub CreateStructure()

        Graph.Build(ValueSet)
        Table.Build(ValueSet)

    End Sub

    ''' <summary>Refreshes the format (appearance) of the exercise 
    ''' by rebuilding the items that have variable sizes. Useful for things like 
    ''' htmlstrings and fonts which are dynamically sized, or to allow for reformatting
    ''' the exercise in a different size.
    ''' </summary>
    ''' <param name="font">The font to display the exercise in, or nothing to use a default</param>
    ''' <param name="color">The foreground color to use for the exercise</param>
    ''' <param name="keyColor">The color to make any key that is drawn - should be the same as or a lighten shade of color</param>
    ''' <param name="graphWidth">The width of the full graph in pixels</param>
    ''' <param name="graphHeight">The height of the graph</param>
    ''' <param name="graphTitle">The title of the graph</param>
    ''' <param name="yAxisTitle">The title of the y axis</param>
    ''' <remarks></remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphWidth As Integer, ByVal graphHeight As Integer, ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String, ByVal graphBackgroundColor As Color)

        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        Graph.Refresh(font, color, keyColor, graphWidth, graphHeight, graphTitle, yAxisTitle, xAxisTitle, graphBackgroundColor)
        ' The table always gets a width argument of 300, whatever graphWidth is.
        Table.Refresh(font, color, 300, graphBackgroundColor, graphTitle, yAxisTitle, xAxisTitle)

    End Sub

    ''' <summary>Calculates the width and height of the entire exercise.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        ' The 10-pixel gap between graph and table must match the one in SetLocationLeft. For
        ' example, a graph 400 wide and a table 300 wide give an inner width of 710. With a
        ' numbering area 30 wide, the outer width is 710 + 4 + 30 = 744.
        InnerWidth = Graph.Width + Table.Width + 10
        OuterWidth = InnerWidth + 4 + ExerciseNumberingAreaWidth


        ' The parts sit side by side, so the taller one sets the height.
        If Graph.Height > Table.Height Then
            InnerHeight = Graph.Height
        Else
            InnerHeight = Table.Height
        End If

    End Sub

    ''' <summary>Sets the horizontal location of the left of the entire exercise.
    ''' </summary>
    ''' <param name="left">The left location, in pixels</param>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The graph starts after the numbering area and the same 4-pixel margin added to
        ' OuterWidth.
        Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
        ' This reads the graph's new Left, so the graph must be placed first.
        Table.SetLocationLeft(Graph.Left + Graph.Width + 10)

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Graph.SetLocationTop(top)
        ' The graph must be placed first because GridTop depends on it. The table then starts one
        ' row height above the top of the graph's grid.
        Table.SetLocationTop(Graph.GridTop - Table.RowHeight)
    End Sub

    ''' <summary>
    ''' Only the graph draws a key, so the table is left unchanged.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Graph.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowInfoMessage(My.Resources.MessageNoEditor)
        ' Returning Nothing from a Boolean function gives False.
        Return Nothing
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        Graph.ApplyFontColorChange(newColor)
        Table.ApplyTextColorChange(newColor)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Graph.AdjustLocationLeft(leftAdjustment)
        Table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Graph.AdjustLocationTop(topAdjustment)
        Table.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function Clone() As Object
        Dim copy As LineGraphsExercise
        copy = DirectCast(MemberwiseClone(), LineGraphsExercise)
        ' MemberwiseClone shares these parts with the original. Giving the copy its own number,
        ' graph and table lets it be moved or recoloured without changing the original. ValueSet
        ' stays shared.
        copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
        copy.Graph = DirectCast(Graph.Clone(), LineGraph)
        copy.Table = DirectCast(Table.Clone(), LineGraphTable)
        Return copy
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' Each part draws at its own stored location, so all of them get the same offsets.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
