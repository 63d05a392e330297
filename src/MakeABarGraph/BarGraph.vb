' Lays out and draws a bar graph with GDI+ from a BarGraphsValueSet: a grid of rows and columns,
' one bar per value, y-scale labels on the grid lines, rotated x-axis labels, and three titles.
' The caller runs Build to create the objects, then Refresh to size them, then SetLocationLeft and
' SetLocationTop to position them, and only then Draw. The later steps read widths, heights and
' positions that the earlier steps store in the m_ fields. Each grid Cell is held three times
' after Build: in the flat m_cells list, in its Row and in its Column. The Adjust methods shift a
' graph that is already placed, and Clone copies all of its parts.
Option Explicit On 

Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components

Namespace MakeABarGraph

  Public Class BarGraph
    Implements ICloneable


#Region " Fields "

    ''' <summary>
    ''' Width of the widest y-scale label text, measured in Refresh; SetLocationLeft uses it to push
    ''' the grid right of the labels.
    ''' </summary>
    Private m_yScaleWidth As Single
    ''' <summary>
    ''' Height of the x-axis label strip, taken from the widest x label text because those labels
    ''' are drawn rotated.
    ''' </summary>
    Private m_xScaleHeight As Single
    Private m_columnWidth As Single
    Private m_rowHeight As Single
    ''' <summary>
    ''' The grid size is set from the graphWidth and graphHeight passed to Refresh; m_gridLeft is
    ''' only set by SetLocationLeft and AdjustLocationLeft.
    ''' </summary>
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
    ''' m_cells is the flat list of grid cells; after Build each of its Cell instances is also in
    ''' one Row's and one Column's Cells list.
    ''' </summary>
    Private m_columns As New TCollection(Of Column)
    Private m_rows As New TCollection(Of Row)
    Private m_cells As New TCollection(Of Cell)
    ''' <summary>
    ''' Range of the value axis (ScaleEnd minus ScaleStart), used as the divisor when bar heights
    ''' are scaled to the grid height.
    ''' </summary>
    Private m_yScale As Decimal
    Private m_scaleStart As Decimal
    ''' <summary>
    ''' Holds one label Cell per grid line (row count plus one), ordered top to bottom; it is never
    ''' drawn as a Column itself.
    ''' </summary>
    Private m_yScaleColumn As New Column
    ''' <summary>
    ''' Holds one rotated label Cell per value, in the same order as m_columns.
    ''' </summary>
    Private m_xScaleRow As New Row

