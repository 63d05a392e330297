' Models and paints a square coordinate grid. Build creates the columns, the rows and a cell for
' each crossing. Refresh sizes them all from one graph size and writes axis numbers into selected
' cells, and SetLocationLeft and SetLocationTop then place every part in graph units. Build adds
' each cell object by reference to its row's list, its column's list and a flat row-major list, so
' a change made through one is seen through all three. Drawing turns graph units into device units
' as value * zoom - offset, and paints dots or lines, then the cell texts, then the two axes.
' Refresh must run before placement, because placement spaces columns and rows by the width and
' height that Refresh computes.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections


Namespace GraphPaper
''' <summary>
''' Holds the grid parts plus the overall size and position of the grid. The private nested types
''' below carry the geometry of each part, and each part paints itself.
''' </summary>
Public Class XYGraph
    Implements ICloneable


#Region "Private Class - XYGraphColumn"

    ''' <summary>
    ''' One vertical grid line. Left and Top are its upper end in graph units and Height is its
    ''' length, and Cells lists the cells of this column, which are the same objects as in the
    ''' graph's flat list.
    ''' </summary>
    Private Class Column
        Implements ICloneable

        Private _height As Single
        Private _left As Single
        Private _top As Single
        Private _cells As New TCollection(Of Cell)()

        Public Property Height() As Single
            Get
                Return _height
            End Get
            Set(ByVal value As Single)
                _height = value
            End Set
        End Property
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal value As Single)
                _left = value
            End Set
        End Property
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal value As Single)
                _top = value
            End Set
        End Property
        Public Property Cells() As TCollection(Of Cell)
            Get
                Return Me._cells
            End Get
            Set(ByVal value As TCollection(Of Cell))
                Me._cells = value
            End Set
        End Property

        ''' <summary>
        ''' XYGraph.SetLocationLeft uses this to place the line at an absolute position, while
        ''' AdjustLocationLeft shifts it by a whole-unit delta.
        ''' </summary>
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
        ''' Draws from (Left, Top) down to (Left, Top + Height), scaling graph units by zoom and
        ''' then subtracting the scroll offsets. For example, Left 70 with zoom 2 and offsetLeft 40
        ''' gives x = 100. The pen width also scales, so the line stays one graph unit thick at any
        ''' zoom.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim myPen As Pen
            Dim penWidth As Single = 1 * zoom
            myPen = New Pen(Color.Black, penWidth)
            Dim x1 As Single = Me.Left * zoom - offsetLeft
            Dim x2 As Single = Me.Left * zoom - offsetLeft
            Dim y1 As Single = Me.Top * zoom - offsetTop
            Dim y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' MemberwiseClone alone would leave the clone pointing at this column's cell list, so a
        ''' new list of cloned cells is put in its place.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As Column = DirectCast(Me.MemberwiseClone(), Column)
            Dim clonedCells As New TCollection(Of Cell)()
            For Each cell As Cell In Me.Cells
                clonedCells.Add(DirectCast(cell.Clone(), Cell))
            Next
            myClone.Cells = clonedCells
            Return myClone
        End Function
    End Class

#End Region

