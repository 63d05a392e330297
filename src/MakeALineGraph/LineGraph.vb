' Lays out and paints a line graph on a GDI+ surface from a LineGraphsValueSet. The grid has one
' column per data value plus a hidden column at each end, one row per gap between horizontal grid
' lines, and a cell where each row meets each column but the last. A column of y-scale labels and
' a row of slanted x-scale labels sit beside the grid. Calls go in a fixed order: Build creates
' the structure, Refresh sizes it and computes each column's data point height, SetLocationLeft
' and SetLocationTop place every part in unzoomed units, and Draw paints everything scaled by zoom
' and shifted by the offsets. The Adjust and Apply methods shift or recolor parts that are already
' placed, and Clone copies the structure.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports Statements "

Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Drawing.Drawing2D

#End Region

Namespace MakeALineGraph


    Public Class LineGraph
        Implements ICloneable

#Region " Class Declarations "

        ''' <summary>
        ''' One vertical slice of the grid, holding its position, its size, the value it plots and
        ''' the point height derived from it. Build adds the grid cells of every column but the last
        ''' hidden one to its Cells list.
        ''' </summary>
        Private Class Column
            Implements ICloneable

            ''' <summary>
            ''' These assignments go to the backing fields of the auto-properties, so a new column
            ''' starts with an empty cell list and a red key color.
            ''' </summary>
            Public Sub New()
                Me._cells = New TCollection(Of Cell)
                Me._keyColor = Color.Red
            End Sub

            Public Property Width As Single

            Public Property Height As Single

            Public Property Left As Single

            Public Property Top As Single

            Public Property DataPointHeight As Single

            Public Property YValue As Integer

            Public Property ScaleStart As Decimal

            Public Property Cells As TCollection(Of Cell)

            Public Property KeyColor As Color

            ''' <summary>
            ''' The point height is YValue's rise above ScaleStart as a share of yScale, applied to
            ''' the column height, measured up from the grid bottom: Height 300, yScale 50,
            ''' ScaleStart 0 and YValue 20 give 120. Height must
            ''' be set before this runs. A zero yScale is a Single division, so it gives a
            ''' non-finite ratio rather than an exception.
            ''' </summary>
            Public Sub CalculateDataPointHeight(ByVal yScale As Decimal)
                Dim PointHeightRatio As Single = Me.Height / CSng(yScale)
                ' YValue minus the Decimal ScaleStart is converted to Single and scaled by the
                ' ratio, so a value below ScaleStart gives a negative height: ScaleStart 10,
                ' YValue 5 and a ratio of 6 give -30, which puts the point below the grid bottom.
                Me.DataPointHeight = CSng(Me.YValue - Me.ScaleStart) * PointHeightRatio
            End Sub

            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub

            ''' <summary>
            ''' The adjust methods take whole-number deltas but add them to Single positions, so
            ''' fractional positions set by SetLocation survive repeated shifts.
            ''' </summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Paints only the column's left grid line, in black, from Top down to Top plus Height.
            ''' Each coordinate is scaled by zoom before the offset is subtracted, so the offsets
            ''' are in screen pixels while the stored positions stay unzoomed.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                'draw the grid lines
                Dim Pen As Pen
                ' Line thickness grows with magnification, so zoom 2 gives a 2-pixel line.
                Dim PenWidth As Single = 1 * zoom
                Pen = New Pen(Color.Black, PenWidth)


                'left
                Dim X1 As Single = (Me.Left) * zoom - offsetLeft
                Dim X2 As Single = (Me.Left) * zoom - offsetLeft
                Dim Y1 As Single = Me.Top * zoom - offsetTop
                Dim Y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
                Dim Y3 As Single = (Me.Top + (Me.Height - Me.DataPointHeight)) * zoom - offsetTop
                graphics.DrawLine(Pen, X1, Y1, X2, Y2)
                Pen.Dispose()

            End Sub

