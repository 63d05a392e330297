Namespace GraphPaper

    ''' <summary>
    ''' Provides an exercise that contains a line graph.
    ''' </summary>
    Public Class LineGraphsExercise
        Inherits ZallaLor.MathResourceStudio5.Items.Exercise

        ''' <summary>
        ''' Each exercise owns its own LineGraph instance. Clone replaces it on the copy so that two
        ''' exercises never share one graph.
        ''' </summary>
        Private _graph As LineGraph = New Global.ZallaLor.MathResourceStudio5.GraphPaper.LineGraph

        ''' <summary>
        ''' Gets or sets the LineGraph object.
        ''' </summary>
        ''' <value>A LineGraph object.</value>
        ''' <returns>A LineGraph object.</returns>
        Public Property Graph() As Global.ZallaLor.MathResourceStudio5.GraphPaper.LineGraph
            Get
                Return _graph
            End Get
            Set(ByVal value As Global.ZallaLor.MathResourceStudio5.GraphPaper.LineGraph)
                _graph = value
            End Set
        End Property

        ''' <summary>
        ''' Initializes a new instance of LineGraphsExercise.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Builds only the grid. LineGraphs calls this before RefreshStructureFormat, which
        ''' supplies the fonts, scales and size.
        ''' </summary>
        Public Overloads Sub CreateStructure(ByVal columns As Integer, ByVal rows As Integer)
            Graph.Build(columns, rows)
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration)
            ' A missing font falls back to a 12 pt sans-serif font, so Graph.Refresh always
            ' receives one.
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
            End If

            Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle)

        End Sub

        ''' <summary>
        ''' Calculates the height and width of the exercise.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            ' The outer width reserves the numbering area plus a 4-unit gap beside the graph. For
            ' example, a 300-wide graph with a 30-wide numbering area gives 334. Only the graph
            ' sets the inner height.
            Me.InnerWidth = Graph.Width
            Me.OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
            Me.InnerHeight = Graph.Height
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Uses the same offset as CalculateDimensions. With left at 100 and a numbering width
            ' of 30, the graph starts at 134.
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)

        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            ' The graph shares the exercise's top edge, so the number sits beside it rather than
            ' above it.
            Graph.SetLocationTop(top)

        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

            Graph.RefreshKeyColor(keyColor)

        End Sub

        ''' <summary>
        ''' Shows a message that no editor is available.
        ''' </summary>
        ''' <returns>False, as the values are not changed.</returns>
        Public Overrides Function Edit() As Boolean
            ' There is no editor. The function returns the default False, so callers treat the
            ' exercise as unchanged.
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        End Function

        ''' <summary>
        ''' Acquires the solution in math.net formatting.
        ''' </summary>
        ''' <returns>A String containing the solution in math.net formatting.</returns>
        ''' <remarks>This feature is not available yet.</remarks>
        Public Overrides Function AcquireFormattedSolution() As String
            Return Nothing
        End Function

        ''' <summary>
        ''' Changes the graph's font color to the specified parameter.
        ''' </summary>
        ''' <param name="newColor">The new color applied to the item.</param>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            Graph.ApplyFontColorChange(newColor)
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)

        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)

        End Sub

        ''' <summary>
        ''' Creates a copy of the LineGraphsExercise object and its values.
        ''' </summary>
        ''' <returns>A copy of the LineGraphsExercise object.</returns>
        Public Overrides Function Clone() As Object
            Dim objCoordinateGraphExercise As LineGraphsExercise

            ' MemberwiseClone copies references only. The number label and the graph are therefore
            ' replaced with their own Clone results, so changes to the copy do not reach the
            ' original.
            objCoordinateGraphExercise = MyClass.MemberwiseClone()
            objCoordinateGraphExercise.ExerciseNumber = CType(objCoordinateGraphExercise.ExerciseNumber.Clone, Global.ZallaLor.MathResourceStudio5.Components.XLabel)
            objCoordinateGraphExercise.Graph = Graph.Clone
            Return objCoordinateGraphExercise

        End Function

        Public Overloads Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        End Function

    End Class

End Namespace