#End Region
#Region " Class Members "

    ''' <summary>
    ''' One vertical slot of the grid. It draws the slot's left edge line and, when the key is
    ''' shown, a filled bar sized from YValue.
    ''' </summary>
    Private Class Column
      Implements ICloneable

      Private _width As Single
      Private _height As Single
      Private _left As Single
      Private _top As Single
      ''' <summary>
      ''' Bar height in grid units, from 0 at the baseline up to Height at the top of the scale;
      ''' Refresh sets it after Height is known.
      ''' </summary>
      Private _barHeight As Single
      Private _yValue As Integer
      Private _cells As New TCollection(Of Cell)
      Private _keyColor As Color = Color.Red

      Public Property Width() As Single
        Get
          Return _width
        End Get
        Set(ByVal Value As Single)
          _width = Value
        End Set
      End Property

      Public Property Height() As Single
        Get
          Return _height
        End Get
        Set(ByVal Value As Single)
          _height = Value
        End Set
      End Property

      Public Property Left() As Single
        Get
          Return _left
        End Get
        Set(ByVal Value As Single)
          _left = Value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return _top
        End Get
        Set(ByVal Value As Single)
          _top = Value
        End Set
      End Property

      Public Property BarHeight() As Single
        Get
          Return _barHeight
        End Get
        Set(ByVal Value As Single)
          _barHeight = Value
        End Set
      End Property

      Public Property YValue() As Integer
        Get
          Return _yValue
        End Get
        Set(ByVal Value As Integer)
          _yValue = Value
        End Set
      End Property

      Public Property Cells() As TCollection(Of Cell)
        Get
          Return _cells
        End Get
        Set(ByVal Value As TCollection(Of Cell))
          _cells = Value
        End Set
      End Property

      Public Property KeyColor() As Color
        Get
          Return _keyColor
        End Get
        Set(ByVal Value As Color)
          _keyColor = Value
        End Set
      End Property

      ''' <summary>
      ''' Scales YValue to the column's Height. For example, Height 200 and a yScale of 100 give a
      ''' multiplier of 2, so a YValue of 40 gives a BarHeight of 80. BarGraph.Refresh then
      ''' subtracts the ScaleStart offset. The division is done in Single, so a yScale of zero does
      ''' not throw a DivideByZeroException.
      ''' </summary>
      Public Sub CalculateBarHeight(ByVal yScale As Decimal)
        Dim heightMultiplier As Single = Me.Height / Convert.ToSingle(yScale)
        Me.BarHeight = Me.YValue * heightMultiplier
      End Sub

      Public Sub SetLocationLeft(ByVal left As Single)
        Me.Left = left
      End Sub

      Public Sub SetLocationTop(ByVal top As Single)
        Me.Top = top
      End Sub

      ''' <summary>
      ''' The Adjust methods add an offset to a position that is already set, while the Set methods
      ''' replace it; both take units before zoom.
      ''' </summary>
      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
      End Sub

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
      End Sub

      ''' <summary>
      ''' Coordinates are multiplied by zoom first and then have the scroll offsets subtracted, the
      ''' same order used by every Draw in this file.
      ''' </summary>
      Public Sub Draw(ByVal graphics As Graphics, _
          ByVal offsetLeft As Integer, _
          ByVal offsetTop As Integer, _
          ByVal zoom As Single, _
          ByVal drawKey As Boolean)

        If (graphics Is Nothing) Then Throw New ArgumentNullException("graphics")

        Dim penWidth As Single = 1 * zoom
        Dim linePen As New Pen(Color.Black, penWidth)
        ' The bar starts 20% of the column width in from the left edge and is 60% wide, leaving
        ' 20% on each side. For example, Width 50 at zoom 1 gives a bar from Left+10 that is 30
        ' wide.
        Dim barWidth As Single = (Me.Width * 0.2) * zoom
        Dim barOffset As Single = (Me.Width * 0.6) * zoom
        Dim x1 As Single = Me.Left * zoom - offsetLeft
        Dim x2 As Single = Me.Left * zoom - offsetLeft
        Dim y1 As Single = Me.Top * zoom - offsetTop
        Dim y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop

        ' The bar rises from the column's bottom edge (Top+Height), so its top is that edge minus
        ' BarHeight.
        Dim keyY As Single = (Me.Top + (Me.Height - Me.BarHeight)) * zoom - offsetTop

        If drawKey Then
          Dim keyRectangle As New RectangleF(x1 + barWidth, keyY, barOffset, Me.BarHeight * zoom)
          Dim keyBrush As SolidBrush = New SolidBrush(Me.KeyColor)
          graphics.FillRectangle(keyBrush, keyRectangle)
          keyBrush.Dispose()
        End If

        ' This line is the column's left edge. Because the first column sits at m_gridLeft, this
        ' is what draws the grid's left border; DrawBorder only adds the right and bottom edges.
        graphics.DrawLine(linePen, x1, y1, x2, y2)

        linePen.Dispose()
      End Sub

      ''' <summary>
      ''' MemberwiseClone copies the value fields, and the Cells list is then rebuilt from cloned
      ''' cells so the copy does not share the original list.
      ''' </summary>
      Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim column As Column = Me.MemberwiseClone()

        Dim cells As New TCollection(Of Cell)
        For Each cell As Cell In Me.Cells
          cells.Add(CType(cell.Clone, Cell))
        Next cell
        column.Cells = cells

        Return column
      End Function

    End Class

    ''' <summary>
    ''' One horizontal band of the grid. It draws a full line at its top edge and a second line, in
    ''' a colour from ImageUtilities.LightenColor, halfway down the band.
    ''' </summary>
    Private Class Row
      Implements ICloneable

      Private _width As Single
      Private _left As Single
      Private _top As Single
      Private _height As Single
      Private _lineColor As Color = Color.Black
      Private _cells As New TCollection(Of Cell)

      Public Property Width() As Single
        Get
          Return _width
        End Get
        Set(ByVal Value As Single)
          _width = Value
        End Set
      End Property

      Public Property Left() As Single
        Get
          Return _left
        End Get
        Set(ByVal Value As Single)
          _left = Value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return _top
        End Get
        Set(ByVal Value As Single)
          _top = Value
        End Set
      End Property

      Public Property Height() As Single
        Get
          Return _height
        End Get
        Set(ByVal Value As Single)
          _height = Value
        End Set
      End Property

      Public Property LineColor() As Color
        Get
          Return _lineColor
        End Get
        Set(ByVal Value As Color)
          _lineColor = Value
        End Set
      End Property

      Public Property Cells() As TCollection(Of Cell)
        Get
          Return _cells
        End Get
        Set(ByVal Value As TCollection(Of Cell))
          _cells = Value
        End Set
      End Property

      Public Sub SetLocationLeft(ByVal left As Single)
        Me.Left = left
      End Sub

      Public Sub SetLocationTop(ByVal top As Single)
        Me.Top = top
      End Sub

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
      End Sub

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
      End Sub

      Public Sub Draw(ByVal graphics As Graphics, _
          ByVal offsetLeft As Integer, _
          ByVal offsetTop As Integer, _
          ByVal zoom As Single)

        If (graphics Is Nothing) Then Throw New ArgumentNullException("graphics")

        Dim penWidth As Single = 1 * zoom
        Dim linePen As New Pen(Me.LineColor, penWidth)
        ' The line starts 3 units left of the grid so it sticks out as a tick toward the y-scale
        ' labels; DrawBorder uses the same 3-unit overhang for the bottom line.
        Dim x1 As Single = (Me.Left - 3) * zoom - offsetLeft
        Dim x2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
        Dim y1 As Single = Me.Top * zoom - offsetTop
        Dim y2 As Single = Me.Top * zoom - offsetTop

        graphics.DrawLine(linePen, x1, y1, x2, y2)

        Dim color As New Color
        color = ImageUtilities.LightenColor(Me.LineColor, 200)
        linePen.Dispose()
        linePen = New Pen(color, penWidth)

        ' The second line is drawn at the middle of the row, between the two labelled grid lines.
        y1 = (Me.Top + Me.Height / 2) * zoom - offsetTop
        y2 = (Me.Top + Me.Height / 2) * zoom - offsetTop

        graphics.DrawLine(linePen, x1, y1, x2, y2)

        linePen.Dispose()
      End Sub

      ''' <summary>
      ''' Same deep copy rule as Column.Clone: the value fields are copied, then the Cells list is
      ''' rebuilt from clones.
      ''' </summary>
      Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim row As Row = Me.MemberwiseClone()

        Dim cells As New TCollection(Of Cell)
        For Each cell As Cell In Me.Cells
          cells.Add(CType(cell.Clone, Cell))
        Next cell
        row.Cells = cells

        Return row
      End Function

    End Class

    ''' <summary>
    ''' A single text box. It is a grid cell, a y-scale label (YScale), or a rotated x-axis label
    ''' with a tick line (XScale); Draw picks the drawing routine from XScale.
    ''' </summary>
    Private Class Cell
      Implements ICloneable

      Private _xScale As Boolean
      Private _yScale As Boolean
      Private _columnIndex As Integer
      Private _rowIndex As Integer
      Private _width As Single
      Private _height As Single
      Private _left As Single
      Private _top As Single
      Private _text As String = String.Empty
      Private _font As Font
      Private _textColor As Color = Color.Black
      Private _backgroundColor As Color = Color.White
      Private _keyColor As Color = Color.Red
      Private _lineColor As Color = Color.Black
      ''' <summary>
      ''' Applied to the cloned StringFormat in DrawCell; Refresh sets Far and Center on y-scale
      ''' cells so their numbers end at the grid and sit centred on a grid line.
      ''' </summary>
      Private _alignment As StringAlignment
      Private _lineAlignment As StringAlignment
      Private _answer As Boolean

      Public Property XScale() As Boolean
        Get
          Return _xScale
        End Get
        Set(ByVal Value As Boolean)
          _xScale = Value
        End Set
      End Property

      Public Property YScale() As Boolean
        Get
          Return _yScale
        End Get
        Set(ByVal Value As Boolean)
          _yScale = Value
        End Set
      End Property

      Public Property ColumnIndex() As Integer
        Get
          Return _columnIndex
        End Get
        Set(ByVal Value As Integer)
          _columnIndex = Value
        End Set
      End Property

      Public Property RowIndex() As Integer
        Get
          Return _rowIndex
        End Get
        Set(ByVal Value As Integer)
          _rowIndex = Value
        End Set
      End Property

      Public Property Width() As Single
        Get
          Return _width
        End Get
        Set(ByVal Value As Single)
          _width = Value
        End Set
      End Property

      Public Property Height() As Single
        Get
          Return _height
        End Get
        Set(ByVal Value As Single)
          _height = Value
        End Set
      End Property

      Public Property Left() As Single
        Get
          Return _left
        End Get
        Set(ByVal Value As Single)
          _left = Value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return _top
        End Get
        Set(ByVal Value As Single)
          _top = Value
        End Set
      End Property

      Public Property Text() As String
        Get
          Return _text
        End Get
        Set(ByVal Value As String)
          _text = Value
        End Set
      End Property

      Public Property Font() As Font
        Get
          Return _font
        End Get
        Set(ByVal Value As Font)
          _font = Value
        End Set
      End Property

      Public Property TextColor() As Color
        Get
          Return _textColor
        End Get
        Set(ByVal Value As Color)
          _textColor = Value
        End Set
      End Property

      Public Property BackgroundColor() As Color
        Get
          Return _backgroundColor
        End Get
        Set(ByVal Value As Color)
          _backgroundColor = Value
        End Set
      End Property

      Public Property KeyColor() As Color
        Get
          Return _keyColor
        End Get
        Set(ByVal Value As Color)
          _keyColor = Value
        End Set
      End Property

      Public Property LineColor() As Color
        Get
          Return _lineColor
        End Get
        Set(ByVal Value As Color)
          _lineColor = Value
        End Set
      End Property

      Public Property Alignment() As StringAlignment
        Get
          Return _alignment
        End Get
        Set(ByVal Value As StringAlignment)
          _alignment = Value
        End Set
      End Property

      Public Property LineAlignment() As StringAlignment
        Get
          Return _lineAlignment
        End Get
        Set(ByVal Value As StringAlignment)
          _lineAlignment = Value
        End Set
      End Property

      Public ReadOnly Property Answer() As Boolean
        Get
          Return _answer
        End Get
      End Property

      Public Sub SetLocationLeft(ByVal left As Single)
        Me.Left = left
      End Sub

      Public Sub SetLocationTop(ByVal top As Single)
        Me.Top = top
      End Sub

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
      End Sub

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
      End Sub

      ''' <summary>
      ''' Called from BarGraph.Refresh for every cell so that font and colours match the whole
      ''' graph; size is set separately by the caller.
      ''' </summary>
      Public Sub Refresh(ByVal font As Font, _
          ByVal color As Color, ByVal keyColor As Color, ByVal graphbackgroundcolor As Color)
        Me.Font = font
        Me.TextColor = color
        Me.KeyColor = keyColor
        Me.BackgroundColor = graphbackgroundcolor
      End Sub

      ''' <summary>
      ''' Both arguments are checked here because the two routines that follow dereference them
      ''' without checking.
      ''' </summary>
      Public Sub Draw(ByVal graphics As Graphics,
          ByVal offsetLeft As Integer,
          ByVal offsetTop As Integer,
          ByVal zoom As Single,
          ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        If (graphics Is Nothing) Then Throw New ArgumentNullException("graphics")
        If (myStringFormat Is Nothing) Then Throw New ArgumentNullException("stringFormat")

        If Me.XScale Then
          Me.DrawXAxisItem(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Else
          Me.DrawCell(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

      End Sub

      ''' <summary>
      ''' The font is rebuilt at Font.Size times zoom on each call and disposed at the end, so text
      ''' scales with the same factor as the coordinates.
      ''' </summary>
      Public Sub DrawCell(ByVal graphics As Graphics,
          ByVal offsetLeft As Integer,
          ByVal offsetTop As Integer,
          ByVal zoom As Single,
          ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        Dim solidBrush As SolidBrush = Nothing
        Dim keybrush As SolidBrush = New SolidBrush(Me.KeyColor)
        Dim font As Font = New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        Dim x As Single = Me.Left * zoom - offsetLeft
        Dim y As Single = Me.Top * zoom - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom

        Dim rectangle As New RectangleF(x, y, width, height)

        ' Y-scale cells are not filled, so their labels, which stick half a row above and below
        ' the grid, do not paint over the neighbouring areas.
        If Not Me.YScale Then
          solidBrush = New SolidBrush(Me.BackgroundColor)
          graphics.FillRectangle(solidBrush, rectangle)
          solidBrush.Dispose()
        End If

        ' The shared format is cloned so that per-cell alignment does not change the StringFormat
        ' passed in by the caller.
        Dim stringFormat As StringFormat = myStringFormat.Clone
        stringFormat.Alignment = Me.Alignment
        stringFormat.LineAlignment = Me.LineAlignment

        ' A cell flagged as Answer shows its text only when the key is drawn, and uses the key
        ' colour; every other cell draws its text in TextColor.
        If Me.Answer Then
          If drawKey Then
            solidBrush = New SolidBrush(Me.KeyColor)
            graphics.DrawString(Me.Text, font, keybrush, rectangle, stringFormat)
          End If
        Else
          solidBrush = New SolidBrush(Me.TextColor)
          graphics.DrawString(Me.Text, font, solidBrush, rectangle, stringFormat)
        End If

        solidBrush.Dispose()
        keybrush.Dispose()
        font.Dispose()
        stringFormat.Dispose()
      End Sub

      ''' <summary>
      ''' Draws a vertical tick through the cell's horizontal centre and, with the key, the label
      ''' text rotated to read bottom to top, hanging below the tick.
      ''' </summary>
      Public Sub DrawXAxisItem(ByVal graphics As Graphics,
          ByVal offsetLeft As Integer,
          ByVal offsetTop As Integer,
          ByVal zoom As Single,
          ByVal myStringFormat As StringFormat,
          ByVal drawKey As Boolean)

        Dim penWidth As Single = 1 * zoom
        Dim color As Color = New Color()
        color = ImageUtilities.LightenColor(Me.LineColor, 150)
        Dim linePen As New Pen(color, penWidth)
        ' For example, Left 100, Width 40, zoom 1 and offset 0 put the tick at x = 120.
        Dim x1 As Single = (Me.Left + (Me.Width * 0.5)) * zoom - offsetLeft
        Dim x2 As Single = x1
        Dim y1 As Single = Me.Top * zoom - offsetTop
        Dim y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop

        graphics.DrawLine(linePen, x1, y2, x2, y1)

        linePen.Dispose()


        ' The label text is only drawn with the key; the tick line is always drawn.
        If drawKey Then
          Dim stringFormat As StringFormat = myStringFormat.Clone
          stringFormat.Alignment = StringAlignment.Far
          stringFormat.LineAlignment = StringAlignment.Center
          Dim brush As New SolidBrush(Me.KeyColor)
          Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

          ' Saving the state lets Restore undo the translate, the rotate and the changed
          ' TextRenderingHint, so later drawing on the same Graphics is not affected.
          Dim state As System.Drawing.Drawing2D.GraphicsState = graphics.Save()

          ' The anchor sits 0.7 of the font size left of the tick, so the centred rotated line of
          ' text lies beside the tick and not across it. The Y value of Top+4 keeps the text just
          ' below the grid's bottom edge.
          Dim rotatePointX As Single = ((Me.Left + (Me.Width * 0.5) - (Me.Font.Size * 0.7)) * zoom) - offsetLeft
          Dim rotatePointY As Single = ((Me.Top + 4) * zoom) - offsetTop

          graphics.TranslateTransform(rotatePointX, rotatePointY)
          ' After the 270-degree rotation the text's x axis points up on the screen. With Far
          ' alignment at the origin, the text ends at the anchor and extends downward while
          ' reading upward.
          graphics.RotateTransform(270)
          graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
          graphics.DrawString(Me.Text, font, brush, 0, 0, stringFormat)

          graphics.Restore(state)

          brush.Dispose()
          linePen.Dispose()
          font.Dispose()
          stringFormat.Dispose()
        End If
      End Sub

      ''' <summary>
      ''' A plain MemberwiseClone, so the copy shares the Font reference; all other fields are
      ''' values or strings.
      ''' </summary>
      Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim cell As Cell = Me.MemberwiseClone()
        Return cell
      End Function

    End Class

#End Region
#Region " Properties "

    Private _visible As Boolean = True
    Public Property Visible As Boolean
      Get
        Return _visible
      End Get
      Set(value As Boolean)
        _visible = value
      End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
      Get
        Return _width
      End Get
      Set(ByVal Value As Integer)
        _width = Value
      End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
      Get
        Return _height
      End Get
      Set(ByVal Value As Integer)
        _height = Value
      End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
      Get
        Return _left
      End Get
      Set(ByVal Value As Integer)
        _left = Value
      End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
      Get
        Return _top
      End Get
      Set(ByVal Value As Integer)
        _top = Value
      End Set
    End Property

    Private _gridTop As Integer
    Public Property GridTop() As Integer
      Get
        Return _gridTop
      End Get
      Set(ByVal Value As Integer)
        _gridTop = Value
      End Set
    End Property


#End Region
#Region " Public Methods "


    ''' <summary>
    ''' Rebuilds the whole structure from the value set: one column per value, GridLines minus 1
    ''' rows, a row-by-column block of cells, GridLines y-scale labels and one x label per value.
    ''' All lists are cleared first, so calling it again replaces the previous graph.
    ''' </summary>
    Public Sub Build(ByVal valueSet As MakeABarGraph.BarGraphsValueSet)

      m_columns.Clear()
      m_rows.Clear()
      m_cells.Clear()
      m_yScaleColumn.Cells.Clear()
      m_xScaleRow.Cells.Clear()

      'calculate the YScaleLabels
      m_yScale = valueSet.ScaleEnd - valueSet.ScaleStart
      ' The scale start is kept so that Refresh can lower each bar by the part of the range below
      ' ScaleStart.
      m_scaleStart = valueSet.ScaleStart

      'create columns
      For i As Integer = 0 To valueSet.Values.Count - 1
        ' YValue is stored now, but the bar height can only be worked out in Refresh, once the
        ' grid height is known.
        Dim column As New Column
        column.YValue = valueSet.Values.Item(i).YValue
        m_columns.Add(column)
      Next i

      'create rows
      For i As Integer = 0 To valueSet.GridLines - 2
        ' Rows are the spaces between grid lines, so GridLines 6 gives 5 rows; GridLines of 1 or
        ' less gives no rows.
        Dim row As New Row
        m_rows.Add(row)
      Next i

      'create cells
      Dim cell As Cell
      For rowIndex As Integer = 0 To m_rows.Count - 1
        For columnIndex As Integer = 0 To m_columns.Count - 1
          ' The same Cell instance is added to its row, its column and m_cells, so a change
          ' through any of the three lists is seen by the other two.
          cell = New Cell
          cell.RowIndex = rowIndex
          m_rows.Item(rowIndex).Cells.Add(cell)

          cell.ColumnIndex = columnIndex
          m_columns.Item(columnIndex).Cells.Add(cell)

          m_cells.Add(cell)
        Next columnIndex
      Next rowIndex

      'create the YScale column
      For rowIndex As Integer = 0 To m_rows.Count

        ' The loop runs to m_rows.Count inclusive, giving one label per grid line: 5 rows give 6
        ' labels, indices 0 (top) to 5 (bottom).
        cell = New Cell
        cell.RowIndex = rowIndex
        cell.YScale = True
        m_yScaleColumn.Cells.Add(cell)

      Next
      ' The label texts must be set before Refresh, because Refresh measures them to size the
      ' y-scale strip.
      ApplyYScale(valueSet.GridLines, valueSet.ScaleStart, valueSet.ScaleEnd)

      'create XScale column
      For columnIndex As Integer = 0 To m_columns.Count - 1
        ' The label text is taken from the value at the same index, so x labels line up with
        ' columns by position.
        cell = New Cell
        cell.ColumnIndex = columnIndex
        cell.XScale = True
        cell.Text = valueSet.Values.Item(columnIndex).XValue
        m_xScaleRow.Cells.Add(cell)
      Next

    End Sub

    ''' <summary>
    ''' Sizes every part from the grid size and font and rebuilds the three title labels. It needs
    ''' Build to have run first, and SetLocationLeft and SetLocationTop must be called again
    ''' afterwards because positions depend on these sizes.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font,
        ByVal color As Color,
        ByVal keyColor As Color,
        ByVal graphWidth As Integer,
        ByVal graphHeight As Integer,
        ByVal graphTitle As String,
        ByVal yAxisTitle As String,
        ByVal xAxisTitle As String,
        ByVal graphBackgroundcolor As Color)

      ' An empty title becomes a single space before the labels are built, so an XLabel never
      ' receives an empty string.
      If graphTitle = String.Empty Then graphTitle = " "
      If xAxisTitle = String.Empty Then xAxisTitle = " "
      If yAxisTitle = String.Empty Then yAxisTitle = " "
      'create the title objects
      m_graphTitle = New XLabel(graphTitle, font, keyColor)
      m_yAxisTitle = New XLabel(yAxisTitle, font, keyColor)
      m_xAxisTitle = New XLabel(xAxisTitle, font, keyColor)

      'calculate the grid boundaries
      m_gridWidth = graphWidth
      m_gridHeight = graphHeight

      Try
        ' Each column gets an equal share of the grid width: for example, 400 wide with 8 values
        ' gives a column width of 50.
        m_columnWidth = m_gridWidth / m_columns.Count
      Catch ex As DivideByZeroException
      End Try

      Try
        m_rowHeight = m_gridHeight / m_rows.Count
      Catch ex As DivideByZeroException
      End Try

      m_yScaleWidth = CalculateYScaleWidth(font)
      ' The x labels are drawn rotated, so their text width becomes the height of the strip under
      ' the grid.
      m_xScaleHeight = CalculateXScaleHeight(font)

      'calculate the graph's position and set the location of all items
      Me.Height = m_gridHeight + m_graphTitle.Height + 20 + 10 + m_xAxisTitle.Height + m_xScaleHeight
      ' The y-axis title is rotated, so its Height adds to the graph's width.
      Me.Width = m_gridWidth + 10 + m_yAxisTitle.Height + m_yScaleWidth + 4

      'set the column properties
      For Each column As Column In m_columns
        column.Height = m_gridHeight
        column.Width = m_columnWidth
        column.KeyColor = keyColor
        ' CalculateBarHeight first scales YValue over the whole range; the next line subtracts
        ' ScaleStart scaled the same way. The net result is (YValue - ScaleStart) * Height /
        ' yScale. For example, a range of 20 to 120, Height 200 and YValue 40 give 80 - 40 = 40.
        column.CalculateBarHeight(m_yScale)
        column.BarHeight -= Convert.ToSingle(m_scaleStart) * column.Height / Convert.ToSingle(m_yScale)
      Next column

      'set the row properties
      For Each row As Row In m_rows
        row.Width = m_gridWidth
        row.Height = m_rowHeight
      Next row

      'set the cell properties
      For Each cell As Cell In m_cells
        cell.Width = m_columnWidth
        cell.Height = m_rowHeight
        cell.Refresh(font, color, keyColor, graphBackgroundcolor)
      Next cell

      'set the YScale properties
      For Each cell As Cell In m_yScaleColumn.Cells
        ' Y labels get the full label-strip width but the row height, and are right-aligned and
        ' vertically centred so each number sits level with its grid line.
        cell.Width = m_yScaleWidth
        cell.Height = m_rowHeight
        cell.LineAlignment = StringAlignment.Center
        cell.Alignment = StringAlignment.Far
        cell.Refresh(font, color, keyColor, graphBackgroundcolor)
      Next

      'set the XScale properties
      For Each cell As Cell In m_xScaleRow.Cells
        ' X label cells are as wide as a column, so their centre ticks fall in the middle of each
        ' column.
        cell.Width = m_columnWidth
        cell.Height = m_xScaleHeight
        cell.Refresh(font, color, keyColor, graphBackgroundcolor)
      Next

    End Sub

    ''' <summary>
    ''' Returns the pixel width of the longest y label as reported by Utilities.GetStringWidth, or 0
    ''' if there are no labels.
    ''' </summary>
    Private Function CalculateYScaleWidth(ByVal font As Font) As Integer

      Dim largestWidth As Integer
      Dim cellWidth As Integer

      For Each cell As Cell In m_yScaleColumn.Cells

        cellWidth = Utilities.GetStringWidth(cell.Text, font)

        If cellWidth > largestWidth Then
          largestWidth = cellWidth
        End If
      Next

      Return largestWidth

    End Function

    ''' <summary>
    ''' Measures the width and not the height of each x label, because DrawXAxisItem rotates the
    ''' text so that its width runs downward.
    ''' </summary>
    Private Function CalculateXScaleHeight(ByVal font As Font) As Integer

      Dim largestWidth As Integer
      Dim cellWidth As Integer

      For Each cell As Cell In m_xScaleRow.Cells

        cellWidth = Utilities.GetStringWidth(cell.Text, font)

        If cellWidth > largestWidth Then
          largestWidth = cellWidth
        End If
      Next

      Return largestWidth

    End Function

    ''' <summary>
    ''' Fills the labels from the bottom one (last index) upward, starting at scaleStart and adding
    ''' a fixed step. For example, 0 to 100 with 6 grid lines gives a step of 20 and labels 100, 80,
    ''' 60, 40, 20 and 0 from top to bottom.
    ''' </summary>
    Private Sub ApplyYScale(ByVal gridLines As Integer,
        ByVal scaleStart As Decimal,
        ByVal scaleEnd As Decimal)

      ' Forcing at least 2 keeps the divisor gridLines minus 1 at 1 or more.
      If gridLines < 2 Then gridLines = 2

      Dim cell As Cell
      Dim increment As Decimal
      ' The step is rounded to one decimal place, so 0 to 10 with 4 lines gives a step of 3.3 and
      ' a top label of 9.9, not 10.
      increment = Decimal.Round((scaleEnd - scaleStart) / (gridLines - 1), 1)
      Dim number As Decimal = scaleStart

      ' The label count comes from the y-scale column, which Build made one longer than the row
      ' count.
      For i As Integer = m_yScaleColumn.Cells.Count - 1 To 0 Step -1
        cell = m_yScaleColumn.Cells.Item(i)
        cell.Text = number
        number = number + increment
      Next

    End Sub

    ''' <summary>
    ''' Recolours bars, cells, labels and the three titles. The titles are only created by Refresh,
    ''' so this must not be called before Refresh.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
      For Each column As Column In m_columns
        column.KeyColor = keyColor
      Next column

      For Each cell As Cell In m_cells
        cell.KeyColor = keyColor
      Next cell

      For Each cell As Cell In m_yScaleColumn.Cells
        cell.KeyColor = keyColor
      Next cell

      For Each cell As Cell In m_xScaleRow.Cells
        cell.KeyColor = keyColor
      Next cell

      m_graphTitle.Color = keyColor
      m_yAxisTitle.Color = keyColor
      m_xAxisTitle.Color = keyColor
    End Sub

    ''' <summary>
    ''' Places everything horizontally from the graph's left edge. It uses the widths set by
    ''' Refresh, so it must follow Refresh.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)

      Me.Left = left

      Dim offset As Integer = 10

      'title locations
      m_yAxisTitle.Left = left + offset
      ' The y-axis title line is fixed 10 units in from the left. The grid then starts another 10
      ' units plus the label width plus 4 further right, so right-aligned y labels at X1 + 10 end
      ' 4 units before the grid.
      m_yAxisTitleLine.X1 = (left + offset)
      m_yAxisTitleLine.X2 = (left + offset)

      'grid location
      m_gridLeft = m_yAxisTitleLine.X1 + offset + m_yScaleWidth + 4
      ' The graph title is centred on the grid, not on the whole graph.
      m_graphTitle.Left = m_gridLeft + (m_gridWidth / 2) - (m_graphTitle.Width / 2)

      ' The title underline and the x-axis title line are inset by one column width at each end: a
      ' grid of 400 with columns of 50 gives a line from gridLeft+50 to gridLeft+350.
      m_graphTitleLine.X1 = (m_gridLeft + m_columnWidth)
      m_graphTitleLine.X2 = (m_gridLeft + m_gridWidth - m_columnWidth)

      m_xAxisTitle.Left = m_gridLeft + (m_gridWidth / 2) - (m_xAxisTitle.Width / 2)
      m_xAxisTitleLine.X1 = (m_gridLeft + m_columnWidth)
      m_xAxisTitleLine.X2 = (m_gridLeft + m_gridWidth - m_columnWidth)

      'set the rows' location left
      Dim columnLeft As Single = m_gridLeft
      ' All rows span the full grid width, so they share one left edge.
      For Each row As Row In m_rows
        row.SetLocationLeft(columnLeft)
      Next

      'set the columns' location left
      columnLeft = m_gridLeft
      ' Columns step right by one column width each. Cells are placed after this because they copy
      ' their column's Left by ColumnIndex.
      For Each column As Column In m_columns
        column.SetLocationLeft(columnLeft)
        columnLeft = columnLeft + m_columnWidth
      Next column

      For Each cell As Cell In m_cells
        cell.SetLocationLeft(m_columns.Item(cell.ColumnIndex).Left)
      Next cell

      'set the YScale location left
      For Each cell As Cell In m_yScaleColumn.Cells
        cell.SetLocationLeft(m_yAxisTitleLine.X1 + offset)
      Next

      columnLeft = m_gridLeft
      'set the XScale location left
      For Each cell As Cell In m_xScaleRow.Cells
        ' X labels follow the same steps as the columns, so each sits directly under its column.
        cell.SetLocationLeft(columnLeft)
        columnLeft = columnLeft + m_columnWidth
      Next

    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)

      'title locations
      Me.Top = top

      ' The vertical order from the top is: title, underline, 20-unit gap, grid, x label strip,
      ' 10-unit gap, x-axis title and its underline.
      m_graphTitle.Top = top
      m_graphTitleLine.Y1 = m_graphTitle.Top + m_graphTitle.Height
      m_graphTitleLine.Y2 = m_graphTitle.Top + m_graphTitle.Height

      ' GridTop takes an Integer, so the Single sum on the right is converted on assignment.
      Me.GridTop = m_graphTitleLine.Y1 + 20
      ' The y-axis title is drawn rotated by 270 degrees, so its anchor is at its bottom. Adding
      ' half its width centres the rotated text on the grid's middle.
      m_yAxisTitle.Top = Me.GridTop + (m_gridHeight / 2) + (m_yAxisTitle.Width / 2)
      ' The y-axis title line is inset by one row height at the top and the bottom of the grid.
      m_yAxisTitleLine.Y1 = Me.GridTop + m_rowHeight
      m_yAxisTitleLine.Y2 = Me.GridTop + m_gridHeight - m_rowHeight

      ' The x-axis title sits below the grid plus the rotated-label strip plus 10.
      m_xAxisTitle.Top = Me.GridTop + m_gridHeight + m_xScaleHeight + 10
      m_xAxisTitleLine.Y1 = m_xAxisTitle.Top + m_xAxisTitle.Height
      m_xAxisTitleLine.Y2 = m_xAxisTitle.Top + m_xAxisTitle.Height

      'set the columns' location top
      Dim columnTop As Single = Me.GridTop
      ' Every column starts at GridTop and spans the full grid height; only rows step downward.
      For Each column As Column In m_columns
        column.SetLocationTop(columnTop)
      Next column

      'set the rows' location top
      Dim rowTop As Single = Me.GridTop
      For Each row As Row In m_rows
        row.SetLocationTop(rowTop)
        rowTop = rowTop + m_rowHeight
      Next row

      'set the cells' location top
      For Each cell As Cell In m_cells
        ' Rows must be placed first, since each cell copies its row's Top by RowIndex.
        cell.SetLocationTop(m_rows(cell.RowIndex).Top)
      Next cell

      For Each cell As Cell In m_xScaleRow.Cells
        cell.SetLocationTop(Me.GridTop + m_gridHeight)
      Next cell

      ' Starting half a row above GridTop and stepping by a row height centres each label on a
      ' grid line; with 5 rows of 60, the 6 labels are centred at GridTop, GridTop+60 and so on
      ' down to GridTop+300.
      rowTop = Me.GridTop - (m_rowHeight / 2)
      'set the YScale location top
      For Each cell As Cell In m_yScaleColumn.Cells
        cell.SetLocationTop(rowTop)
        rowTop = rowTop + m_rowHeight
      Next

    End Sub

    ''' <summary>
    ''' Moves an already placed graph sideways by adding the same offset to every part, without
    ''' recomputing the layout; it only works after SetLocationLeft.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      Me.Left = Me.Left + leftAdjustment

      m_graphTitle.Left += leftAdjustment
      m_graphTitleLine.AdjustLocationLeft(leftAdjustment)
      m_yAxisTitle.Left += leftAdjustment
      m_yAxisTitleLine.AdjustLocationLeft(leftAdjustment)
      m_xAxisTitle.Left += leftAdjustment
      m_xAxisTitleLine.AdjustLocationLeft(leftAdjustment)

      m_gridLeft += leftAdjustment

      For Each row As Row In m_rows
        row.AdjustLocationLeft(leftAdjustment)
      Next row

      For Each column As Column In m_columns
        column.AdjustLocationLeft(leftAdjustment)
      Next column

      For Each cell As Cell In m_cells
        cell.AdjustLocationLeft(leftAdjustment)
      Next cell

      For Each cell As Cell In m_yScaleColumn.Cells
        cell.AdjustLocationLeft(leftAdjustment)
      Next

      For Each cell As Cell In m_xScaleRow.Cells
        cell.AdjustLocationLeft(leftAdjustment)
      Next

    End Sub

    ''' <summary>
    ''' The vertical counterpart of AdjustLocationLeft; it shifts every top coordinate, GridTop
    ''' included, by the same amount.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      Me.Top = Me.Top + topAdjustment

      m_graphTitle.Top += topAdjustment
      m_graphTitleLine.AdjustLocationTop(topAdjustment)
      m_yAxisTitle.Top += topAdjustment
      m_yAxisTitleLine.AdjustLocationTop(topAdjustment)
      m_xAxisTitle.Top += topAdjustment
      m_xAxisTitleLine.AdjustLocationTop(topAdjustment)

      Me.GridTop += topAdjustment

      For Each row As Row In m_rows
        row.AdjustLocationTop(topAdjustment)
      Next row

      For Each column As Column In m_columns
        column.AdjustLocationTop(topAdjustment)
      Next column

      For Each cell As Cell In m_cells
        cell.AdjustLocationTop(topAdjustment)
      Next cell

      For Each cell As Cell In m_yScaleColumn.Cells
        cell.AdjustLocationTop(topAdjustment)
      Next

      For Each cell As Cell In m_xScaleRow.Cells
        cell.AdjustLocationTop(topAdjustment)
      Next

    End Sub

    ''' <summary>
    ''' Changes text colour only on the grid and scale cells; the title labels keep the colour they
    ''' were built with.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
      For Each cell As Cell In m_cells
        cell.TextColor = color
      Next cell

      For Each cell As Cell In m_xScaleRow.Cells
        cell.TextColor = color
      Next

      For Each cell As Cell In m_yScaleColumn.Cells
        cell.TextColor = color
      Next
    End Sub

    ''' <summary>
    ''' Drawing order matters. Cells fill their backgrounds first, bars are drawn over them, and
    ''' then the row lines and border go on top so that they stay visible across the bars. Titles,
    ''' bars and x label text only appear when drawKey is True; lines and y labels always draw.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics,
        ByVal offsetLeft As Integer,
        ByVal offsetTop As Integer,
        ByVal zoom As Single,
        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

      'draw the title
      m_graphTitleLine.Draw(graphics, offsetLeft, offsetTop, zoom)
      m_yAxisTitleLine.Draw(graphics, offsetLeft, offsetTop, zoom)
      m_xAxisTitleLine.Draw(graphics, offsetLeft, offsetTop, zoom)

      If drawKey Then
        m_graphTitle.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        m_yAxisTitle.DrawRotated(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 270)
        m_xAxisTitle.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      End If

      'draw the cells
      For Each cell As Cell In m_cells
        ' Grid cells have empty text from Build, so in practice this paints their background
        ' rectangles.
        cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      Next cell

      'draw the YScale labels
      For Each cell As Cell In m_yScaleColumn.Cells
        cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      Next cell

      'draw the XScale labels
      For Each cell As Cell In m_xScaleRow.Cells
        cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      Next

      'draw the columns
      For Each column As Column In m_columns
        ' Each column draws its left edge line; with drawKey it also draws its bar.
        column.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey)
      Next column

      'draw the rows
      For Each row As Row In m_rows
        ' Each row draws its top line and mid line, which together form the horizontal grid.
        row.Draw(graphics, offsetLeft, offsetTop, zoom)
      Next row

      'draw border
      DrawBorder(graphics, offsetLeft, offsetTop, zoom)

    End Sub

    ''' <summary>
    ''' Adds the right edge and the bottom edge of the grid. The top and left edges come from the
    ''' first row's line and the first column's line.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics,
        ByVal offsetLeft As Integer,
        ByVal offsetTop As Integer,
        ByVal zoom As Single)

      If (graphics Is Nothing) Then Throw New ArgumentNullException("graphics")

      Dim penWidth As Single = 1 * zoom
      Dim linePen As New Pen(Color.Black, penWidth)

      Dim x1 As Single = (m_gridLeft + m_gridWidth) * zoom - offsetLeft
      Dim x2 As Single = (m_gridLeft + m_gridWidth) * zoom - offsetLeft
      Dim y1 As Single = (GridTop) * zoom - offsetTop
      Dim y2 As Single = (GridTop + m_gridHeight) * zoom - offsetTop

      graphics.DrawLine(linePen, x1, y1, x2, y2)

      ' The bottom line starts 3 units left of the grid, matching the tick overhang of the row
      ' lines above it.
      x1 = (m_gridLeft - 3) * zoom - offsetLeft
      x2 = (m_gridLeft + m_gridWidth) * zoom - offsetLeft
      y1 = (Me.GridTop + m_gridHeight) * zoom - offsetTop
      y2 = (Me.GridTop + m_gridHeight) * zoom - offsetTop

      graphics.DrawLine(linePen, x1, y1, x2, y2)

      linePen.Dispose()
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the sizes and positions. Each list, title, line and scale holder is
    ''' then replaced with a clone, so moving or recolouring the copy goes through separate objects.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim graph As BarGraph = Me.MemberwiseClone

      'clone the columns
      Dim columns As New TCollection(Of Column)
      For Each column As Column In Me.m_columns
        columns.Add(CType(column.Clone, Column))
      Next column
      graph.m_columns = columns

      'clone the rows
      Dim rows As New TCollection(Of Row)
      For Each row As Row In Me.m_rows
        rows.Add(CType(row.Clone, Row))
      Next row
      graph.m_rows = rows

      'clone the cells
      Dim cells As New TCollection(Of Cell)
      For Each cell As Cell In Me.m_cells
        cells.Add(CType(cell.Clone, Cell))
      Next cell
      graph.m_cells = cells

      'clone the title
      graph.m_graphTitle = CType(Me.m_graphTitle.Clone, XLabel)
      graph.m_yAxisTitle = CType(Me.m_yAxisTitle.Clone, XLabel)
      graph.m_xAxisTitle = CType(Me.m_xAxisTitle.Clone, XLabel)

      'clone the title lines
      graph.m_graphTitleLine = CType(Me.m_graphTitleLine.Clone, XLine)
      graph.m_yAxisTitleLine = CType(Me.m_yAxisTitleLine.Clone, XLine)
      graph.m_xAxisTitleLine = CType(Me.m_xAxisTitleLine.Clone, XLine)

      'clone the scale values
      graph.m_yScaleColumn = CType(Me.m_yScaleColumn.Clone, Column)
      ' The scale holders are cloned through Column.Clone and Row.Clone, which also clone their
      ' label cells.
      graph.m_xScaleRow = CType(Me.m_xScaleRow.Clone, Row)

      Return graph
    End Function

#End Region
  End Class

End Namespace