#Region " Clone "

            ''' <summary>
            ''' MemberwiseClone copies positions, sizes and colors, and then Cells is replaced with
            ''' a list of cloned cells, so the copy shares no cell objects with the original.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                'shallow copy
                Dim myCopy As Column = DirectCast(MyBase.MemberwiseClone, Column)

                'deep copy
                Dim cCells As New TCollection(Of Cell)
                For Each Cell As Cell In Me.Cells
                    cCells.Add(DirectCast(Cell.Clone, Cell))
                Next
                myCopy.Cells = cCells

                Return myCopy

            End Function

#End Region


        End Class

        ''' <summary>
        ''' One horizontal band of the grid, one row high. It draws a line in LineColor across its
        ''' top and a lighter line across its middle.
        ''' </summary>
        Private Class Row
            Implements ICloneable

            Public Sub New()
                Me._lineColor = Color.Black
                Me._cells = New TCollection(Of Cell)
            End Sub

            Public Property Width As Single

            Public Property Left As Single

            Public Property Top As Single

            Public Property Height As Single

            Public Property LineColor As Color

            Public Property Cells As TCollection(Of Cell)

            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, ByVal zoom As Single)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                'draw the grid lines
                Dim Pen As Pen
                Dim PenWidth As Single = 1 * zoom
                Pen = New Pen(Me.LineColor, PenWidth)
                ' The lines start 3 units left of the row, reaching into the gap before the y
                ' labels. Refresh sets Width to the grid width less one column, so the lines end
                ' at the left edge of the last hidden column.
                Dim GradientLeft As Single = (Me.Left - 3) * zoom - offsetLeft
                Dim GradientRight As Single = (Me.Left + Me.Width) * zoom - offsetLeft
                Dim GradientTop As Single = Me.Top * zoom - offsetTop
                ' Top and bottom are the same y value, so both strokes are horizontal.
                Dim GradientBottom As Single = Me.Top * zoom - offsetTop

                'draw the dark line at the top of the row
                graphics.DrawLine(Pen, GradientLeft, GradientTop, GradientRight, GradientBottom)

                'draw the light line about halfway down
                Dim LightColor As New Color
                ' The midline uses a lighter shade that ImageUtilities derives from LineColor. The
                ' first pen is disposed before a new pen is made for it.
                LightColor = ImageUtilities.LightenColor(Me.LineColor, 200)
                Pen.Dispose()
                Pen = New Pen(LightColor, PenWidth)
                ' The midline sits half a row below the top: Top 100, Height 40, zoom 1 and offset
                ' 0 put it at y 120.
                GradientTop = (Me.Top + (Me.Height / 2)) * zoom - offsetTop
                GradientBottom = (Me.Top + (Me.Height / 2)) * zoom - offsetTop
                graphics.DrawLine(Pen, GradientLeft, GradientTop, GradientRight, GradientBottom)

                Pen.Dispose()

            End Sub

#Region " Clone "

            Public Function Clone() As Object Implements System.ICloneable.Clone
                'shallow copy
                Dim myCopy As Row = DirectCast(MyBase.MemberwiseClone, Row)

                'deep copy
                Dim cCells As New TCollection(Of Cell)
                For Each Cell As Cell In Me.Cells
                    cCells.Add(DirectCast(Cell.Clone, Cell))
                Next
                myCopy.Cells = cCells

                Return myCopy

            End Function

#End Region

        End Class


        ''' <summary>
        ''' One text box used in three roles. A plain grid cell fills its background. A y-scale
        ''' label has YScale set and skips the fill. An x-scale label has XScale set and is drawn as
        ''' a slanted tick with rotated text. RowIndex and ColumnIndex point back into the graph's
        ''' row and column lists, and the layout methods copy positions from there.
        ''' </summary>
        Private Class Cell
            Implements ICloneable

            Public Sub New()
                Me._text = String.Empty
                Me._textColor = Color.Black
                Me._backgroundColor = Color.White
                Me._keyColor = Color.Red
                Me._lineColor = Color.Black
            End Sub

            Public Property XScale As Boolean

            Public Property YScale As Boolean

            Public Property ColumnIndex As Integer

            Public Property RowIndex As Integer

            Public Property Width As Single

            Public Property Height As Single

            Public Property Left As Single

            Public Property Top As Single

            Public Property Text As String

            Public Property Font As Font

            Public Property TextColor As Color

            Public Property BackgroundColor As Color

            Public Property KeyColor As Color

            Public Property LineColor As Color

            Public Property Alignment As StringAlignment

            Public Property LineAlignment As StringAlignment

            Public ReadOnly Property Answer As Boolean

            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Copies the shared style onto the cell. BackgroundColor takes the graph's background,
            ''' which DrawCell uses to fill plain grid cells.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, _
                               ByVal graphBackgroundColor As Color)

                Me.Font = font
                Me.TextColor = color
                Me.KeyColor = keyColor
                Me.BackgroundColor = graphBackgroundColor

            End Sub

            Public Sub RefreshKeyColor(ByVal keyColor As Color)
                Me.KeyColor = keyColor
            End Sub