#Region "Private Class - XYGraphRow"

    ''' <summary>
    ''' One horizontal grid line, the counterpart of Column: Left and Top give its left end and
    ''' Width gives its length.
    ''' </summary>
    Private Class Row
        Implements ICloneable

        Private _width As Single
        Private _left As Single
        Private _top As Single
        Private _cells As New TCollection(Of Cell)()

        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal value As Single)
                _width = value
            End Set
        End Property
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal value As Single)
                _left = value
            End Set
        End Property
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal value As Single)
                _top = value
            End Set
        End Property
        Public Property Cells() As TCollection(Of Cell)
            Get
                Return Me._cells
            End Get
            Set(ByVal value As TCollection(Of Cell))
                Me._cells = value
            End Set
        End Property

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
        ''' Draws from (Left, Top) across to (Left + Width, Top), with the same zoom and offset
        ''' scaling as Column.Draw.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim myPen As Pen
            Dim penWidth As Single = 1 * zoom
            myPen = New Pen(Color.Black, penWidth)
            Dim x1 As Single = Me.Left * zoom - offsetLeft
            Dim x2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
            Dim y1 As Single = Me.Top * zoom - offsetTop
            Dim y2 As Single = Me.Top * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' Copies the row and gives the copy its own list of cloned cells, in the same way as
        ''' Column.Clone.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As Row = DirectCast(Me.MemberwiseClone(), Row)
            Dim clonedCells As New TCollection(Of Cell)()
            For Each cell As Cell In Me.Cells
                clonedCells.Add(DirectCast(cell.Clone(), Cell))
            Next
            myClone.Cells = clonedCells
            Return myClone
        End Function
    End Class

#End Region

#Region "Private Class - XYGraphCell"

    ''' <summary>
    ''' The text box between adjacent grid lines, where axis numbers are written. ColumnIndex and
    ''' RowIndex point back into the graph's column and row lists, and placement uses them to look
    ''' up the cell's position.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        Private _columnIndex As Integer
        Private _rowIndex As Integer
        Private _width As Single
        Private _height As Single
        Private _left As Single
        Private _top As Single
        ''' <summary>
        ''' Starts empty, so a cell that gets no axis number draws an empty string.
        ''' </summary>
        Private _text As String = String.Empty
        Private _font As Font
        Private _color As Color
        ''' <summary>
        ''' Brush color for cells whose Answer flag is set, used only when Draw is asked to show the
        ''' key.
        ''' </summary>
        Private _keyColor As Color
        Private _alignment As StringAlignment
        Private _lineAlignment As StringAlignment
        ''' <summary>
        ''' Read only. Draw uses it to choose between Color and KeyColor.
        ''' </summary>
        Private _answer As Boolean

        Public Property ColumnIndex() As Integer
            Get
                Return _columnIndex
            End Get
            Set(ByVal value As Integer)
                _columnIndex = value
            End Set
        End Property
        Public Property RowIndex() As Integer
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property
        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal value As Single)
                _width = value
            End Set
        End Property
        Public Property Height() As Single
            Get
                Return _height
            End Get
            Set(ByVal value As Single)
                _height = value
            End Set
        End Property
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal value As Single)
                _left = value
            End Set
        End Property
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal value As Single)
                _top = value
            End Set
        End Property
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property
        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property
        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
                _keyColor = value
            End Set
        End Property
        Public Property Alignment() As StringAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal value As StringAlignment)
                _alignment = value
            End Set
        End Property
        Public Property LineAlignment() As StringAlignment
            Get
                Return _lineAlignment
            End Get
            Set(ByVal value As StringAlignment)
                _lineAlignment = value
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
            Me.Left += leftAdjustment
        End Sub
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' XYGraph.Refresh calls this for every cell, so the font and both colors are reset each
        ''' time the graph is refreshed.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        ''' <summary>
        ''' Paints Text inside the cell's box, converted to device units in the same way as the grid
        ''' lines, with the font size scaled by zoom so the text grows with the grid. Font must
        ''' already be set by Refresh, because its name, size and style are read here.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim myBrush As New SolidBrush(Me.Color)
            Dim myKeyBrush As New SolidBrush(Me.KeyColor)
            Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            ' The box is moved 2 device units left after scaling, so right-aligned numbers keep a
            ' fixed gap from the grid line at the cell's right edge at any zoom.
            Dim rectOffsetLeft As Single = Me.Left * zoom - offsetLeft - 2
            Dim rectOffsetTop As Single = Me.Top * zoom - offsetTop
            Dim rectWidth As Single = Me.Width * zoom
            Dim rectHeight As Single = Me.Height * zoom
            Dim rect As New RectangleF(rectOffsetLeft, rectOffsetTop, rectWidth, rectHeight)
            ' The caller's format is cloned before this cell's alignments are applied, so one
            ' shared format can be passed to every cell without being changed.
            Dim myDrawFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
            myDrawFormat.Alignment = Me.Alignment
            myDrawFormat.LineAlignment = Me.LineAlignment
            ' Answer cells appear only when drawKey is True, and then in KeyColor. All other cells
            ' are always drawn in Color.
            If Me.Answer Then
                If drawKey Then
                    graphics.DrawString(Me.Text, myFont, myKeyBrush, rect, myDrawFormat)
                End If
            Else
                graphics.DrawString(Me.Text, myFont, myBrush, rect, myDrawFormat)
            End If
            myBrush.Dispose()
            myKeyBrush.Dispose()
            myFont.Dispose()
            myDrawFormat.Dispose()
        End Sub

        ''' <summary>
        ''' A shallow copy: value fields are copied, and the Font reference is shared with the
        ''' original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

#End Region

    ''' <summary>
    ''' Cell size in graph units, computed by Refresh and used by SetLocationLeft, SetLocationTop
    ''' and DrawXY.
    ''' </summary>
    Private _columnWidth As Single
    Private _rowHeight As Single
    ''' <summary>
    ''' Inner width and height equal graphSize after Refresh. Inner left and top follow Left and
    ''' Top, and drawing measures the border, the edge dots and the axes from them.
    ''' </summary>
    Private _innerWidth As Single
    Private _innerHeight As Single
    Private _innerLeft As Single
    Private _innerTop As Single
    ''' <summary>
    ''' After Build, the three lists below share cell objects. _cells is row-major, so the cell at
    ''' row r and column c is at index r * column count + c.
    ''' </summary>
    Private _columns As New TCollection(Of Column)()
    Private _rows As New TCollection(Of Row)()
    Private _cells As New TCollection(Of Cell)()
    ''' <summary>
    ''' Dots selects dot drawing in Draw, and Solid makes DrawXY use a doubled pen.
    ''' </summary>
    Private _graphLineStyle As GraphingLineStyleEnumeration
    Private _visible As Boolean = True
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer

    Public Property Visible() As Boolean
        Get
            Return Me._visible
        End Get
        Set(ByVal value As Boolean)
            Me._visible = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return Me._width
        End Get
        Set(ByVal value As Integer)
            Me._width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return Me._height
        End Get
        Set(ByVal value As Integer)
            Me._height = value
        End Set
    End Property
    Public Property Left() As Integer
        Get
            Return Me._left
        End Get
        Set(ByVal value As Integer)
            Me._left = value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Return Me._top
        End Get
        Set(ByVal value As Integer)
            Me._top = value
        End Set
    End Property

    ''' <summary>
    ''' Discards the old parts and makes numberOfColumns columns, numberOfRows rows and one cell for
    ''' each pair, with no sizes or positions yet. Refresh, then SetLocationLeft and SetLocationTop,
    ''' must follow before the drawing reflects real sizes and positions.
    ''' </summary>
    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        Me._columns.Clear()
        Me._rows.Clear()
        Me._cells.Clear()
        For column As Integer = 0 To numberOfColumns - 1
            Dim newColumn As New Column()
            Me._columns.Add(newColumn)
        Next
        For row As Integer = 0 To numberOfRows - 1
            Dim newRow As New Row()
            Me._rows.Add(newRow)
        Next
        ' Looping rows outside and columns inside builds _cells in row-major order, which the
        ' index arithmetic in ApplyYCoordinates and ApplyXCoordinates relies on. Each new cell
        ' goes into its row, its column and the flat list.
        For r As Integer = 0 To Me._rows.Count - 1
            For c As Integer = 0 To Me._columns.Count - 1
                Dim newCell As New Cell()
                newCell.RowIndex = r
                Me._rows(r).Cells.Add(newCell)
                newCell.ColumnIndex = c
                Me._columns(c).Cells.Add(newCell)
                Me._cells.Add(newCell)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Makes the graph a graphSize by graphSize square, splits it evenly into cells, pushes the
    ''' font and colors to every cell and writes the axis numbers. Positions are not touched, so
    ''' SetLocationLeft and SetLocationTop must be called afterwards to space the parts by the sizes
    ''' found here.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration)
        Me._graphLineStyle = graphLineStyle
        Me.Height = graphSize
        Me.Width = graphSize
        Me._innerWidth = graphSize
        Me._innerHeight = graphSize
        Try
            ' For example, graphSize 200 with 10 columns gives a column width of 20.
            Me._columnWidth = Me._innerWidth / Me._columns.Count
        Catch ex As DivideByZeroException
        End Try
        Try
            Me._rowHeight = Me._innerHeight / Me._rows.Count
        Catch ex As DivideByZeroException
        End Try
        For Each column As Column In Me._columns
            column.Height = Me._innerHeight
        Next
        For Each row As Row In Me._rows
            row.Width = Me._innerWidth
        Next
        For Each cell As Cell In Me._cells
            cell.Width = Me._columnWidth
            cell.Height = Me._rowHeight
            cell.Refresh(font, color, keyColor)
        Next
        ' The Y labels are written before the X labels. Where the two label lines meet, at row
        ' count \ 2 and column count \ 2 - 1, the X text is the one kept, and both texts are 0
        ' there.
        If verticalVisible Then
            Me.ApplyYCoordinates(verticalIncrement)
        End If
        If horizontalVisible Then
            Me.ApplyXCoordinates(horizontalIncrement)
        End If
    End Sub
    ''' <summary>
    ''' Writes a number into one cell per row, in the column just left of the vertical axis,
    ''' counting down from the top. Far alignment puts the text at the cell's right edge beside the
    ''' axis, and Near puts it at the top, by the gridline it labels. For 10 rows, 10 columns and
    ''' increment 1, the start value is 5, and column 4 reads 5, 4, and so on, with 0 at row 5 on
    ''' the X axis, down to -4.
    ''' </summary>
    Private Sub ApplyYCoordinates(ByVal increment As Integer)
        Dim myAlignment As StringAlignment = StringAlignment.Far
        Dim myLineAlignment As StringAlignment = StringAlignment.Near
        Dim answer As Integer = (Me._rows.Count \ 2) * increment
        For r As Integer = 0 To Me._rows.Count - 1
            ' r * column count + c picks row r in the row-major list, with c = column count \ 2 -
            ' 1. For example, row 2 of a 10-column graph gives index 2 * 10 + 4 = 24.
            Dim cellIndex As Integer = r * Me._columns.Count + Me._columns.Count \ 2 - 1
            Dim cell As Cell = Me._cells(cellIndex)
            cell.Alignment = myAlignment
            cell.LineAlignment = myLineAlignment
            cell.Text = CStr(answer)
            answer -= increment
        Next
    End Sub
    ''' <summary>
    ''' Writes a number into each cell of the row just below the horizontal axis, rising from left
    ''' to right. With Far alignment the number sits at the cell's right edge, so column c labels
    ''' the gridline between columns c and c + 1.
    ''' </summary>
    Private Sub ApplyXCoordinates(ByVal increment As Integer)
        Dim myAlignment As StringAlignment = StringAlignment.Far
        Dim myLineAlignment As StringAlignment = StringAlignment.Near
        ' The start value makes the cell that ends at the vertical axis read 0. With 10 columns
        ' and increment 1 it is 5 - 9 = -4, so columns 0 to 9 read -4 to 5. With 11 columns it is
        ' 5 - 10 = -5, raised to -4 by the odd case below, so columns 0 to 10 read -4 to 6.
        Dim answer As Integer = (Me._columns.Count \ 2) * increment - (Me._columns.Count - 1) * increment
        If Not Utilities.IsEven(Me._columns.Count) Then
            answer += increment
        End If
        For c As Integer = 0 To Me._columns.Count - 1
            ' Row count \ 2 is the row whose top edge the X axis is drawn along.
            Dim cellIndex As Integer = Me._columns.Count * (Me._rows.Count \ 2) + c
            Dim cell As Cell = Me._cells(cellIndex)
            cell.Alignment = myAlignment
            cell.LineAlignment = myLineAlignment
            cell.Text = CStr(answer)
            answer += increment
        Next
    End Sub
    ''' <summary>
    ''' Changes only the answer color, leaving the font and the text color as Refresh set them.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each cell As Cell In Me._cells
            cell.RefreshKeyColor(keyColor)
        Next
    End Sub
    ''' <summary>
    ''' Places the graph's left edge at left and lays the columns out from it one column width
    ''' apart. Every row starts at left, and each cell takes its column's left. For example, left 50
    ''' with column width 20 puts the columns at 50, 70, 90 and so on. The width comes from the last
    ''' Refresh.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        Me._innerLeft = left
        Dim cellLeft As Single = left
        Dim cellLeftIncrement As Single = Me._columnWidth
        For Each row As Row In Me._rows
            row.SetLocationLeft(cellLeft)
        Next
        For Each column As Column In Me._columns
            column.SetLocationLeft(cellLeft)
            cellLeft += cellLeftIncrement
        Next
        For Each cell As Cell In Me._cells
            ' Cells are placed after the columns so they can copy each column's new left, found
            ' through ColumnIndex.
            cell.SetLocationLeft(Me._columns(cell.ColumnIndex).Left)
        Next
    End Sub
    ''' <summary>
    ''' The vertical counterpart of SetLocationLeft: every column starts at top, the rows are one
    ''' row height apart, and each cell takes its row's top through RowIndex.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Me._innerTop = top
        Dim cellTop As Single = top
        Dim cellTopIncrement As Single = Me._rowHeight
        For Each column As Column In Me._columns
            column.SetLocationTop(cellTop)
        Next
        For Each row As Row In Me._rows
            row.SetLocationTop(cellTop)
            cellTop += cellTopIncrement
        Next
        For Each cell As Cell In Me._cells
            cell.SetLocationTop(Me._rows(cell.RowIndex).Top)
        Next
    End Sub

    ''' <summary>
    ''' Shifts the whole graph by a delta without recomputing the spacing, so the layout from
    ''' SetLocationLeft is kept. Unlike SetLocationLeft, it moves each cell directly rather than
    ''' copying from its column.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me._innerLeft += leftAdjustment
        For Each row As Row In Me._rows
            row.AdjustLocationLeft(leftAdjustment)
        Next
        For Each column As Column In Me._columns
            column.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In Me._cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub
    ''' <summary>
    ''' The vertical counterpart of AdjustLocationLeft, applied to the graph, every row, every
    ''' column and every cell.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Me._innerTop += topAdjustment
        For Each row As Row In Me._rows
            row.AdjustLocationTop(topAdjustment)
        Next
        For Each column As Column In Me._columns
            column.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In Me._cells
            cell.AdjustLocationTop(topAdjustment)
        Next
    End Sub
    ''' <summary>
    ''' Sets only the text color, and leaves the key color and the font as they were.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
        For Each cell As Cell In Me._cells
            cell.Color = color
        Next
    End Sub
    ''' <summary>
    ''' Paints the grid in the chosen style, then the cell texts, then the axes last, so the axis
    ''' lines cover the grid marks and text beneath them.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        If Me._graphLineStyle = GraphingLineStyleEnumeration.Dots Then
            Dim myBrush As New SolidBrush(Color.Black)
            Dim x As Single
            Dim y As Single
            For Each column As Column In Me._columns
                ' Draws a dot 2 * zoom across at each column and row crossing. Its bounding box is
                ' moved 0.5 graph units up and left of the crossing before scaling.
                x = CSng(((column.Left - 0.5) * zoom) - offsetLeft)
                For Each row As Row In Me._rows
                    y = CSng(((row.Top - 0.5) * zoom) - offsetTop)
                    graphics.FillEllipse(myBrush, x, y, 2 * zoom, 2 * zoom)
                Next
            Next
            ' Columns and rows only mark left and top edges, so the right edge, the bottom edge
            ' and the bottom-right corner get their dots separately here.
            x = CSng(((Me._innerLeft + Me._innerWidth - 0.5) * zoom) - offsetLeft)
            For Each row As Row In Me._rows
                y = CSng(((row.Top - 0.5) * zoom) - offsetTop)
                graphics.FillEllipse(myBrush, x, y, 2 * zoom, 2 * zoom)
            Next
            y = CSng(((Me._innerTop + Me._innerHeight - 0.5) * zoom) - offsetTop)
            For Each column As Column In Me._columns
                x = CSng(((column.Left - 0.5) * zoom) - offsetLeft)
                graphics.FillEllipse(myBrush, x, y, 2 * zoom, 2 * zoom)
            Next
            x = CSng(((Me._innerLeft + Me._innerWidth - 0.5) * zoom) - offsetLeft)
            y = CSng(((Me._innerTop + Me._innerHeight - 0.5) * zoom) - offsetTop)
            graphics.FillEllipse(myBrush, x, y, 2 * zoom, 2 * zoom)
            myBrush.Dispose()
            For Each cell As Cell In Me._cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            Me.DrawXY(graphics, offsetLeft, offsetTop, zoom)
        Else
            ' Line style: one line per column and per row gives the left and top edges and the
            ' inner grid, and DrawBorder then adds the right and bottom edges.
            For Each column As Column In Me._columns
                column.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each row As Row In Me._rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each cell As Cell In Me._cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)
            Me.DrawXY(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub
    ''' <summary>
    ''' Draws only the right and bottom edges of the graph area, from the inner left, top, width and
    ''' height, because the first column line and the first row line already give the left and top
    ''' edges.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        Dim myPen As Pen
        Dim penWidth As Single = 1 * zoom
        myPen = New Pen(Color.Black, penWidth)
        Dim x1 As Single = ((Me._innerLeft + Me._innerWidth) * zoom) - offsetLeft
        Dim x2 As Single = ((Me._innerLeft + Me._innerWidth) * zoom) - offsetLeft
        Dim y1 As Single = Me._innerTop * zoom - offsetTop
        Dim y2 As Single = ((Me._innerTop + Me._innerHeight) * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        x1 = Me._innerLeft * zoom - offsetLeft
        x2 = ((Me._innerLeft + Me._innerWidth) * zoom) - offsetLeft
        y1 = ((Me._innerTop + Me._innerHeight) * zoom) - offsetTop
        y2 = ((Me._innerTop + Me._innerHeight) * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the vertical axis at the left edge of column number column count \ 2 and the
    ''' horizontal axis at the top of row number row count \ 2, both spanning the whole graph. For
    ''' example, 10 columns 20 wide from inner left 50 put the vertical axis at 50 + 20 * 5 = 150.
    ''' The Solid style gets a pen twice as wide so the axes stand out from the one-unit grid lines.
    ''' </summary>
    Public Sub DrawXY(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        Dim myPen As Pen
        Dim penWidth As Single
        If Me._graphLineStyle = GraphingLineStyleEnumeration.Solid Then
            penWidth = 2 * zoom
        Else
            penWidth = 1 * zoom
        End If
        myPen = New Pen(Color.Black, penWidth)
        Dim xOffset As Single = Me._columnWidth * (Me._columns.Count \ 2)
        Dim yOffset As Single = Me._rowHeight * (Me._rows.Count \ 2)
        Dim x1 As Single = ((Me._innerLeft + xOffset) * zoom) - offsetLeft
        Dim x2 As Single = ((Me._innerLeft + xOffset) * zoom) - offsetLeft
        Dim y1 As Single = Me._innerTop * zoom - offsetTop
        Dim y2 As Single = ((Me._innerTop + Me._innerHeight) * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        x1 = Me._innerLeft * zoom - offsetLeft
        x2 = ((Me._innerLeft + Me._innerWidth) * zoom) - offsetLeft
        y1 = ((Me._innerTop + yOffset) * zoom) - offsetTop
        y2 = ((Me._innerTop + yOffset) * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Gives the copy new column, row and cell lists filled with clones, so adding, removing or
    ''' moving parts in one graph leaves the other unchanged. The size, position and style fields
    ''' come across through MemberwiseClone.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim myClone As XYGraph = DirectCast(Me.MemberwiseClone(), XYGraph)
        Dim clonedColumns As New TCollection(Of Column)()
        For Each column As Column In Me._columns
            clonedColumns.Add(DirectCast(column.Clone(), Column))
        Next
        myClone._columns = clonedColumns
        Dim clonedRows As New TCollection(Of Row)()
        For Each row As Row In Me._rows
            clonedRows.Add(DirectCast(row.Clone(), Row))
        Next
        myClone._rows = clonedRows
        Dim clonedCells As New TCollection(Of Cell)()
        For Each cell As Cell In Me._cells
            clonedCells.Add(DirectCast(cell.Clone(), Cell))
        Next
        myClone._cells = clonedCells
        Return myClone
    End Function
End Class
End Namespace
