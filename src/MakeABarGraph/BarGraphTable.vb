' Lays out and paints a data table: a one-cell title row, a two-cell header row, and one two-cell
' row per value pair. Every cell holds text, colours and a rectangle in unzoomed units. Build
' creates the rows from a BarGraphsValueSet, Refresh then fixes sizes, fonts and header text, and
' the location methods place rows and cells. Refresh must come before SetLocationLeft and
' SetLocationTop because both read the widths and height it sets. Draw has each row paint its
' cells and bottom border, then adds the vertical grid lines, turning each coordinate into
' coordinate times zoom minus offset.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Drawing

Namespace MakeABarGraph
    Public Class BarGraphTable
        Implements System.ICloneable

        ''' <summary>
        ''' Ordered rows: position 0 is the title row, 1 the header row, and from 2 on one row per
        ''' value pair. Build replaces them all, and Clone gives each copy its own collection.
        ''' </summary>
        Private Rows As New TCollection(Of Row)()

#Region "Properties"

        Private _visible As Boolean = True
        Public Property Visible() As Boolean
            Get
                Visible = Me._visible
            End Get
            Set(ByVal Value As Boolean)
                Me._visible = Value
            End Set
        End Property

        ''' <summary>
        ''' Set by Refresh to the requested table width; rows copy it, and their cells get all or
        ''' half of it.
        ''' </summary>
        Private _width As Integer
        Public Property Width() As Integer
            Get
                Width = Me._width
            End Get
            Set(ByVal Value As Integer)
                Me._width = Value
            End Set
        End Property

        Private _height As Integer
        Public Property Height() As Integer
            Get
                Height = Me._height
            End Get
            Set(ByVal Value As Integer)
                Me._height = Value
            End Set
        End Property

        ''' <summary>
        ''' Includes the 4-unit margin that SetLocationLeft adds to the requested x.
        ''' </summary>
        Private _left As Integer
        Public Property Left() As Integer
            Get
                Left = Me._left
            End Get
            Set(ByVal Value As Integer)
                Me._left = Value
            End Set
        End Property

        Private _top As Integer
        Public Property Top() As Integer
            Get
                Top = Me._top
            End Get
            Set(ByVal Value As Integer)
                Me._top = Value
            End Set
        End Property

        ''' <summary>
        ''' Set by Refresh from the font size; every row gets this height, and Height is this times
        ''' the row count.
        ''' </summary>
        Private _rowHeight As Integer
        Public Property RowHeight() As Integer
            Get
                Return Me._rowHeight
            End Get
            Set(ByVal Value As Integer)
                Me._rowHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Last text colour passed to Refresh or ApplyTextColorChange; drawing uses each cell's own
        ''' TextColor, not this value.
        ''' </summary>
        Private _myColor As System.Drawing.Color
        Public Property MyColor() As System.Drawing.Color
            Get
                MyColor = Me._myColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me._myColor = Value
            End Set
        End Property

#End Region

#Region "Build Methods"

        ''' <summary>
        ''' Rebuilds every row from the value set, discarding the old rows. Row(1) gives the title
        ''' row one cell and Row(2) gives each other row two.
        ''' </summary>
        Public Sub Build(ByVal valueSet As BarGraphsValueSet)
            Dim tempRow As Row = Nothing
            ' Clearing first stops repeated Build calls from stacking rows, but the header text
            ' and colours set by Refresh are lost until Refresh runs again.
            Rows.Clear()

            'main header don't need defaultfont
            tempRow = New Row(1)
            ' Index 0 tells Row.Refresh to give this row's single cell the full table width.
            tempRow.Index = 0
            Rows.Add(tempRow)

            ' Header row; its two cells receive the axis titles and the header colour in Refresh.
            tempRow = New Row(2)
            tempRow.Index = 1
            Rows.Add(tempRow)

            Dim groupNumber As Integer
            ' With an empty Values collection the loop is skipped, and only the title and header
            ' rows exist.
            For groupNumber = 0 To valueSet.Values.Count - 1
                tempRow = New Row(2)
                tempRow.Cells(0).Text = valueSet.Values(groupNumber).XValue
                ' YValue is an Integer assigned to a String property, so it is stored in text
                ' form, e.g. 12 becomes "12".
                tempRow.Cells(1).Text = valueSet.Values(groupNumber).YValue

                ' Indices continue after the two fixed rows, so the first pair gets 2; only index
                ' 0 changes how a row is laid out.
                tempRow.Index = groupNumber + 2
                Rows.Add(tempRow)

            Next
        End Sub

        ''' <summary>
        ''' Applies font, colour and width to the rows made by Build, so it expects rows 0 and 1 to
        ''' exist. It also fixes Height, which SetLocationTop and DrawLines rely on.
        ''' </summary>
        Public Sub Refresh(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal tableWidth As Integer, ByVal headerColor As System.Drawing.Color, ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String)
            MyColor = color
            Me.Width = tableWidth
            ' Font.Size is a Single, so the product is rounded when stored in the Integer
            ' property: a 10-point font gives 24, a 9-point font gives 21.6, stored as 22.
            RowHeight = font.Size * 2.4
            ' Example: three value pairs make five rows, so with RowHeight 24 the table is 120
            ' high.
            Me.Height = Rows.Count * RowHeight

            'main header don't need defaultfont
            Rows(0).Cells(0).Text = graphTitle
            ' Only the header cells get a non-white background; Cell.Draw fills a rectangle only
            ' for colours other than white.
            Rows(1).Cells(0).BackgroundColor = headerColor
            ' The x-axis title goes in the left cell and the y-axis title in the right, matching
            ' the XValue and YValue columns that Build fills.
            Rows(1).Cells(0).Text = xAxisTitle
            Rows(1).Cells(1).BackgroundColor = headerColor
            Rows(1).Cells(1).Text = yAxisTitle

            For Each row As Row In Me.Rows
                row.Height = RowHeight
                row.Width = Me.Width
                ' Row.Refresh copies the row height to each cell and splits the width: whole for
                ' the title row, half for the others.
                row.Refresh(font, color)
            Next

        End Sub

        ''' <summary>
        ''' Places the table a fixed 4-unit margin right of the given x and positions every row and
        ''' cell from there. It reads row widths, so Refresh must run first, or the right-hand cells
        ''' land on the left edge.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Dim tableMargin As Integer = 4
            Me.Left = left + tableMargin
            For Each row As Row In Me.Rows
                row.SetLocationLeft(Me.Left)
            Next
            Dim cellLeft As Integer = Me.Left
        End Sub

        ''' <summary>
        ''' Stacks the rows downward from top, each one step below the last.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            Dim cellTop As Integer = Me.Top

            Dim rowAverageHeight As Integer
            Try
                ' Integer division: Height 120 over 5 rows gives 24. With no rows the division
                ' throws, the exception is swallowed and the step stays 0, and the loop then has
                ' nothing to place.
                rowAverageHeight = Me.Height \ Rows.Count
            Catch dbz As DivideByZeroException

            End Try

            For Each row As Row In Me.Rows
                row.SetLocationTop(cellTop)
                ' For a step of 24, row tops become top, top+24, top+48 and so on.
                cellTop += rowAverageHeight
            Next

        End Sub

        ''' <summary>
        ''' Shifts the table, every row and, through each row, every cell by the same amount, so
        ''' relative positions are kept rather than recomputed as in SetLocationLeft.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment

            For Each Row As row In Me.Rows
                Row.AdjustLocationLeft(leftAdjustment)
            Next

        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft: the table, rows and cells all move by
        ''' topAdjustment.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment

            For Each Row As row In Me.Rows
                Row.AdjustLocationTop(topAdjustment)
            Next

        End Sub


#End Region

#Region "On Change Methods"
        ''' <summary>
        ''' Changes only the text colour: each cell's TextColor is replaced, while fonts, sizes and
        ''' backgrounds stay as Refresh left them.
        ''' </summary>
        Public Sub ApplyTextColorChange(ByVal newColor As System.Drawing.Color)
            Me.MyColor = newColor

            For Each row As Row In Me.Rows
                row.ApplyTextColorChange(newColor)
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Rows are painted in order, each filling and writing its cells and then drawing its
        ''' bottom border. The vertical lines come last, so they lie over the cell backgrounds.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            For Each row As Row In Me.Rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            Me.DrawLines(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        ''' <summary>
        ''' Draws the left, middle and right vertical borders in black, from the top of the header
        ''' row to the bottom of the table, so the title row gets no side or centre lines.
        ''' </summary>
        Public Sub DrawLines(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            ' Pen width follows the zoom, e.g. a zoom of 2 gives a 2-pixel line.
            Dim penWidth As Single = 1 * zoom

            Dim myPen As System.Drawing.Pen
            Dim outerBorderColor As System.Drawing.Color
            outerBorderColor = System.Drawing.Color.Black
            myPen = New System.Drawing.Pen(outerBorderColor, penWidth)

            Dim lineStartPointX As Single
            Dim lineStartPointY As Single
            Dim lineEndPointX As Single
            Dim lineEndPointY As Single

            'first vertical line
            lineStartPointX = Me.Left * zoom - offsetLeft
            lineEndPointX = Me.Left * zoom - offsetLeft
            ' Starting at Rows(1).Top needs at least two rows, which Build always creates.
            lineStartPointY = Rows(1).Top * zoom - offsetTop
            ' Top plus Height from Refresh equals the bottom of the last row, since rows step by
            ' Height divided by the row count and each is RowHeight tall.
            lineEndPointY = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, lineStartPointX, lineStartPointY, lineEndPointX, lineEndPointY) 'is ON

            'middle vertical line
            lineStartPointX = (Me.Left + Me.Width \ 2) * zoom - offsetLeft
            lineEndPointX = (Me.Left + Me.Width \ 2) * zoom - offsetLeft
            lineStartPointY = Rows(1).Top * zoom - offsetTop
            lineEndPointY = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, lineStartPointX, lineStartPointY, lineEndPointX, lineEndPointY) 'is ON

            'final vertical line
            lineStartPointX = (Me.Left + Me.Width) * zoom - offsetLeft
            lineEndPointX = (Me.Left + Me.Width) * zoom - offsetLeft
            lineStartPointY = Rows(1).Top * zoom - offsetTop
            lineEndPointY = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, lineStartPointX, lineStartPointY, lineEndPointX, lineEndPointY) 'is ON


            ' The pen is created on each call and disposed here once all three lines are drawn.
            myPen.Dispose()
        End Sub