#Region " Draw Methods "

            ''' <summary>
            ''' Both arguments are checked here, and the call is then routed by XScale, so DrawCell
            ''' and DrawXAxisItem rely on this method for those checks.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, ByVal zoom As Single, _
                            ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If

                If Me.XScale Then
                    Me.DrawXAxisItem(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Else
                    Me.DrawCell(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If

            End Sub

            ''' <summary>
            ''' Paints a grid cell or y label inside its zoomed rectangle. Cells with Answer set are
            ''' painted in the key color only when drawKey is True, and other cells are painted in
            ''' TextColor.
            ''' </summary>
            Public Sub DrawCell(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                                ByVal offsetTop As Integer, ByVal zoom As Single, _
                                ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

                Dim Brush As SolidBrush = Nothing
                Dim KeyBrush As New SolidBrush(Me.KeyColor)
                ' A font at the zoomed size is built on every call and disposed at the end: size
                ' 10 at zoom 1.5 gives 15.
                Dim ZoomFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

                Dim Left As Single = (Me.Left * zoom - offsetLeft)
                Dim Top As Single = (Me.Top * zoom - offsetTop)
                Dim Width As Single = Me.Width * zoom
                Dim Height As Single = Me.Height * zoom
                Dim Rectangle As New RectangleF(Left, Top, Width, Height)

                ' Y-scale cells sit beside the grid, so they get no background fill.
                If Not Me.YScale Then
                    Brush = New SolidBrush(Me.BackgroundColor)
                    graphics.FillRectangle(Brush, Rectangle)
                    Brush.Dispose()
                End If

                'draw the text                
                Dim StringFormat As StringFormat = DirectCast(myStringFormat.Clone, StringFormat)
                StringFormat.Alignment = Me.Alignment
                StringFormat.LineAlignment = Me.LineAlignment

                If Me.Answer Then
                    If drawKey Then
                        Brush = New SolidBrush(Me.KeyColor)
                        graphics.DrawString(Me.Text, ZoomFont, KeyBrush, Rectangle, StringFormat)
                    End If
                Else
                    Brush = New SolidBrush(Me.TextColor)
                    graphics.DrawString(Me.Text, ZoomFont, Brush, Rectangle, StringFormat)
                End If

                Brush.Dispose()
                KeyBrush.Dispose()
                ZoomFont.Dispose()
                StringFormat.Dispose()

            End Sub

            ''' <summary>
            ''' Draws a slanted tick whose upper end is the cell's top-left corner and whose lower
            ''' end lies one cell width to the left: Left 100, Width 50, Top 300, Height 40 and zoom
            ''' 1 run from (50,340) to (100,300). The label is then drawn rotated, only when drawKey
            ''' is True.
            ''' </summary>
            Public Sub DrawXAxisItem(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                                     ByVal offsetTop As Integer, ByVal zoom As Single, _
                                     ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

                ' The two x cells of the hidden columns keep the empty Text set by the
                ' constructor, so they return here and draw nothing.
                If Me.Text.Trim = String.Empty Then
                    Return
                End If

                'draw the grid lines
                Dim PenWidth As Single = 1 * zoom
                Dim LightColor As New Color
                LightColor = ImageUtilities.LightenColor(Me.LineColor, 150)
                Dim Pen As New Pen(LightColor, PenWidth)

                'draw the description line
                Dim GradientLeft As Single = (Me.Left - Me.Width) * zoom - offsetLeft
                Dim GradientRight As Single = (Me.Left) * zoom - offsetLeft
                Dim GradientTop As Single = (Me.Top) * zoom - offsetTop
                Dim GradientBottom As Single = (Me.Top + Me.Height) * zoom - offsetTop
                graphics.DrawLine(Pen, GradientLeft, GradientBottom, GradientRight, GradientTop)
                Pen.Dispose()

                'only draw the key items if wanted
                If drawKey Then

                    'draw the text
                    'since not displaying the entire grid, may need to draw precent of
                    'text or entire shape unviewable due to clipping
                    Dim StringFormat As StringFormat = DirectCast(myStringFormat.Clone, StringFormat)
                    StringFormat.Alignment = StringAlignment.Far
                    StringFormat.LineAlignment = StringAlignment.Center

                    'determine the angle of line
                    Dim Degrees As Double
                    ' The angle comes from the tick's screen coordinates and is then mapped by 360
                    ' - (90 - Degrees) to the RotateTransform argument: 45 becomes 315.
                    Degrees = MyMath.Utilities.GetAngleBetweenLinesVect(GradientLeft, GradientBottom, _
                                                                        GradientLeft, GradientTop, GradientTop, GradientRight)
                    Degrees = 360 - (90 - Degrees)

                    'keep the appearance fairly consistent on screen (draw smaller at smaller sizes, but
                    'keep font size readable...just can't get too small) can't clip the text when
                    'doing it this way
                    'all text is rotated to make the appearance that all text follows the line
                    'rotate it
                    Dim KeyBrush As New SolidBrush(Me.KeyColor)
                    Dim ZoomFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                    ' The saved state is restored after the text is drawn, so the translation,
                    ' rotation and anti-alias hint don't carry into later drawing.
                    Dim GraphicsState As Drawing2D.GraphicsState = graphics.Save
                    ' The text origin is 0.7 font sizes left of the cell and 4 units down. Far
                    ' alignment makes the string end at that origin: font size 10, Left 100, zoom
                    ' 1 and offset 0 give x 93.
                    Dim Left As Single = CSng(Me.Left - (Me.Font.Size * 0.7)) * zoom - offsetLeft
                    Dim Top As Single = (Me.Top + 4) * zoom - offsetTop
                    graphics.TranslateTransform(Left, Top)
                    graphics.RotateTransform(CSng(Degrees))
                    graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    graphics.DrawString(Me.Text, ZoomFont, KeyBrush, 0, 0, StringFormat)
                    graphics.Restore(GraphicsState)
                    KeyBrush.Dispose()
                    Pen.Dispose()
                    StringFormat.Dispose()
                    ZoomFont.Dispose()

                End If

            End Sub

#End Region

#Region " Clone "

            ''' <summary>
            ''' MemberwiseClone copies the Font reference rather than the font, so a cell and its
            ''' clone share one Font object.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                'shallow copy
                Return MyBase.MemberwiseClone()

            End Function

#End Region

        End Class

#End Region

#Region " Member Variables "

        ''' <summary>
        ''' Layout sizes and positions in unzoomed units. Refresh computes them and the SetLocation
        ''' methods use them.
        ''' </summary>
        Private m_yScaleWidth As Single
        Private m_xScaleHeight As Single
        Private m_columnWidth As Single
        Private m_rowHeight As Single
        Private m_gridWidth As Single
        Private m_gridHeight As Single
        Private m_gridLeft As Single
        Private m_graphTitle As XLabel
        Private m_yAxisTitle As XLabel
        Private m_xAxisTitle As XLabel
        Private m_graphTitleLine As New XLine
        Private m_yAxisTitleLine As New XLine
        Private m_xAxisTitleLine As New XLine
        ''' <summary>
        ''' The column list includes the hidden first and last columns, so it always has two more
        ''' entries than there are values.
        ''' </summary>
        Private m_columns As New TCollection(Of Column)
        Private m_rows As New TCollection(Of Row)
        Private m_gridCells As New TCollection(Of Cell)
        ''' <summary>
        ''' The span ScaleEnd minus ScaleStart, used to turn each value into a point height.
        ''' </summary>
        Private m_yScale As Decimal
        ''' <summary>
        ''' Only the Cells lists of these two containers are used. Their own size and position are
        ''' never set.
        ''' </summary>
        Private m_yScaleColumn As New Column
        Private m_xScaleRow As New Row

#End Region

#Region " Members "

        ''' <summary>
        ''' The key color DrawGraphLine uses for the line through the data points.
        ''' </summary>
        Dim m_keyColor As Color

        Public Property Visible As Boolean = True

        ''' <summary>
        ''' Gets or sets the width of this component. The unit of measure is pixels.
        ''' </summary>
        Public Property Width As Integer

        ''' <summary>
        ''' Gets or sets the height of this component. The unit of measure is pixels.
        ''' </summary>
        Public Property Height As Integer

        ''' <summary>
        ''' Gets or sets the Left position of the graph.
        ''' </summary>
        Public Property Left As Integer

        ''' <summary>
        ''' Gets or sets the Top position of the graph.
        ''' </summary>
        Public Property Top As Integer

        ''' <summary>
        ''' Gets or sets the Top position of the grid in the graph.
        ''' </summary>
        Public Property GridTop As Integer

#End Region

#Region " Methods "

#Region " Constructors "

        ''' <summary>
        ''' Fields start from their inline initializers. The title labels stay Nothing until Refresh
        ''' creates them.
        ''' </summary>
        Public Sub New()

        End Sub

#End Region

#Region " Build "


        ''' <summary>
        ''' Recreates the graph
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Build(ByVal valueSet As LineGraphsValueSet)

            'clear the graph  
            Me.m_columns.Clear()
            ' Every list is emptied first, so calling Build again replaces the structure rather
            ' than adding to it.
            Me.m_rows.Clear()
            Me.m_gridCells.Clear()
            Me.m_yScaleColumn.Cells.Clear()
            Me.m_xScaleRow.Cells.Clear()

            'setup the scales
            Me.m_yScale = valueSet.ScaleEnd - valueSet.ScaleStart

            Dim xIndex As Integer
            Dim yIndex As Integer
            Dim Cell As Cell
            ' The first hidden column keeps YValue 0 and ScaleStart 0. DrawGraphLine skips it, and
            ' its left edge is the grid's left edge.
            Dim Column As New Column
            Dim Row As Row

            'build the columns and column specific cells
            'build the hidden column that comes before the first viewable column
            'necessary to draw the first line
            Me.m_columns.Add(Column)

            ' One column per value, in value order, each with its own copy of ScaleStart for
            ' CalculateDataPointHeight.
            For yIndex = 0 To valueSet.Values.Count - 1
                Column = New Column
                Column.YValue = valueSet.Values(yIndex).YValue
                Column.ScaleStart = valueSet.ScaleStart
                Me.m_columns.Add(Column)
            Next

            'build the hidden column that comes after the last viewable column
            'necessary to draw the last line
            Column = New Column
            Me.m_columns.Add(Column)

            'build the rows and row specific cells
            For yIndex = 0 To valueSet.GridLines - 2
                ' GridLines minus one rows are built: 6 grid lines give 5 rows, and GridLines
                ' below 2 gives none.
                Row = New Row
                Me.m_rows.Add(Row)
            Next

            'build the cells for each row and each column
            Dim xCellIndex As Integer
            For yIndex = 0 To Me.m_rows.Count - 1
                ' Every column but the last hidden one gets a cell in each row: 4 values give 6
                ' columns, so each row gets 5 cells. Each cell goes into its row, its column and
                ' the flat grid list.
                For xIndex = 0 To Me.m_columns.Count - 2
                    Cell = New Cell
                    Cell.RowIndex = yIndex
                    Me.m_rows(yIndex).Cells.Add(Cell)
                    Cell.ColumnIndex = xIndex
                    Me.m_columns(xIndex).Cells.Add(Cell)
                    Me.m_gridCells.Add(Cell)
                Next
            Next

            'set the scale
            Dim yCellIndex As Integer = Me.m_rows.Count - 1
            ' The index of the last hidden column, used to skip it when x labels are assigned.
            Dim xDataIndex As Integer = Me.m_columns.Count - 1

            'build the Y scale cells
            For yIndex = 0 To yCellIndex + 1
                ' The y labels number one more than the rows, one per grid line: 5 rows give 6
                ' labels.
                Cell = New Cell
                Cell.RowIndex = yIndex
                Cell.YScale = True
                Me.m_yScaleColumn.Cells.Add(Cell)
            Next

            ' This call has to follow the loop above, because it writes label text into the cells
            ' the loop creates.
            ApplyYScale(valueSet.GridLines, valueSet.ScaleStart, valueSet.ScaleEnd)

            'build the X scale cells
            For xIndex = 0 To xDataIndex
                ' One x cell per column, hidden ends included, so each x cell shares its index
                ' with a column.
                Cell = New Cell
                Cell.ColumnIndex = xIndex
                Cell.XScale = True
                If xIndex <> 0 And xIndex <> xDataIndex Then
                    ' xCellIndex starts at 0 by default and advances only for the inner columns,
                    ' so value 0 labels column 1.
                    Cell.Text = valueSet.Values(xCellIndex).XValue
                    xCellIndex += 1
                End If
                Me.m_xScaleRow.Cells.Add(Cell)
            Next


        End Sub

#End Region

#Region " Refresh "

        ''' <summary>
        ''' Refreshes the object with the new graph width and height values
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, _
                           ByVal keyColor As Color, _
                           ByVal graphWidth As Integer, ByVal graphHeight As Integer, _
                           ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String, _
                           ByVal graphBackgroundColor As Color)

            ' The stored key color is used later by DrawGraphLine.
            Me.m_keyColor = keyColor

            ' Empty titles become a single space before the labels are built. In Visual Basic,
            ' Nothing also compares equal to String.Empty, so a Nothing title becomes a space too.
            If graphTitle = String.Empty Then graphTitle = " "
            If xAxisTitle = String.Empty Then xAxisTitle = " "
            If yAxisTitle = String.Empty Then yAxisTitle = " "
            Me.m_graphTitle = New XLabel(graphTitle, font, keyColor)
            Me.m_yAxisTitle = New XLabel(yAxisTitle, font, keyColor)
            Me.m_xAxisTitle = New XLabel(xAxisTitle, font, keyColor)

            Me.m_gridWidth = graphWidth
            Me.m_gridHeight = graphHeight

            'calculate the height and width of each column and row in the table
            Try
                ' These are Single divisions, so a count of zero gives an infinite size rather
                ' than an exception. A grid width of 600 with 4 values (6 columns) gives 100.
                Me.m_columnWidth = Me.m_gridWidth / Me.m_columns.Count
            Catch ex As DivideByZeroException
                'do nothing
            End Try
            Try
                Me.m_rowHeight = Me.m_gridHeight / Me.m_rows.Count
            Catch ex As DivideByZeroException
                'do nothing
            End Try

            'determine the xScale and yScale height/width
            Me.m_yScaleWidth = CalculateYScaleWidth(font)
            Me.m_xScaleHeight = CalculateXScaleHeight(font)

            'find the width and height
            Me.Height = CInt(Me.m_gridHeight + Me.m_graphTitle.Height + 20 + 10 + Me.m_xAxisTitle.Height _
                             + Me.m_xScaleHeight)
            ' The y-axis title's height counts toward the width because that title is drawn
            ' rotated 270 degrees. One column width comes off because the rows stop at the last
            ' hidden column: grid 600, title height 20, y scale 30 and column 100 give
            ' 600+10+20+30+4-100 = 564.
            Me.Width = CInt(Me.m_gridWidth + 10 + Me.m_yAxisTitle.Height + Me.m_yScaleWidth _
                            + 4 - Me.m_columnWidth)

            'size everything
            Dim Column As Column
            ' Each column spans the full grid height. Height is set before
            ' CalculateDataPointHeight runs, because that method scales by it.
            For Each Column In Me.m_columns
                'size column
                Column.Height = Me.m_gridHeight
                Column.Width = Me.m_columnWidth
                Column.KeyColor = keyColor
                Column.CalculateDataPointHeight(Me.m_yScale)
            Next

            Dim Row As Row
            ' Rows stop one column short of the grid width, at the left edge of the last hidden
            ' column.
            For Each Row In Me.m_rows
                Row.Width = Me.m_gridWidth - Me.m_columnWidth
                Row.Height = Me.m_rowHeight
            Next

            Dim Cell As Cell
            ' A grid cell is one column wide and one row tall.
            For Each Cell In Me.m_gridCells
                Cell.Width = Me.m_columnWidth
                Cell.Height = Me.m_rowHeight
                Cell.Refresh(font, color, keyColor, graphBackgroundColor)
            Next

            ' The y labels are as wide as the widest label, right-aligned toward the grid and
            ' vertically centered.
            For Each Cell In Me.m_yScaleColumn.Cells
                Cell.Width = Me.m_yScaleWidth
                Cell.Height = Me.m_rowHeight
                Cell.LineAlignment = StringAlignment.Center
                Cell.Alignment = StringAlignment.Far
                Cell.Refresh(font, color, keyColor, graphBackgroundColor)
            Next

            ' The x cells are one column wide and as tall as the widest x label.
            For Each Cell In Me.m_xScaleRow.Cells
                Cell.Width = Me.m_columnWidth
                Cell.Height = Me.m_xScaleHeight
                Cell.Refresh(font, color, keyColor, graphBackgroundColor)
            Next

        End Sub

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Returns the width of the widest y label, or 0 when there are no labels.
        ''' </summary>
        Private Function CalculateYScaleWidth(ByVal font As Font) As Integer

            Dim Cell As Cell
            Dim MaxWidth As Integer
            Dim Width As Integer
            For Each Cell In Me.m_yScaleColumn.Cells
                Width = Utilities.GetStringWidth(Cell.Text, font)
                If Width > MaxWidth Then
                    MaxWidth = Width
                End If
            Next
            Return MaxWidth

        End Function

        ''' <summary>
        ''' Measures widths rather than heights, since the x labels are drawn rotated. The result is
        ''' 0 when every label is empty or there are none.
        ''' </summary>
        Private Function CalculateXScaleHeight(ByVal font As Font) As Integer

            Dim Cell As Cell
            Dim MaxWidth As Integer
            Dim Width As Integer
            For Each Cell In Me.m_xScaleRow.Cells
                Width = Utilities.GetStringWidth(Cell.Text, font)
                If Width > MaxWidth Then
                    MaxWidth = Width
                End If
            Next
            Return MaxWidth

        End Function

        ''' <summary>
        ''' Writes the y labels from the bottom up, starting at scaleStart and adding a step rounded
        ''' to one decimal place. Start 0, end 100 and 6 grid lines give 0, 20, 40, 60, 80, 100 read
        ''' upward. Rounding can leave the top label short of scaleEnd: 0 to 10 with 4 lines gives a
        ''' step of 3.3, so the labels are 0, 3.3, 6.6 and 9.9.
        ''' </summary>
        Private Sub ApplyYScale(ByVal gridLines As Integer, ByVal scaleStart As Decimal, _
                                ByVal scaleEnd As Decimal)

            'set the scale
            If gridLines < 3 Then
                ' Raising gridLines to 3 only affects the step. The number of labels is still
                ' fixed by the cells Build created.
                gridLines = 3
            End If
            Dim StepScale As Decimal = Math.Round((scaleEnd - scaleStart) / (gridLines - 1), 1)
            Dim CellScale As Decimal

            CellScale = scaleStart
            Dim Cell As Cell
            Dim yIndex As Integer
            For yIndex = Me.m_yScaleColumn.Cells.Count - 1 To 0 Step -1
                Cell = Me.m_yScaleColumn.Cells(yIndex)
                Cell.Text = CStr(CellScale)
                CellScale += StepScale
            Next

        End Sub

#End Region

#Region " Public Methods "

#Region " Apply KeyColor Change "

        ''' <summary>
        ''' Recolors everything drawn in the key color without rebuilding anything. Refresh must
        ''' have run first, because the title labels recolored at the end are created there.
        ''' </summary>
        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)

            Me.m_keyColor = keyColor

            Dim Cell As Cell
            For Each Cell In Me.m_gridCells
                Cell.RefreshKeyColor(keyColor)
            Next

            Dim Column As Column
            For Each Column In Me.m_columns
                Column.KeyColor = keyColor
            Next

            For Each Cell In Me.m_yScaleColumn.Cells
                Cell.KeyColor = keyColor
            Next

            For Each Cell In Me.m_xScaleRow.Cells
                Cell.KeyColor = keyColor
            Next

            Me.m_graphTitle.Color = keyColor
            Me.m_yAxisTitle.Color = keyColor
            Me.m_xAxisTitle.Color = keyColor

        End Sub

#End Region

#Region " Locations and Sizing "

        ''' <summary>
        ''' Places everything horizontally from the given left edge. The y title and its line sit 10
        ''' to the right of that edge, and the grid starts 10 beyond the line plus the y-scale width
        ''' plus 4. With left 0 and a y-scale width of 30, gridLeft is 54. Refresh must have run
        ''' first, because the column and scale widths are read here.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)

            Me.Left = left

            'set the ascents and descents for each object
            'set the y axis title left position
            Dim Offset As Integer = 10
            Me.m_yAxisTitle.Left = left + Offset

            'set the y axis title line positions
            Me.m_yAxisTitleLine.X1 = left + Offset
            Me.m_yAxisTitleLine.X2 = left + Offset

            'set the graph start left so other things can be placed relative to it
            Me.m_gridLeft = Me.m_yAxisTitleLine.X1 + Offset + Me.m_yScaleWidth + 4

            'set the graph title left positions and line X positions
            Me.m_graphTitle.Left = CInt(Me.m_gridLeft + Me.m_gridWidth / 2 - (Me.m_graphTitle.Width / 2))
            Me.m_graphTitleLine.X1 = CInt(Me.m_gridLeft + Me.m_columnWidth)
            Me.m_graphTitleLine.X2 = CInt(Me.m_gridLeft + Me.m_gridWidth - (Me.m_columnWidth * 2))

            'set the x axis title left positions and line X positions
            Me.m_xAxisTitle.Left = CInt(Me.m_gridLeft + Me.m_gridWidth / 2 - (Me.m_xAxisTitle.Width / 2))
            Me.m_xAxisTitleLine.X1 = CInt(Me.m_gridLeft + Me.m_columnWidth)
            Me.m_xAxisTitleLine.X2 = CInt(Me.m_gridLeft + Me.m_gridWidth - (Me.m_columnWidth * 2))

            'set the remaining positions of everything relative to the y axis title line
            'rows
            'set the column left positions for every thing else
            Dim CurrentLeft As Single = Me.m_gridLeft
            Dim Width As Single = Me.m_columnWidth
            Dim Row As Row
            ' Every row shares the grid's left edge. Only the column loop below advances
            ' CurrentLeft.
            For Each Row In Me.m_rows
                Row.SetLocationLeft(CurrentLeft)
            Next
            Dim Column As Column
            For Each Column In Me.m_columns
                Column.SetLocationLeft(CurrentLeft)
                CurrentLeft += Width
            Next

            'cells
            Dim Cell As Cell
            ' Grid cells copy the left of their column, so the columns must be placed before this
            ' loop.
            For Each Cell In Me.m_gridCells
                Cell.SetLocationLeft(Me.m_columns(Cell.ColumnIndex).Left)
            Next

            'y scale cells
            For Each Cell In Me.m_yScaleColumn.Cells
                ' The y labels start 10 beyond the title line and are one y-scale width wide, so
                ' they end 4 units before gridLeft.
                Cell.SetLocationLeft(Me.m_yAxisTitleLine.X1 + Offset)
            Next

            'x scale cells
            CurrentLeft = Me.m_gridLeft
            ' Each x cell starts at its column's left edge. DrawXAxisItem draws to the left of
            ' that point, so each tick ends on a vertical grid line.
            For Each Cell In Me.m_xScaleRow.Cells
                Cell.SetLocationLeft(CurrentLeft)
                CurrentLeft += Width
            Next

        End Sub

        ''' <summary>
        ''' Places everything vertically from the given top. The grid starts 20 below the title
        ''' line, and the x title sits below the grid and the x labels. The rotated y title's top is
        ''' set half its width below the grid's middle.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            'graph title
            Me.m_graphTitle.Top = top
            Me.m_graphTitleLine.Y1 = Me.m_graphTitle.Top + Me.m_graphTitle.Height
            Me.m_graphTitleLine.Y2 = Me.m_graphTitle.Top + Me.m_graphTitle.Height

            'y axis title and grid
            Me.GridTop = Me.m_graphTitleLine.Y1 + 20
            Me.m_yAxisTitle.Top = CInt(Me.GridTop + (Me.m_gridHeight / 2) + (Me.m_yAxisTitle.Width / 2))
            Me.m_yAxisTitleLine.Y1 = CInt(Me.GridTop + Me.m_rowHeight)
            Me.m_yAxisTitleLine.Y2 = CInt(Me.GridTop + Me.m_gridHeight - Me.m_rowHeight)

            'x axis title and grid
            Me.m_xAxisTitle.Top = CInt(Me.GridTop + Me.m_gridHeight + Me.m_xScaleHeight + 10)
            Me.m_xAxisTitleLine.Y1 = Me.m_xAxisTitle.Top + Me.m_xAxisTitle.Height
            Me.m_xAxisTitleLine.Y2 = Me.m_xAxisTitle.Top + Me.m_xAxisTitle.Height

            'set the row top positions for everything else
            Dim CurrentTop As Single = Me.GridTop
            Dim Height As Single = Me.m_rowHeight

            'set the grid line column top positions
            Dim Column As Column
            ' Every column starts at the grid top. Only the row loop below steps CurrentTop down
            ' one row at a time.
            For Each Column In Me.m_columns
                Column.SetLocationTop(CurrentTop)
            Next

            Dim Row As Row
            For Each Row In Me.m_rows
                Row.SetLocationTop(CurrentTop)
                CurrentTop += Height
            Next

            'cells
            Dim Cell As Cell
            ' Grid cells copy the top of their row, so the rows must be placed before this loop.
            For Each Cell In Me.m_gridCells
                Cell.SetLocationTop(Me.m_rows(Cell.RowIndex).Top)
            Next

            'xScale Cells
            For Each Cell In Me.m_xScaleRow.Cells
                ' The x labels hang from the grid bottom.
                Cell.SetLocationTop(Me.GridTop + Me.m_gridHeight)
            Next

            'yScale Cells
            CurrentTop = Me.GridTop - Me.m_rowHeight / 2
            ' The y labels start half a row above the grid top, so each label box is centered on a
            ' grid line. With GridTop 100 and a row height of 60, the boxes start at 70, 130 and
            ' so on, centered at 100, 160 and onward.
            For Each Cell In Me.m_yScaleColumn.Cells
                Cell.SetLocationTop(CurrentTop)
                CurrentTop += Height
            Next

        End Sub

        ''' <summary>
        ''' Shifts every placed part by the same amount without recomputing the layout, so
        ''' SetLocationLeft must already have run.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            'adjust the objects
            Left += leftAdjustment

            Me.m_graphTitle.Left += leftAdjustment
            Me.m_graphTitleLine.AdjustLocationLeft(leftAdjustment)
            Me.m_yAxisTitle.Left += leftAdjustment
            Me.m_yAxisTitleLine.AdjustLocationLeft(leftAdjustment)
            Me.m_xAxisTitle.Left += leftAdjustment
            Me.m_xAxisTitleLine.AdjustLocationLeft(leftAdjustment)
            Me.m_gridLeft += leftAdjustment

            'rows
            Dim Row As Row
            For Each Row In Me.m_rows
                Row.AdjustLocationLeft(leftAdjustment)
            Next

            'columns
            Dim Column As Column
            For Each Column In Me.m_columns
                Column.AdjustLocationLeft(leftAdjustment)
            Next

            'cells
            Dim Cell As Cell
            For Each Cell In Me.m_gridCells
                Cell.AdjustLocationLeft(leftAdjustment)
            Next

            'y scale cells
            For Each Cell In Me.m_yScaleColumn.Cells
                Cell.AdjustLocationLeft(leftAdjustment)
            Next

            'x scale cells
            For Each Cell In Me.m_xScaleRow.Cells
                Cell.AdjustLocationLeft(leftAdjustment)
            Next

        End Sub

        ''' <summary>
        ''' The vertical counterpart of AdjustLocationLeft, which also moves GridTop so the border
        ''' follows the grid.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            'adjust the objects
            Top += topAdjustment

            Me.m_graphTitle.Top += topAdjustment
            Me.m_graphTitleLine.AdjustLocationTop(topAdjustment)
            Me.m_yAxisTitle.Top += topAdjustment
            Me.m_yAxisTitleLine.AdjustLocationTop(topAdjustment)
            Me.m_xAxisTitle.Top += topAdjustment
            Me.m_xAxisTitleLine.AdjustLocationTop(topAdjustment)
            Me.GridTop += topAdjustment

            'rows
            Dim Row As Row
            For Each Row In Me.m_rows
                Row.AdjustLocationTop(topAdjustment)
            Next

            'columns
            Dim Column As Column
            For Each Column In Me.m_columns
                Column.AdjustLocationTop(topAdjustment)
            Next

            'cells
            Dim Cell As Cell
            For Each Cell In Me.m_gridCells
                Cell.AdjustLocationTop(topAdjustment)
            Next

            'y scale cells
            For Each Cell In Me.m_yScaleColumn.Cells
                Cell.AdjustLocationTop(topAdjustment)
            Next

            'x scale cells
            For Each Cell In Me.m_xScaleRow.Cells
                Cell.AdjustLocationTop(topAdjustment)
            Next

        End Sub

