' Lays out and paints a Cartesian grid of square cells with numbered axes and a set of plotted
' points, keeping lines, label cells and point positions in step. Build sizes the grid from a
' value set's axis maxima and turns each point's X and Y into a column and row index. Refresh then
' picks a cell size from gridSize, writes the axis label text and stamps the task number on every
' point. SetLocationLeft and SetLocationTop turn indices into positions, and the Adjust methods
' shift everything by a delta. Draw paints grid lines, arrowed axes, labels, then points, mapping
' each stored value v to v * zoom - offset. Calls need that order, since positions read the sizes
' Refresh computes and the indices Build assigns.
Imports System.Drawing.Drawing2D

Namespace Coordinates
''' <summary>
''' Geometry is stored unzoomed; every Draw method maps a value v to v * zoom - offset, so zooming
''' or scrolling never changes the stored positions.
''' </summary>
Public Class RectangularCoordinatesGrid
    Implements ICloneable
    ''' <summary>
    ''' One vertical grid line: Left is its x position, and Top and Height give the span it is drawn
    ''' over. Refresh sets Height, and the grid's location methods set Left and Top.
    ''' </summary>
    Private Class Column
        Implements ICloneable
        Public Sub New()
        End Sub

        Private _height As Single
        Public Property Height() As Single
            Get
                Return _height
            End Get
            Set(ByVal value As Single)
                _height = value
            End Set
        End Property

        Private _left As Single
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal value As Single)
                _left = value
            End Set
        End Property

        Private _top As Single
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal value As Single)
                _top = value
            End Set
        End Property

        Public Sub SetLocationLeft(ByVal left As Single)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Single)
            Me.Top = top
        End Sub

        ''' <summary>
        ''' Shifts by an integer delta when the whole grid moves, so the spacing between lines is
        ''' kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Draws a vertical line at Left from Top to Top + Height, each end mapped through zoom and
        ''' the offsets. For example, Left 40, Top 10, Height 200, zoom 1.5 and zero offsets give x
        ''' 60 from y 15 to 315. The pen width also scales with zoom.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean)
            If (graphics Is Nothing) Then
                Throw New ArgumentNullException("graphics")
            End If

            'create pen
            Dim lineWidth As Single = 1 * zoom
            Dim myPen As New Pen(color, lineWidth)

            If (drawArrows) Then
                'Create custom arrow caps
                Dim myPath As New GraphicsPath
                ' The two strokes from the origin form a V shape, used as the cap at both ends
                ' when drawArrows is set.
                myPath.AddLine(0, 0, -4, -6)
                myPath.AddLine(0, 0, 4, -6)
                Dim arrow As New CustomLineCap(Nothing, myPath)

                myPen.CustomStartCap = arrow
                myPen.CustomEndCap = arrow
                arrow.Dispose()
                myPath.Dispose()
            End If

            Dim x1, x2, y1, y2 As Single
            x1 = Me.Left * zoom - offsetLeft
            x2 = Me.Left * zoom - offsetLeft
            y1 = Me.Top * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop

            graphics.DrawLine(myPen, x1, y1, x2, y2)

            'dispose
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' A shallow copy is enough because every field is a Single.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' One horizontal grid line: Top is its y position, and it runs from Left across Width. The
    ''' grid gives every row the same Left.
    ''' </summary>
    Private Class Row
        Implements ICloneable
        Public Sub New()
        End Sub

        Private _width As Single
        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal value As Single)
                _width = value
            End Set
        End Property

        Private _left As Single
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal value As Single)
                _left = value
            End Set
        End Property

        Private _top As Single
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal value As Single)
                _top = value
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
        ''' Mirrors Column.Draw: x runs from Left to Left + Width at a constant y of Top, all mapped
        ''' through zoom and the offsets.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean)
            If (graphics Is Nothing) Then
                Throw New ArgumentNullException("graphics")
            End If

            'create pen
            Dim lineWidth As Single = 1 * zoom
            Dim myPen As New Pen(color, lineWidth)

            If (drawArrows) Then
                'Create custom arrow caps
                Dim myPath As New GraphicsPath
                myPath.AddLine(0, 0, -4, -6)
                myPath.AddLine(0, 0, 4, -6)
                Dim arrow As New CustomLineCap(Nothing, myPath)

                myPen.CustomStartCap = arrow
                myPen.CustomEndCap = arrow
                arrow.Dispose()
                myPath.Dispose()
            End If

            Dim x1, x2, y1, y2 As Single
            x1 = Me.Left * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = Me.Top * zoom - offsetTop
            y2 = Me.Top * zoom - offsetTop

            graphics.DrawLine(myPen, x1, y1, x2, y2)

            'dispose
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' As with Column, a shallow copy suffices since all fields are value types.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' One grid square, addressed by RowIndex and ColumnIndex. It carries an axis label's text and
    ''' the flags and alignments that place that text against its grid line.
    ''' </summary>
    Private Class Cell
        Implements ICloneable
        Public Sub New()
        End Sub

        Private _columnIndex As Integer
        Public Property ColumnIndex() As Integer
            Get
                Return _columnIndex
            End Get
            Set(ByVal value As Integer)
                _columnIndex = value
            End Set
        End Property

        Private _rowIndex As Integer
        Public Property RowIndex() As Integer
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property

        Private _width As Single
        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal value As Single)
                _width = value
            End Set
        End Property

        Private _height As Single
        Public Property Height() As Single
            Get
                Return _height
            End Get
            Set(ByVal value As Single)
                _height = value
            End Set
        End Property

        Private _left As Single
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal value As Single)
                _left = value
            End Set
        End Property

        Private _top As Single
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal value As Single)
                _top = value
            End Set
        End Property

        ''' <summary>
        ''' Starts empty, so a cell never given a label draws an empty string rather than failing.
        ''' </summary>
        Private _text As String = String.Empty
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set, normally through Refresh, before Draw, which reads its name, size and
        ''' style.
        ''' </summary>
        Private _font As Font
        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        Private _color As Color
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Private _keyColor As Color
        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
                _keyColor = value
            End Set
        End Property

        Private _alignment As StringAlignment
        Public Property Alignment() As StringAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal value As StringAlignment)
                _alignment = value
            End Set
        End Property

        Private _lineAlignment As StringAlignment
        Public Property LineAlignment() As StringAlignment
            Get
                Return _lineAlignment
            End Get
            Set(ByVal value As StringAlignment)
                _lineAlignment = value
            End Set
        End Property

        ''' <summary>
        ''' Together with IsYAxis, this chooses the horizontal placement of the text box in Draw.
        ''' The grid's Refresh clears both flags and then sets one of them on label cells.
        ''' </summary>
        Private _isXAxis As Boolean
        Public Property IsXAxis() As Boolean
            Get
                Return _isXAxis
            End Get
            Set(ByVal value As Boolean)
                _isXAxis = value
            End Set
        End Property

        Private _isYAxis As Boolean
        Public Property IsYAxis() As Boolean
            Get
                Return _isYAxis
            End Get
            Set(ByVal value As Boolean)
                _isYAxis = value
            End Set
        End Property

        ''' <summary>
        ''' Draw uses this to choose between the ordinary brush and the key brush.
        ''' </summary>
        Private _answer As Boolean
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
        ''' Styling only; the grid's Refresh passes DimGray as the color here.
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
        ''' Builds a text box two cells wide and one cell high, shifted back by adjustLeft and
        ''' adjustTop and shaped by the axis flags. It draws Text in that box with a copy of the
        ''' format that carries this cell's alignments, so the caller's StringFormat is left
        ''' unchanged.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal adjustLeft As Single, ByVal adjustTop As Single)
            If (graphics Is Nothing) Then
                Throw New ArgumentNullException("graphics")
            End If

            If (myStringFormat Is Nothing) Then
                Throw New ArgumentNullException("stringFormat")
            End If

            'get brush
            Dim myBrush As New SolidBrush(Me.Color)
            Dim myKeyBrush As New SolidBrush(Me.KeyColor)

            ' The font is rebuilt at the zoomed size so the text grows with the grid lines.
            Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

            Dim height As Single
            Dim left As Single
            If (Me.IsXAxis) Then
                ' For X-axis labels the box starts half a cell left of Left. With the grid passing
                ' adjustLeft = columnWidth / 2, it starts a full cell left, so the two-cell-wide
                ' box is centred on the cell's left grid line. For example, Left 100 and Width 20
                ' give a box from 80 to 120 around 100.
                left = (Me.Left - Me.Width / 2 - adjustLeft) * zoom - offsetLeft
            ElseIf (Me.IsYAxis) Then
                ' For Y-axis labels the box runs from one cell left of Left to one cell right.
                ' With Far alignment the text ends at the cell's right edge, which is the next
                ' column's line; for example, Left 60 and Width 20 give a box from 40 to 80.
                left = (Me.Left - Me.Width - adjustLeft) * zoom - offsetLeft
            Else
                left = (Me.Left - adjustLeft) * zoom - offsetLeft
            End If

            ' The grid passes adjustTop = rowHeight / 2 for y labels, so their one-row-high box is
            ' centred on the row's top line. X labels pass 0, so their box begins at that line and
            ' Near alignment puts the text just below it.
            Dim top As Single = (Me.Top - adjustTop) * zoom - offsetTop
            Dim width As Single = Me.Width * 2 * zoom
            height = Me.Height * zoom

            Dim rectTextF As New RectangleF(left, top, width, height)
            Dim myStringFormat2 As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
            myStringFormat2.Alignment = Me.Alignment
            myStringFormat2.LineAlignment = Me.LineAlignment

            ' When Answer is set, the text is drawn only if drawKey is set, and then with the key
            ' color; otherwise it is always drawn in Color.
            If (Me.Answer) Then
                If (drawKey) Then
                    graphics.DrawString(Me.Text, myFont, myKeyBrush, rectTextF, myStringFormat2)
                End If
            Else
                graphics.DrawString(Me.Text, myFont, myBrush, rectTextF, myStringFormat2)
            End If

            ' Every brush, font and format made in this call is disposed here, so nothing created
            ' per draw outlives it.
            myBrush.Dispose()
            myKeyBrush.Dispose()
            myFont.Dispose()
            myStringFormat2.Dispose()
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the Font reference, so the copy and the original share one Font
        ''' object.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' Side length of one grid square, computed by Refresh. After Refresh the two values are always
    ''' equal, so the squares stay square.
    ''' </summary>
    Private m_columnWidth As Single
    Private m_rowHeight As Single
    ''' <summary>
    ''' Total drawn extent: the cell size times the column count or row count.
    ''' </summary>
    Private m_innerWidth As Single
    Private m_innerHeight As Single
    ''' <summary>
    ''' Follow Left and Top through the SetLocation and Adjust methods.
    ''' </summary>
    Private m_innerLeft As Single
    Private m_innerTop As Single

    ''' <summary>
    ''' Filled by Build. Cells are stored row by row, so the cell at row r and column c sits at
    ''' index r * column count + c; Refresh relies on this when it picks the axis label cells.
    ''' </summary>
    Private m_columns As New MyCollections.TCollection(Of Column)
    Private m_rows As New MyCollections.TCollection(Of Row)
    Private m_cells As New MyCollections.TCollection(Of Cell)

    ''' <summary>
    ''' Axis maxima from the last Build. They fix the line counts and where x = 0 and y = 0 fall.
    ''' </summary>
    Private m_xAxisMaxValue, m_yAxisMaxValue As Integer
    ''' <summary>
    ''' Points from the value set. Build gives each one a Column and Row index, and the location
    ''' methods place each one at a grid line crossing.
    ''' </summary>
    Private m_coordinates As New MyCollections.TCollection(Of RectangularCoordinate)
    ''' <summary>
    ''' Task number copied onto every point by Build and Refresh. Build uses the value from the last
    ''' Refresh, or 0 before any Refresh.
    ''' </summary>
    Private m_task As Integer

    Private _visible As Boolean = True
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Private _font As Font
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property

    Private _color As Color
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Private _keyColor As Color
    Public Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal value As Color)
            _keyColor = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the structure from a value set, with 2 * max + 2 lines per axis, so a maximum of 5
    ''' gives 12 lines. No sizes or positions are set here, so Refresh and both SetLocation methods
    ''' must follow before Draw.
    ''' </summary>
    Public Sub Build(ByVal valueSet As RectangularCoordinatesValueSet)
        Dim tempCell As Cell
        Dim tempRow As Row
        Dim tempColumn As Column

        Dim numberOfColumns As Integer = valueSet.XAxisMaxValue * 2 + 2
        Dim numberOfRows As Integer = valueSet.YAxisMaxValue * 2 + 2

        ' The points themselves are not copied, so the Column, Row and Task values written below
        ' are set on the same point objects the value set holds.
        m_coordinates = valueSet.Coordinates
        m_xAxisMaxValue = valueSet.XAxisMaxValue
        m_yAxisMaxValue = valueSet.YAxisMaxValue

        'Clear old grid objects
        m_columns.Clear()
        m_rows.Clear()
        m_cells.Clear()

        'First create the columns
        Dim iColumn As Integer
        Dim iRow As Integer
        Dim i As Integer
        Dim j As Integer
        For iColumn = 0 To numberOfColumns - 1
            tempColumn = New Column
            m_columns.Add(tempColumn)
        Next

        'Then create the rows
        For iRow = 0 To numberOfRows - 1
            tempRow = New Row
            m_rows.Add(tempRow)
        Next

        'Create the cells with proper coordinates
        For i = 0 To m_rows.Count - 1
            For j = 0 To m_columns.Count - 1
                tempCell = New Cell
                tempCell.RowIndex = i
                tempCell.ColumnIndex = j

                m_cells.Add(tempCell)
            Next
        Next

        'Now determine the proper row value for the y coordinate
        Dim newMaxYMinusOldMaxY As Integer = 9 - m_yAxisMaxValue
        Dim iCoord As Integer
        For iCoord = 0 To m_coordinates.Count - 1
            'set the task of each coordinate object
            m_coordinates(iCoord).Task = m_task

            'set the column index for the coordinate
            m_coordinates(iCoord).Column = m_coordinates(iCoord).CoordinateX + m_xAxisMaxValue + 1
            ' Every case works out to Row = yMax + 1 - y, so y = 0 is the middle row (Count \ 2,
            ' the x axis) and larger y values sit higher. For example, yMax 5 gives 12 rows and an
            ' offset of 4, so y = 2 gets 12 - 12 + 4 = 4 and y = -5 gets 12 - 5 + 4 = 11. A y
            ' outside -9 to 9 matches no case and keeps whatever Row it had.
            Select Case (m_coordinates(iCoord).CoordinateY)
                Case -9
                    m_coordinates(iCoord).Row = m_rows.Count - 1 + newMaxYMinusOldMaxY
                Case -8
                    m_coordinates(iCoord).Row = m_rows.Count - 2 + newMaxYMinusOldMaxY
                Case -7
                    m_coordinates(iCoord).Row = m_rows.Count - 3 + newMaxYMinusOldMaxY
                Case -6
                    m_coordinates(iCoord).Row = m_rows.Count - 4 + newMaxYMinusOldMaxY
                Case -5
                    m_coordinates(iCoord).Row = m_rows.Count - 5 + newMaxYMinusOldMaxY
                Case -4
                    m_coordinates(iCoord).Row = m_rows.Count - 6 + newMaxYMinusOldMaxY
                Case -3
                    m_coordinates(iCoord).Row = m_rows.Count - 7 + newMaxYMinusOldMaxY
                Case -2
                    m_coordinates(iCoord).Row = m_rows.Count - 8 + newMaxYMinusOldMaxY
                Case -1
                    m_coordinates(iCoord).Row = m_rows.Count - 9 + newMaxYMinusOldMaxY
                Case 0
                    m_coordinates(iCoord).Row = m_rows.Count - 10 + newMaxYMinusOldMaxY
                Case 1
                    m_coordinates(iCoord).Row = m_rows.Count - 11 + newMaxYMinusOldMaxY
                Case 2
                    m_coordinates(iCoord).Row = m_rows.Count - 12 + newMaxYMinusOldMaxY
                Case 3
                    m_coordinates(iCoord).Row = m_rows.Count - 13 + newMaxYMinusOldMaxY
                Case 4
                    m_coordinates(iCoord).Row = m_rows.Count - 14 + newMaxYMinusOldMaxY
                Case 5
                    m_coordinates(iCoord).Row = m_rows.Count - 15 + newMaxYMinusOldMaxY
                Case 6
                    m_coordinates(iCoord).Row = m_rows.Count - 16 + newMaxYMinusOldMaxY
                Case 7
                    m_coordinates(iCoord).Row = m_rows.Count - 17 + newMaxYMinusOldMaxY
                Case 8
                    m_coordinates(iCoord).Row = m_rows.Count - 18 + newMaxYMinusOldMaxY
                Case 9
                    m_coordinates(iCoord).Row = m_rows.Count - 19 + newMaxYMinusOldMaxY
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Recomputes sizes and styling after Build: it picks a square cell size so the axis with more
    ''' lines fits gridSize, resets every cell, writes axis labels when asked, and re-stamps the
    ''' task. Positions are not updated, so SetLocationLeft and SetLocationTop must be called again
    ''' afterwards.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer)
        Me.Font = font
        Me.Color = color
        Me.KeyColor = keyColor
        m_task = task

        'get the acutal width and height
        If (m_columns.Count > m_rows.Count) Then
            Try
                m_columnWidth = gridSize \ m_columns.Count
            Catch ex As DivideByZeroException

            End Try

            m_rowHeight = m_columnWidth
        Else
            Try
                m_rowHeight = gridSize \ m_rows.Count
            Catch ex As DivideByZeroException

            End Try

            m_columnWidth = m_rowHeight
        End If

        m_innerWidth = m_columnWidth * m_columns.Count
        m_innerHeight = m_rowHeight * m_rows.Count

        'set the inner height of columns
        Dim col As Column
        ' Every column spans the full grid height, and every row below spans the full width.
        For Each col In m_columns
            col.Height = m_innerHeight
        Next

        Dim row As Row
        For Each row In m_rows
            row.Width = m_innerWidth
        Next

        Dim cell As Cell
        ' Every cell is reset to blank, non-axis text in DimGray, not the color argument. This
        ' keeps labels from an earlier call with other maxima, or with showAxes on, from
        ' lingering.
        For Each cell In m_cells
            cell.Width = m_columnWidth
            cell.Height = m_rowHeight
            cell.Refresh(font, Color.DimGray, keyColor)
            cell.Text = String.Empty
            cell.IsYAxis = False
            cell.IsXAxis = False
        Next

        If (showAxes) Then
            'show the x axis
            Dim i As Integer
            Dim j As Integer
            Dim xValue As Integer = MyMath.Utilities.ChangePositiveToNegative(m_xAxisMaxValue)
            Dim middleRowIndex As Integer = m_rows.Count \ 2
            Dim middleColumnIndex As Integer = m_columns.Count \ 2
            Dim cell2 As Cell
            ' X labels go in row yMax + 1, the x-axis row, one per column from 1. The label in
            ' column j is the starting value plus j - 1, and the value zero is skipped, so the
            ' origin gets no label.
            For j = 1 To m_columns.Count - 1
                If (xValue <> 0) Then
                    cell2 = m_cells(m_columns.Count * (m_yAxisMaxValue + 1) + j)
                    cell2.Text = CStr(xValue)
                    cell2.IsXAxis = True
                    cell2.Alignment = StringAlignment.Center
                    cell2.LineAlignment = StringAlignment.Near
                End If
                xValue = xValue + 1
            Next

            'show the y axis
            Dim yValue As Integer = MyMath.Utilities.ChangePositiveToNegative(m_yAxisMaxValue)
            ' Y labels go in column xMax, just left of the y axis. They are filled from the bottom
            ' row upward so the values rise toward the top; row 0 gets no label, and zero is
            ' skipped.
            For i = m_rows.Count - 1 To 1 Step -1
                If (yValue <> 0) Then
                    cell2 = m_cells(i * m_columns.Count + m_xAxisMaxValue)
                    cell2.Text = CStr(yValue)
                    cell2.IsYAxis = True
                    cell2.Alignment = StringAlignment.Far
                    cell2.LineAlignment = StringAlignment.Center
                End If
                yValue = yValue + 1
            Next
        End If

        Dim iCoord As Integer
        ' Re-stamping lets a Refresh with a new task change which points are key-only without
        ' another Build.
        For iCoord = 0 To m_coordinates.Count - 1
            m_coordinates(iCoord).Task = m_task
        Next

        'set rectangle height and width
        Me.Width = CInt(m_innerWidth)
        Me.Height = CInt(m_innerHeight + 10)
    End Sub

    ''' <summary>
    ''' Changes only the cells' key color. The KeyColor used for points and their labels is set
    ''' through the property or Refresh.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        Dim cell As Cell
        For Each cell In m_cells
            cell.RefreshKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Lays out x positions from left: column c sits at left + c * columnWidth, and every row
    ''' starts at left. Each cell takes its column's Left, and each point sits on its column's line.
    ''' For example, left 10 and columnWidth 20 put column 3 at 70. This needs Build and Refresh
    ''' first, and each point's Column must index an existing column.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        m_innerLeft = left

        Dim tempLeft As Single = left
        Dim columnIncrement As Single = m_columnWidth

        'set the left of the rows
        Dim row As Row
        For Each row In m_rows
            row.SetLocationLeft(tempLeft)
        Next

        'Set the left of the columns
        Dim column As Column
        For Each column In m_columns
            column.SetLocationLeft(tempLeft)
            tempLeft = tempLeft + columnIncrement
        Next

        'Set the cell left locations based on the left of the columns
        Dim cell As Cell
        For Each cell In m_cells
            cell.SetLocationLeft(m_columns(cell.ColumnIndex).Left)
        Next

        'set the left of the coordinates
        Dim iCoord As Integer
        For iCoord = 0 To m_coordinates.Count - 1
            m_coordinates(iCoord).Left = m_columns(m_coordinates(iCoord).Column).Left
        Next
    End Sub

    ''' <summary>
    ''' Same scheme vertically: row r sits at top + r * rowHeight, every column starts at top, and
    ''' cells and points take their row's Top. Each point's Row must index an existing row.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        m_innerTop = top

        Dim tempTop As Single = top
        Dim rowIncrement As Single = m_rowHeight

        'set the top of the columns
        Dim column As Column
        For Each column In m_columns
            column.SetLocationTop(tempTop)
        Next

        'Set the top of the rows
        Dim row As Row
        For Each row In m_rows
            row.SetLocationTop(tempTop)
            tempTop = tempTop + rowIncrement
        Next

        'Set the cell top locations based on the rows
        Dim cell As Cell
        For Each cell In m_cells
            cell.SetLocationTop(m_rows(cell.RowIndex).Top)
        Next

        'set the top of the coordinates
        Dim iCoord As Integer
        For iCoord = 0 To m_coordinates.Count - 1
            m_coordinates(iCoord).Top = m_rows(m_coordinates(iCoord).Row).Top
        Next
    End Sub

    ''' <summary>
    ''' Shifts every line, cell and point by the same delta rather than laying them out again from
    ''' the cell size, so the spacing set by SetLocationLeft is kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        m_innerLeft += leftAdjustment

        'set the left of the rows
        Dim row As Row
        For Each row In m_rows
            row.AdjustLocationLeft(leftAdjustment)
        Next

        'Set the left of the columns
        Dim column As Column
        For Each column In m_columns
            column.AdjustLocationLeft(leftAdjustment)
        Next

        'Set the cell left locations based on the left of the columns
        Dim cell As Cell
        For Each cell In m_cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next

        'adjust the left of the coordinates
        Dim coordinate As RectangularCoordinate
        For Each coordinate In m_coordinates
            coordinate.Left += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, shifting everything by the same delta.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        m_innerTop += topAdjustment

        'set the top of the columns
        Dim column As Column
        For Each column In m_columns
            column.AdjustLocationTop(topAdjustment)
        Next

        'Set the top of the rows
        Dim row As Row
        For Each row In m_rows
            row.AdjustLocationTop(topAdjustment)
        Next

        'Set the cell top locations
        Dim cell As Cell
        For Each cell In m_cells
            cell.AdjustLocationTop(topAdjustment)
        Next

        'adjust the top of the coordinates
        Dim coordinate As RectangularCoordinate
        For Each coordinate In m_coordinates
            coordinate.Top += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Recolours only the cell text, which a later Refresh resets to DimGray. Points use the grid's
    ''' Color instead.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
        Dim cell As Cell
        For Each cell In m_cells
            cell.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Paints in layers: gray grid lines first, black arrowed axes over them, then axis labels,
    ''' then points and their labels on top. Lines at index 0 are skipped, so no line is drawn along
    ''' the leftmost column position or the top row position.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        Dim i As Integer
        For i = 1 To m_columns.Count - 1
            m_columns(i).Draw(graphics, offsetLeft, offsetTop, zoom, Color.DarkGray, False)
        Next

        Dim j As Integer
        For j = 1 To m_rows.Count - 1
            m_rows(j).Draw(graphics, offsetLeft, offsetTop, zoom, Color.DarkGray, False)
        Next

        'draw the x and y axis
        m_columns(m_columns.Count \ 2).Draw(graphics, offsetLeft, offsetTop, zoom, Color.Black, True)
        m_rows(m_rows.Count \ 2).Draw(graphics, offsetLeft, offsetTop, zoom, Color.Black, True)

        Dim k As Integer
        For k = 0 To m_cells.Count - 1
            ' The half-cell adjustments passed here are what Cell.Draw uses to centre each label
            ' on its grid line.
            If (m_cells(k).IsYAxis) Then
                m_cells(k).Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 0, m_rowHeight / 2)
            End If

            If (m_cells(k).IsXAxis) Then
                m_cells(k).Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, m_columnWidth / 2, 0)
            End If
        Next

        'draw the coordinates as circles
        DrawCoordinates(graphics, offsetLeft, offsetTop, zoom, drawKey)
        DrawCoordinateLabels(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub

    ''' <summary>
    ''' Each point is an 8 by 8 unit circle centred on its Left and Top, so at zoom 2 it is 16
    ''' across. Task 0 points use the grid Color; any other point appears only with drawKey and uses
    ''' KeyColor. A brush is created and disposed for each point.
    ''' </summary>
    Public Sub DrawCoordinates(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
        If (graphics Is Nothing) Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim myBrush As SolidBrush = Nothing
        For Each coordinate As RectangularCoordinate In m_coordinates
            Dim left As Single = (coordinate.Left - 4) * zoom - offsetLeft
            Dim top As Single = (coordinate.Top - 4) * zoom - offsetTop
            Dim width As Single = 8 * zoom
            Dim height As Single = 8 * zoom
            Dim rect As New RectangleF(left, top, width, height)

            If (coordinate.Task = 0) Then
                myBrush = New SolidBrush(Me.Color)
                graphics.FillEllipse(myBrush, rect)
                myBrush.Dispose()
            Else
                If (drawKey) Then
                    myBrush = New SolidBrush(Me.KeyColor)
                    graphics.FillEllipse(myBrush, rect)
                    myBrush.Dispose()
                End If
            End If
        Next

        If (myBrush IsNot Nothing) Then
            myBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Writes each point's Label below and to the right of it, using the grid Font scaled by zoom
    ''' and a copy of the caller's format forced to Near alignment. The same rule as the circles,
    ''' task 0 or drawKey, decides whether a label is shown and in which color.
    ''' </summary>
    Public Sub DrawCoordinateLabels(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        If (graphics Is Nothing) Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        ' The nudge is a tenth of the scaled font's height, so it grows with zoom. For example, a
        ' height of 20 moves the label 6 right and 2 down from the point.
        Dim offset As Single = myFont.Height / 10
        Dim myStringFormat2 As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
        myStringFormat2.Alignment = StringAlignment.Near
        myStringFormat2.LineAlignment = StringAlignment.Near

        Dim myBrush As SolidBrush = Nothing
        For Each coordinate As RectangularCoordinate In m_coordinates
            Dim left As Single = coordinate.Left * zoom + offset * 3 - offsetLeft
            Dim top As Single = coordinate.Top * zoom + offset * 1 - offsetTop

            If (coordinate.Task = 0) Then
                myBrush = New SolidBrush(Me.Color)
                graphics.DrawString(coordinate.Label, myFont, myBrush, left, top, myStringFormat2)
                myBrush.Dispose()
            Else
                If (drawKey) Then
                    myBrush = New SolidBrush(Me.KeyColor)
                    graphics.DrawString(coordinate.Label, myFont, myBrush, left, top, myStringFormat2)
                    myBrush.Dispose()
                End If
            End If
        Next

        If (myBrush IsNot Nothing) Then
            myBrush.Dispose()
        End If
        myFont.Dispose()
        myStringFormat2.Dispose()
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the remaining fields as they are, so the Font reference is shared
    ''' between the two grids.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newGrid As RectangularCoordinatesGrid = DirectCast(Me.MemberwiseClone(), RectangularCoordinatesGrid)

        'These all need to be cloned or they will be the same as the original
        newGrid.m_columns = DirectCast(Me.m_columns.Clone(), MyCollections.TCollection(Of Column))
        newGrid.m_rows = DirectCast(Me.m_rows.Clone(), MyCollections.TCollection(Of Row))
        newGrid.m_cells = DirectCast(Me.m_cells.Clone(), MyCollections.TCollection(Of Cell))
        newGrid.m_coordinates = DirectCast(Me.m_coordinates.Clone(), MyCollections.TCollection(Of RectangularCoordinate))

        Return newGrid
    End Function
End Class
End Namespace