#Region "ICloneable Members"
        ''' <summary>
        ''' MemberwiseClone copies the position and size fields. The row collection is then rebuilt
        ''' from row clones, so moving or recolouring the copy leaves the original's rows and cells
        ''' untouched.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As BarGraphTable = Me.MemberwiseClone

            Dim newRows As New TCollection(Of Row)
            For Each row As Row In Me.Rows
                newRows.Add(row.Clone)
            Next
            myClone.Rows = newRows

            Return myClone
        End Function
#End Region

#Region "Row"
        ''' <summary>
        ''' One horizontal band of cells: it passes its own location and size down to its cells and
        ''' draws the line under itself.
        ''' </summary>
        Private Class Row
            Implements System.ICloneable

#Region "Properties"

            ''' <summary>
            ''' Position in the table; the value 0 marks the title row, whose cells span the full
            ''' width.
            ''' </summary>
            Private _index As Integer
            Public Property Index() As Integer
                Get
                    Index = Me._index
                End Get
                Set(ByVal Value As Integer)
                    Me._index = Value
                End Set
            End Property

            Private _width As Integer
            Public Property Width() As Integer
                Get
                    Width = Me._width
                End Get
                Set(ByVal Value As Integer)
                    Me._width = Value
                End Set
            End Property

            Private _left As Integer
            Public Property Left() As Integer
                Get
                    Left = Me._left
                End Get
                Set(ByVal Value As Integer)
                    Me._left = Value
                End Set
            End Property

            Private _top As Integer
            Public Property Top() As Integer
                Get
                    Top = Me._top
                End Get
                Set(ByVal Value As Integer)
                    Me._top = Value
                End Set
            End Property

            Private _height As Integer
            Public Property Height() As Integer
                Get
                    Return Me._height
                End Get
                Set(ByVal Value As Integer)
                    Me._height = Value
                End Set
            End Property

            ''' <summary>
            ''' Filled by the constructor; Clone replaces it with a collection of cell copies.
            ''' </summary>
            Private _cells As New ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Cell)()
            Public Property Cells() As ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Cell)
                Get
                    Return Me._cells
                End Get
                Set(ByVal value As ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Cell))
                    Me._cells = value
                End Set
            End Property

#End Region

#Region "Constructors"

            ''' <summary>
            ''' Creates numberOfCells cells. New Row(2) yields cells indexed 0 and 1.
            ''' </summary>
            Public Sub New(ByVal numberOfCells As Integer)

                Dim cellIndex As Integer
                For cellIndex = 0 To numberOfCells - 1
                    Dim newCell As New Cell
                    newCell.Index = cellIndex
                    Me.Cells.Add(newCell)
                Next

            End Sub