#End Region

#Region " Apply Font Color Changes "

        ''' <summary>
        ''' Changes only the text color of the grid cells and both scales. The titles keep the key
        ''' color.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            Dim Cell As Cell
            For Each Cell In Me.m_gridCells
                Cell.TextColor = color
            Next
            For Each Cell In Me.m_xScaleRow.Cells
                Cell.TextColor = color
            Next
            For Each Cell In Me.m_yScaleColumn.Cells
                Cell.TextColor = color
            Next

        End Sub

#End Region
#End Region

#Region " Draw Methods "

        ''' <summary>
        ''' The order of painting matters, because later parts cover earlier ones. Grid cells fill
        ''' their backgrounds, so the column and row lines, the data line and the border are painted
        ''' after them.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                        ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, _
                        ByVal drawKey As Boolean)

            'draw the title, y title, x title and the lines
            Me.m_graphTitleLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Me.m_yAxisTitleLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Me.m_xAxisTitleLine.Draw(graphics, offsetLeft, offsetTop, zoom)

            If drawKey Then
                Me.m_graphTitle.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                ' The y title is drawn rotated 270 degrees, which is why Refresh and
                ' SetLocationTop size it by its height and width swapped.
                Me.m_yAxisTitle.DrawRotated(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 270)
                Me.m_xAxisTitle.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If

            'draw the components
            Dim Cell As Cell
            For Each Cell In Me.m_gridCells
                Cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            For Each Cell In Me.m_yScaleColumn.Cells
                Cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            For Each Cell In Me.m_xScaleRow.Cells
                Cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            Dim Column As Column
            For Each Column In Me.m_columns
                ' Column lines are drawn for the hidden columns as well. The first hidden column's
                ' line is the grid's left edge.
                Column.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey)
            Next

            Dim Row As Row
            For Each Row In Me.m_rows
                Row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            'draw a line in the key color connecting all the points
            If drawKey Then
                Me.DrawGraphLine(graphics, offsetLeft, offsetTop, zoom)
            End If

            'draw the border
            Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)

        End Sub

        ''' <summary>
        ''' Joins one point per visible column, skipping the hidden first and last columns. Each
        ''' point sits on the column's left grid line, DataPointHeight above the grid bottom. With
        ''' Top 100, Height 300 and a point height of 120 at zoom 1, y is 280.
        ''' </summary>
        Public Sub DrawGraphLine(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                                 ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim Pen As Pen
            Dim PenWidth As Single = 2 * zoom
            Pen = New Pen(Me.m_keyColor, PenWidth)
            ' Round joins keep the corners smooth where the line changes direction, which matters
            ' at the thicker width of 2 times zoom.
            Pen.LineJoin = LineJoin.Round

            Dim GraphicsPath As New GraphicsPath
            Dim Points As New List(Of PointF)

            Dim Column As Column
            Dim left As Single
            Dim top As Single
            Dim point As PointF
            Dim index As Integer
            For index = 1 To Me.m_columns.Count - 2
                Column = Me.m_columns(index)
                left = Column.Left * zoom - offsetLeft
                top = (Column.Top + Column.Height - Column.DataPointHeight) * zoom - offsetTop
                point = New PointF(left, top)
                Points.Add(point)
            Next
            GraphicsPath.AddLines(Points.ToArray)
            graphics.DrawPath(Pen, GraphicsPath)
            Pen.Dispose()
            GraphicsPath.Dispose()

        End Sub

        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim Pen As Pen
            Dim PenWidth As Single = 1 * zoom
            Pen = New Pen(Color.DimGray, PenWidth)

            ' The bottom border matches the row lines: it starts 3 units left of the grid and
            ' stops one column short of the grid's right edge.
            Dim X1 As Single = ((Me.m_gridLeft - 3) * zoom) - offsetLeft
            Dim X2 As Single = ((Me.m_gridLeft + Me.m_gridWidth - Me.m_columnWidth) * zoom) - offsetLeft
            Dim Y1 As Single = ((Me.GridTop + Me.m_gridHeight) * zoom) - offsetTop
            Dim Y2 As Single = ((Me.GridTop + Me.m_gridHeight) * zoom) - offsetTop
            graphics.DrawLine(Pen, X1, Y1, X2, Y2)
            Pen.Dispose()

        End Sub

#End Region

#Region " Clone "

        ''' <summary>
        ''' MemberwiseClone copies the sizes and key color, and every list, label and line is then
        ''' replaced with a clone. The clones in each copied column's or row's Cells list are
        ''' separate objects from those in the copy's grid cell list. Layout and drawing reach grid
        ''' cells through that grid list and their indices.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            'shallow copy
            Dim myCopy As LineGraph = DirectCast(MyBase.MemberwiseClone, LineGraph)

            'deep copy
            'columns
            Dim cColumns As New TCollection(Of Column)
            Dim Column As Column
            For Each Column In Me.m_columns
                cColumns.Add(DirectCast(Column.Clone, Column))
            Next
            myCopy.m_columns = cColumns

            'rows
            Dim cRows As New TCollection(Of Row)
            Dim Row As Row
            For Each Row In Me.m_rows
                cRows.Add(DirectCast(Row.Clone, Row))
            Next
            myCopy.m_rows = cRows

            'cells 
            Dim cCells As New TCollection(Of Cell)
            Dim Cell As Cell
            For Each Cell In Me.m_gridCells
                cCells.Add(DirectCast(Cell.Clone, Cell))
            Next
            myCopy.m_gridCells = cCells

            'properties
            myCopy.m_graphTitle = DirectCast(Me.m_graphTitle.Clone, XLabel)
            myCopy.m_yAxisTitle = DirectCast(Me.m_yAxisTitle.Clone, XLabel)
            myCopy.m_xAxisTitle = DirectCast(Me.m_xAxisTitle.Clone, XLabel)
            myCopy.m_graphTitleLine = DirectCast(Me.m_graphTitleLine.Clone, XLine)
            myCopy.m_yAxisTitleLine = DirectCast(Me.m_yAxisTitleLine.Clone, XLine)
            myCopy.m_xAxisTitleLine = DirectCast(Me.m_xAxisTitleLine.Clone, XLine)

            'y scaling
            myCopy.m_yScaleColumn = DirectCast(Me.m_yScaleColumn.Clone, Column)

            'x scaling
            myCopy.m_xScaleRow = DirectCast(Me.m_xScaleRow.Clone, Row)

            Return myCopy

        End Function

#End Region

#End Region

    End Class

End Namespace
