''' <summary>
''' Lays out and draws a six-row input/output table: row 0 holds the Input and Output headers, rows
''' 1 to 4 hold one input/output pair each, and row 5 spans the full width with text describing the
''' operation. Build must run first to create the rows, ApplyItems fills the text, and Refresh sets
''' font, colours and sizes. Only after Refresh should SetLocationLeft and SetLocationTop place rows
''' and cells, since they rely on the widths and heights Refresh stored. Position, size and colour
''' calls cascade from the table to each Row and from each Row to its Cell objects. Draw renders
''' cells, row top lines and the table's outer and middle lines in zoomed, offset coordinates.
''' </summary>
Public Class InputOutputTable
    Implements ICloneable
    ''' <summary>
    ''' Rows in display order; after Build the position in this collection matches each Row's Index,
    ''' which Row.Refresh checks to treat row 5 as the one-cell row.
    ''' </summary>
    Private Rows As New MyCollections.TCollection(Of Row)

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
    Private _myColor As Color
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    ''' <summary>
    ''' Clears and recreates the rows: indices 0 to 4 get two cells (left column input, right column
    ''' output) and index 5 gets one cell. Calling it again discards any text, colours and positions
    ''' set earlier.
    ''' </summary>
    Public Sub Build()
        Dim newRow As Row = Nothing
        Rows.Clear()
        For i As Integer = 0 To 5
            Select Case i
                Case 0 To 4
                    newRow = New Row(2)
                Case 5
                    newRow = New Row(1)
            End Select
            newRow.Index = i
            Rows.Add(newRow)
        Next
    End Sub

    ''' <summary>
    ''' Writes value i into row i + 1, since row 0 is the header, so rows 1 to 4 take up to four
    ''' values. Row 5 is rewritten on every pass, so it ends up describing the last value's
    ''' operation, and an operation outside the four cases keeps the previous text. For example, a
    ''' last value with Operation Multiplication and Input2 3 gives "Multiply by 3". An empty
    ''' collection leaves every cell unchanged.
    ''' </summary>
    Public Sub ApplyItems(ByVal values As MyCollections.TCollection(Of InputOutputValue))
        Dim ruleText As String = String.Empty
        For i As Integer = 0 To values.Count - 1
            ' The left cell shows Input1 and the right cell shows Output, each formatted by
            ' MyMath.Utilities.NumberToCurrentCultureFormat.
            Rows(i + 1).Cells(0).Text = MyMath.Utilities.NumberToCurrentCultureFormat(values(i).Input1)
            Rows(i + 1).Cells(1).Text = MyMath.Utilities.NumberToCurrentCultureFormat(values(i).Output)
            Select Case values(i).Operation
                Case InputOutputOperationEnumeration.Addition
                    ruleText = "Add " & values(i).Input2
                Case InputOutputOperationEnumeration.Division
                    ruleText = "Divide by " & values(i).Input2
                Case InputOutputOperationEnumeration.Multiplication
                    ruleText = "Multiply by " & values(i).Input2
                Case InputOutputOperationEnumeration.Subtraction
                    ruleText = "Subtract " & values(i).Input2
            End Select
            Rows(5).Cells(0).Text = ruleText
        Next
    End Sub

    ''' <summary>
    ''' Stores colour and width, derives a uniform row height from the font size, labels and colours
    ''' the header row, and flags answer cells. It then pushes sizes, font and colours down to every
    ''' row. tableCompletion decides whether the outputs in rows 3 and 4 are answer cells, which
    ''' Cell.Draw shows only when drawKey is set.
    ''' </summary>
    Public Sub Refresh(ByVal font As Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal tableCompletion As Boolean, ByVal tableWidth As Integer, ByVal headerColor As System.Drawing.Color)
        Dim inputHeader As String = "Input"
        Dim outputHeader As String = "Output"
        MyColor = color
        Width = tableWidth
        ' Row height is 2.4 times the font size rounded by CInt; a 12-point font gives CInt(28.8)
        ' = 29, so Height becomes 6 * 29 = 174 after Build.
        Dim rowHeight As Integer = CInt(font.Size * 2.4)
        Height = Rows.Count * rowHeight
        Rows(0).Cells(0).Text = inputHeader
        Rows(0).Cells(1).Text = outputHeader
        Rows(0).Cells(0).BackgroundColor = headerColor
        Rows(0).Cells(1).BackgroundColor = headerColor
        If tableCompletion Then
            Rows(3).Cells(1).Answer = True
            Rows(4).Cells(1).Answer = True
        Else
            Rows(3).Cells(1).Answer = False
            Rows(4).Cells(1).Answer = False
        End If
        ' Row Width and Height must be set before Row.Refresh, because it derives cell sizes from
        ' them.
        For Each r As Row In Rows
            r.Height = rowHeight
            r.Width = Width
            r.Refresh(font, color, keyColor)
        Next
    End Sub

    Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
        For Each r As Row In Rows
            r.RefreshKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Adds a fixed 4-unit margin, so SetLocationLeft(10) puts the table and every row at 14. The
    ''' right-hand cells then start at 14 + Width \ 2 inside Row.SetLocationLeft.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Dim leftMargin As Integer = 4
        Me.Left = left + leftMargin
        For Each r As Row In Rows
            r.SetLocationLeft(Me.Left)
        Next
    End Sub

    ''' <summary>
    ''' Stacks rows downward from top in steps of Height divided by the row count. With Height 174
    ''' and six rows, each row is 29 below the previous one, so rows land at top, top + 29, and so
    ''' on up to top + 145.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Dim currentTop As Integer = Me.Top
        Dim rowHeight As Integer
        ' With no rows the integer division throws; the exception is swallowed, rowHeight stays 0,
        ' and the loop below has nothing to place.
        Try
            rowHeight = Height \ Rows.Count
        Catch ex As DivideByZeroException
        End Try
        For Each r As Row In Rows
            r.SetLocationTop(currentTop)
            currentTop += rowHeight
        Next
    End Sub

    ''' <summary>
    ''' Shifts the table, rows and cells by the same amount, keeping their relative layout, unlike
    ''' SetLocationLeft, which recomputes it and adds the margin.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
        For Each r As Row In Rows
            r.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
        For Each r As Row In Rows
            r.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Changes only the ordinary text colour of every cell; key colours are left alone and are
    ''' changed through RefreshKeyColor.
    ''' </summary>
    Public Sub ApplyTextColorChange(ByVal newColor As System.Drawing.Color)
        MyColor = newColor
        For Each r As Row In Rows
            r.ApplyTextColorChange(newColor)
        Next
    End Sub

    ''' <summary>
    ''' Cells and each row's top line are drawn first, then DrawLines adds the vertical borders and
    ''' the bottom line over them.
    ''' </summary>
    Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        For Each r As Row In Rows
            r.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        DrawLines(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    ''' <summary>
    ''' Model coordinates are scaled by zoom and then shifted by the offsets, so Left 14 with zoom 2
    ''' and offsetLeft 10 lands at x = 18. The three vertical lines run only from the table top to
    ''' the top of row 5, leaving that row undivided, and the last line closes the bottom at Top +
    ''' Height.
    ''' </summary>
    Public Sub DrawLines(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        'draw lines
        Dim lineThickness As Single = 1 * zoom
        ' Pen width grows with zoom so lines keep their thickness relative to the table.
        Dim thinPen As New Pen(Color.Black, lineThickness)

        Dim x1 As Single = Left * zoom - offsetLeft
        Dim x2 As Single = Left * zoom - offsetLeft
        Dim y1 As Single = Top * zoom - offsetTop
        Dim y2 As Single = Rows(5).Top * zoom - offsetTop

        graphics.DrawLine(thinPen, x1, y1, x2, y2)

        x1 = (Left + Width \ 2) * zoom - offsetLeft
        x2 = (Left + Width \ 2) * zoom - offsetLeft
        y1 = Top * zoom - offsetTop
        y2 = Rows(5).Top * zoom - offsetTop

        graphics.DrawLine(thinPen, x1, y1, x2, y2)

        x1 = (Left + Width) * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = Top * zoom - offsetTop
        y2 = Rows(5).Top * zoom - offsetTop

        graphics.DrawLine(thinPen, x1, y1, x2, y2)

        x1 = Left * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = (Top + Height) * zoom - offsetTop
        y2 = (Top + Height) * zoom - offsetTop

        graphics.DrawLine(thinPen, x1, y1, x2, y2)

        thinPen.Dispose()
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the position, size and colour fields; the rows are then cloned one by
    ''' one, so the copy does not share Row or Cell objects with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newTable As InputOutputTable = DirectCast(MemberwiseClone(), InputOutputTable)
        Dim newRows As New MyCollections.TCollection(Of Row)
        For Each r As Row In Rows
            newRows.Add(DirectCast(r.Clone, Row))
        Next
        newTable.Rows = newRows
        Return newTable
    End Function

    ''' <summary>
    ''' One horizontal band of the table holding its cells; it lays them out side by side and draws
    ''' its own top border.
    ''' </summary>
    Private Class Row
        Implements ICloneable
        Private _index As Integer
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(value As Integer)
                _index = value
            End Set
        End Property
        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
            End Set
        End Property
        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(value As Integer)
                _left = value
            End Set
        End Property
        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(value As Integer)
                _top = value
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
        Private _cells As New MyCollections.TCollection(Of Cell)
        Public Property Cells() As MyCollections.TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As MyCollections.TCollection(Of Cell))
                _cells = value
            End Set
        End Property
        Public Sub New(ByVal numberOfCells As Integer)
            For i = 0 To numberOfCells - 1
                Dim newCell As New Cell
                newCell.Index = i
                Cells.Add(newCell)
            Next
        End Sub
        ''' <summary>
        ''' Row 5 has one cell covering the full width, and that cell is always marked as an answer,
        ''' so its text is drawn only with the key. Other rows split the width in half, so a width
        ''' of 200 gives two 100-wide cells.
        ''' </summary>
        Public Sub Refresh(ByVal font As Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
            For Each c As Cell In Cells
                c.Height = Height
                If Index = 5 Then
                    c.Width = Width
                    c.Answer = True
                    c.Refresh(font, color, keyColor)
                Else
                    c.Width = Width \ 2
                    c.Refresh(font, color, keyColor)
                End If
            Next
        End Sub
        Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
            For Each c As Cell In Cells
                c.RefreshKeyColor(keyColor)
            Next
        End Sub
        Public Sub ApplyTextColorChange(ByVal newColor As System.Drawing.Color)
            For Each c As Cell In Cells
                c.TextColor = newColor
            Next
        End Sub
        ''' <summary>
        ''' Cell 0 starts at the row's left edge and the other cell at its middle; Width must
        ''' already be set by Refresh, or both cells start at the same place.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            For Each c As Cell In Cells
                If c.Index = 0 Then
                    c.SetLocationLeft(left)
                Else
                    c.SetLocationLeft(left + Width \ 2)
                End If
            Next
        End Sub
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            For Each c As Cell In Cells
                c.SetLocationTop(top)
            Next
        End Sub
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            For Each c As Cell In Cells
                c.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            For Each c As Cell In Cells
                c.AdjustLocationTop(topAdjustment)
            Next
        End Sub
        ''' <summary>
        ''' Draws each cell, then a single line across the row's top edge; the table's DrawLines
        ''' supplies the vertical and bottom lines.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            For Each c As Cell In Cells
                c.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next

            'draw lines
            Dim lineThickness As Single = 1 * zoom
            Dim thinPen As New Pen(Color.Black, lineThickness)

            Dim x1 As Single = Left * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = Top * zoom - offsetTop
            Dim y2 As Single = Top * zoom - offsetTop

            graphics.DrawLine(thinPen, x1, y1, x2, y2)

            thinPen.Dispose()
        End Sub
        ''' <summary>
        ''' Copies the row fields and clones each cell into a new collection, so the clone's cells
        ''' are independent of the original's.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newRow As Row = DirectCast(MemberwiseClone(), Row)
            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each c As Cell In Cells
                newCells.Add(DirectCast(c.Clone, Cell))
            Next
            newRow.Cells = newCells
            Return newRow
        End Function
    End Class

    ''' <summary>
    ''' One text box in the table, holding its text, its layout in unzoomed units, its font and the
    ''' colours used for ordinary and answer text.
    ''' </summary>
    Private Class Cell
        Implements ICloneable
        Public Sub New()
        End Sub
        Private _index As Integer
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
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
        Private _text As String = String.Empty
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property
        Private _font As Drawing.Font
        Public Property Font() As Drawing.Font
            Get
                Return _font
            End Get
            Set(value As Drawing.Font)
                _font = value
            End Set
        End Property
        Private _textColor As Color = Color.Black
        Public Property TextColor() As Color
            Get
                Return _textColor
            End Get
            Set(ByVal value As Color)
                _textColor = value
            End Set
        End Property
        Private _keyColor As Color = Color.Red
        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
                _keyColor = value
            End Set
        End Property
        Private _backgroundColor As Color = Color.White
        Public Property BackgroundColor() As Color
            Get
                Return _backgroundColor
            End Get
            Set(ByVal value As Color)
                _backgroundColor = value
            End Set
        End Property
        ''' <summary>
        ''' When set, the text is treated as a key answer: it is drawn in KeyColor, and only when
        ''' Draw receives drawKey.
        ''' </summary>
        Private _answer As Boolean
        Public Property Answer() As Boolean
            Get
                Return _answer
            End Get
            Set(ByVal value As Boolean)
                _answer = value
            End Set
        End Property
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub
        ''' <summary>
        ''' Font, text colour and key colour are replaced together; Font must be set before Draw,
        ''' which reads its name, size and style.
        ''' </summary>
        Public Sub Refresh(ByVal font As Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
            Me.Font = font
            Me.TextColor = color
            Me.KeyColor = keyColor
        End Sub
        Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
            Me.KeyColor = keyColor
        End Sub
        ''' <summary>
        ''' The font is rebuilt at Size * zoom so text scales with the layout, and the cell
        ''' rectangle uses the same scale and offsets as the row lines.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
            Dim textBrush As SolidBrush = Nothing
            Dim theFont As New Drawing.Font(Font.Name, Font.Size * zoom, Font.Style)
            Dim x1 As Single = Left * zoom - offsetLeft
            Dim y1 As Single = Top * zoom - offsetTop
            Dim cellWidth As Single = Width * zoom
            Dim cellHeight As Single = Height * zoom
            Dim rect As New RectangleF(x1, y1, cellWidth, cellHeight)

            ' White is treated as no fill, so only cells given another colour, such as the header
            ' row, get a background.
            If BackgroundColor <> Color.White Then
                textBrush = New SolidBrush(BackgroundColor)
                graphics.FillRectangle(textBrush, rect)
                textBrush.Dispose()
                textBrush = Nothing
            End If

            'draw text
            Dim myStringFormat2 As StringFormat = DirectCast(myStringFormat.Clone, StringFormat)
            ' A clone of the caller's format is centred in both directions, leaving the caller's
            ' StringFormat unchanged; the clone is disposed at the end.
            myStringFormat2.Alignment = StringAlignment.Center
            myStringFormat2.LineAlignment = StringAlignment.Center
            ' Answer cells draw nothing unless drawKey is set, leaving their text hidden;
            ' textBrush then stays Nothing, which the check before Dispose handles.
            If Answer Then    'Key
                If drawKey Then
                    textBrush = New SolidBrush(KeyColor)
                    graphics.DrawString(Text, theFont, textBrush, rect, myStringFormat2)
                End If
            Else

                textBrush = New SolidBrush(TextColor)

                graphics.DrawString(Text, theFont, textBrush, rect, myStringFormat2)
            End If

            If textBrush IsNot Nothing Then textBrush.Dispose()
            If theFont IsNot Nothing Then theFont.Dispose()
            myStringFormat2.Dispose()
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies every field, so the Font object is shared with the original
        ''' rather than copied.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class
 
End Class