#End Region

#Region "Refresh Method"
            Public Sub Refresh(ByVal font As System.Drawing.Font, ByVal textColor As System.Drawing.Color)

                ' Each cell takes the row height. Title-row cells get the full width; others get
                ' half by integer division, e.g. 201 gives 100 each.
                For Each cell As Cell In Me.Cells
                    cell.Height = Me.Height
                    If Me.Index = 0 Then
                        cell.Width = Me.Width
                        cell.Refresh(font, textColor)
                    Else
                        cell.Width = Me.Width \ 2
                        cell.Refresh(font, textColor)
                    End If
                Next
            End Sub
#End Region

#Region "On Change Event"
            Public Sub ApplyTextColorChange(ByVal newColor As System.Drawing.Color)

                For Each cell As Cell In Me.Cells
                    cell.TextColor = newColor
                Next
            End Sub

#End Region

#Region "Location Methods"

            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
                For Each cell As Cell In Me.Cells
                    ' The cell with index 0 sits at the row's left; every other cell starts at the
                    ' row's midpoint, matching the two-column rows Build creates.
                    If cell.Index = 0 Then
                        cell.SetLocationLeft(left)
                    Else
                        cell.SetLocationLeft(left + Me.Width \ 2)
                    End If
                Next
            End Sub

            ''' <summary>
            ''' All cells share the row's top.
            ''' </summary>
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
                For Each cell As Cell In Me.Cells
                    cell.SetLocationTop(top)
                Next
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationTop(topAdjustment)
                Next
            End Sub
#End Region

#Region "Draw"
            ''' <summary>
            ''' Cells paint first, then a black line along the row's bottom edge, zoom-scaled like
            ''' the cell rectangles. No line is drawn along the table's top edge.
            ''' </summary>
            Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                For Each myCell As Cell In Me.Cells
                    myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Next

                Dim penWidth As Single = 1 * zoom
                Dim myPen As System.Drawing.Pen
                Dim myOuterBorderColor As System.Drawing.Color
                myOuterBorderColor = Color.Black
                myPen = New System.Drawing.Pen(myOuterBorderColor, penWidth)
                Dim lineStartPointX As Single
                Dim lineStartPointY As Single
                Dim lineEndPointX As Single
                Dim lineEndPointY As Single

                lineStartPointX = Me.Left * zoom - offsetLeft
                lineEndPointX = (Me.Left + Me.Width) * zoom - offsetLeft
                ' Both ends share the same y, giving a horizontal line at Top + Height.
                lineStartPointY = (Me.Top + Me.Height) * zoom - offsetTop
                lineEndPointY = (Me.Top + Me.Height) * zoom - offsetTop
                graphics.DrawLine(myPen, lineStartPointX, lineStartPointY, lineEndPointX, lineEndPointY) 'is ON

                myPen.Dispose()
            End Sub

#End Region

#Region "Clone"
            ''' <summary>
            ''' Each cell is cloned as well, so row copies never share cell objects.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim myClone As Row = Me.MemberwiseClone
                Dim newCells As New TCollection(Of Cell)
                For Each cell As Cell In Me.Cells
                    newCells.Add(cell.Clone)
                Next
                myClone.Cells = newCells
                Return myClone
            End Function
#End Region

        End Class

#End Region

#Region "Cell"

        ''' <summary>
        ''' A single text box with its own rectangle, font and colours; Row sets its size and
        ''' position, and Draw paints it.
        ''' </summary>
        Private Class Cell
            Implements System.ICloneable

#Region "Properties"
            Private _index As Integer
            Public Property Index() As Integer
                Get
                    Index = Me._index
                End Get
                Set(ByVal Value As Integer)
                    Me._index = Value
                End Set
            End Property

            Private _width As Integer
            Public Property Width() As Integer
                Get
                    Width = Me._width
                End Get
                Set(ByVal Value As Integer)
                    Me._width = Value
                End Set
            End Property

            Private _height As Integer
            Public Property Height() As Integer
                Get
                    Height = Me._height
                End Get
                Set(ByVal Value As Integer)
                    Me._height = Value
                End Set
            End Property

            Private _left As Integer
            Public Property Left() As Integer
                Get
                    Left = Me._left
                End Get
                Set(ByVal Value As Integer)
                    Me._left = Value
                End Set
            End Property

            Private _top As Integer
            Public Property Top() As Integer
                Get
                    Top = Me._top
                End Get
                Set(ByVal Value As Integer)
                    Me._top = Value
                End Set
            End Property

            ''' <summary>
            ''' Starts empty, so a cell that Build leaves unfilled draws no text.
            ''' </summary>
            Private _text As String = String.Empty
            Public Property Text() As String
                Get
                    Text = Me._text
                End Get
                Set(ByVal Value As String)
                    Me._text = Value
                End Set
            End Property

            ''' <summary>
            ''' Has no default; Refresh must set it before Draw, which reads its name, size and
            ''' style without a check.
            ''' </summary>
            Private _font As System.Drawing.Font
            Public Property Font() As System.Drawing.Font
                Get
                    Font = Me._font
                End Get
                Set(ByVal Value As System.Drawing.Font)
                    Me._font = Value
                End Set
            End Property

            Private _textColor As Color = Color.Black
            Public Property TextColor() As System.Drawing.Color
                Get
                    Return Me._textColor
                End Get
                Set(ByVal Value As System.Drawing.Color)
                    Me._textColor = Value
                End Set
            End Property

            ''' <summary>
            ''' White means no fill: Draw compares against white and paints only other colours.
            ''' </summary>
            Private _backgroundColor As Color = Color.White
            Public Property BackgroundColor() As System.Drawing.Color
                Get
                    Return Me._backgroundColor
                End Get
                Set(ByVal Value As System.Drawing.Color)
                    Me._backgroundColor = Value
                End Set
            End Property

            Private _answer As Boolean
            Public Property Answer() As Boolean
                Get
                    Answer = Me._answer
                End Get
                Set(ByVal Value As Boolean)
                    Me._answer = Value
                End Set
            End Property
#End Region

#Region "Location Methods"

            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

#End Region

#Region "Refresh Method"

            ''' <summary>
            ''' The font is stored by reference, so all cells refreshed in one pass hold the same
            ''' Font instance.
            ''' </summary>
            Public Sub Refresh(ByVal font As System.Drawing.Font, ByVal textColor As System.Drawing.Color)
                Me.Font = font
                Me.TextColor = textColor
            End Sub
#End Region

#Region "Draw Method"

            ''' <summary>
            ''' Builds a zoomed copy of the font and rectangle, fills the background unless it is
            ''' white, and writes the text centred both ways. The brush, zoomed font and format copy
            ''' made here are all disposed before returning.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If

                Dim myBackgroundBrush As System.Drawing.SolidBrush = Nothing
                ' Font size scales with zoom, e.g. 10 points at zoom 1.5 becomes 15.
                Dim myFont As New System.Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

                Dim myCellLeft As Single = Me.Left * zoom - offsetLeft
                Dim myCellTop As Single = Me.Top * zoom - offsetTop
                Dim myCellWidth As Single = Me.Width * zoom
                Dim myCellHeight As Single = Me.Height * zoom
                Dim myCellBox As New RectangleF(myCellLeft, myCellTop, myCellWidth, myCellHeight)
                ' ToArgb compares colour values rather than Color identity, so both the named
                ' white and an ARGB value equal to white skip the fill.
                If Me.BackgroundColor.ToArgb() <> Color.White.ToArgb() Then
                    myBackgroundBrush = New System.Drawing.SolidBrush(Me.BackgroundColor)
                    graphics.FillRectangle(myBackgroundBrush, myCellBox)
                    myBackgroundBrush.Dispose()
                End If

                Dim myStringFormatTextCentered As StringFormat
                ' The caller's StringFormat is cloned, so setting the centring here does not
                ' change it for later cells or other drawing.
                myStringFormatTextCentered = DirectCast(myStringFormat.Clone, StringFormat)
                myStringFormatTextCentered.Alignment = StringAlignment.Center 'center all cell text
                myStringFormatTextCentered.LineAlignment = StringAlignment.Center 'center all cell text (vertical)

                'DRAW TEXT
                myBackgroundBrush = New System.Drawing.SolidBrush(Me.TextColor)
                graphics.DrawString(Me.Text, myFont, myBackgroundBrush, myCellBox, myStringFormatTextCentered)
                myStringFormatTextCentered.Dispose()
                If myBackgroundBrush IsNot Nothing Then
                    myBackgroundBrush.Dispose()
                End If

                If myFont IsNot Nothing Then
                    myFont.Dispose()
                End If
            End Sub
#End Region

#Region "Clone"
            Public Function Clone() As Object Implements System.ICloneable.Clone
                ' A shallow copy: Text and colours are copied, and the Font reference is shared
                ' with the original.
                Dim myClone As Cell = Me.MemberwiseClone

                Return myClone
            End Function


#End Region

        End Class
#End Region

    End Class
End Namespace
