' Lays out and draws a bar-graph exercise made of a graph and a table, both built from one shared
' value set and placed side by side after the exercise number area. CreateStructure must run
' before CalculateDimensions, which reads the sizes of both parts. In SetLocationLeft and
' SetLocationTop the table is placed from the graph's final position, so the graph must be
' positioned first. Formatting, color, offset and draw calls are passed on to the parts. Edit only
' shows a message, and the solution and XML writer return Nothing.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Xml

Namespace MakeABarGraph
    Public Class BarGraphsExercise
        Inherits Exercise

#Region "Members"
        Private _graph As BarGraph
        Private _table As BarGraphTable
        ''' <summary>
        ''' The shared source data that both parts read when CreateStructure builds them.
        ''' </summary>
        Private _valueSet As BarGraphsValueSet
#End Region

#Region "Properties"
        Public Property Graph() As BarGraph
            Get
                Return _graph
            End Get
            Set(ByVal Value As BarGraph)
                _graph = Value
            End Set
        End Property

        Public Property Table() As BarGraphTable
            Get
                Return _table
            End Get
            Set(ByVal Value As BarGraphTable)
                _table = Value
            End Set
        End Property

        Public Property ValueSet() As BarGraphsValueSet
            Get
                Return _valueSet
            End Get
            Set(ByVal Value As BarGraphsValueSet)
                _valueSet = Value
            End Set
        End Property
#End Region

#Region "Constructor"
        ''' <summary>
        ''' The graph and table start empty and hold no data until CreateStructure builds them from
        ''' the stored value set.
        ''' </summary>
        Public Sub New(ByVal newValueSet As BarGraphsValueSet)
            MyBase.new()
            _graph = New BarGraph()
            _table = New BarGraphTable()
            ValueSet = newValueSet
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Both parts are built from the same value set, so the graph's bars and the table's rows
        ''' come from identical data.
        ''' </summary>
        Public Overloads Sub CreateStructure()
            Graph.Build(ValueSet)
            Table.Build(ValueSet)
        End Sub
        ''' <summary>
        ''' Pushes one set of font, colors and titles to both parts; the graph takes the given width
        ''' and height, while the table gets the constant 300 in their place.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, _
                                          ByVal color As Color, _
                                          ByVal keyColor As Color, _
                                          ByVal graphWidth As Integer, _
                                          ByVal graphHeight As Integer, _
                                          ByVal graphTitle As String, _
                                          ByVal yAxisTitle As String, _
                                          ByVal xAxisTitle As String, _
                                          ByVal graphBackgroundColor As Color)
            ' A missing font falls back to a 12-size sans-serif font, so both parts still receive
            ' a usable font.
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12)
            End If
            'Refresh the graph's formating
            Graph.Refresh(font, color, keyColor, graphWidth, graphHeight, graphTitle, yAxisTitle, xAxisTitle, graphBackgroundColor)
            'Refresh the table's formating
            Table.Refresh(font, color, 300, graphBackgroundColor, graphTitle, yAxisTitle, xAxisTitle)
        End Sub
        ''' <summary>
        ''' Inner width is the graph width, plus a 20 gap, plus the table width; a 400 graph and a
        ''' 200 table give 620, and with a 40 numbering area the outer width is 620 + 4 + 40 = 664.
        ''' Height is the taller of the two parts.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            'Determine the width of the exercise (not including the exercise number area)
            InnerWidth = Graph.Width + 20 + Table.Width
            'Determine the exercise's overall width
            OuterWidth = InnerWidth + 4 + ExerciseNumberingAreaWidth
            'Determine the height of the exercise
            If Graph.Height > Table.Height Then
                InnerHeight = Graph.Height
            Else
                InnerHeight = Table.Height
            End If
        End Sub
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            'Set the location of the graph and table (they become relative to the bar graph)
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
            ' The table starts 20 past the graph's right edge, matching the gap in
            ' CalculateDimensions; this depends on the graph's left edge set on the line above.
            Table.SetLocationLeft(Graph.Left + Graph.Width + 20)
        End Sub
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            'Set the location of the graph and table (they become relative to the bar graph)
            Graph.SetLocationTop(top)
            ' The table sits one table row above the graph's grid top, which depends on the graph
            ' top set on the previous line.
            Table.SetLocationTop(Graph.GridTop - Table.RowHeight)
        End Sub
        ''' <summary>
        ''' Only the graph receives the key color; the table is left unchanged.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Graph.ApplyKeyColorChange(keyColor)
        End Sub
        Public Overrides Function Edit() As Boolean
            ' No value is assigned, so the function returns the default False after showing the
            ' message.
            Utilities.ShowInfoMessage(My.Resources.Resources.MessageNoEditor)
        End Function
        Public Overrides Function AcquireFormattedSolution() As String
            Return Nothing
        End Function
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            Table.ApplyTextColorChange(newColor)
            Graph.ApplyFontColorChange(newColor)
        End Sub
        ''' <summary>
        ''' The exercise and both parts shift by the same amount, which keeps their relative spacing
        ''' intact.
        ''' </summary>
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
        ''' <summary>
        ''' MemberwiseClone copies only references, so the exercise number, graph and table are
        ''' cloned separately to give the copy its own parts; the value set stays shared with the
        ''' original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim exerciseCopy As BarGraphsExercise = CType(MemberwiseClone(), BarGraphsExercise)
            exerciseCopy.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
            exerciseCopy.Graph = CType(Graph.Clone, BarGraph)
            exerciseCopy.Table = CType(Table.Clone(), BarGraphTable)
            Return exerciseCopy
        End Function
        ''' <summary>
        ''' The number, graph and table are drawn in that order, each with the same offset, zoom and
        ''' key flag.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                               ByVal offsetLeft As Integer, _
                               ByVal offsetTop As Integer, _
                               ByVal zoom As Single, _
                               ByVal myStringFormat As System.Drawing.StringFormat, _
                               ByVal drawKey As Boolean)
            'Draw the exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            'Draw the graph
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            'Draw the table
            Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End Sub
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function
#End Region

    End Class
End Namespace
