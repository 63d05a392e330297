' Models a drawable grid in which the same FlexCell objects are reachable three ways: through the
' table's flat Cells list, through each FlexRow and through each FlexColumn. Build creates that
' structure, and Refresh sizes every part from one square cell size and an instruction label.
' SetLocationLeft and SetLocationTop then place columns, rows and cells, and the Adjust methods
' shift everything that is already placed by a delta. Draw paints the column lines, row lines,
' cell text, pictures and label, and finally the outer right and bottom border. The hint methods
' set each cell's Answer flag, and FlexCell.Draw uses that flag to decide whether the cell's text
' is shown.
Namespace Components
Public Class FlexTable
    Implements ICloneable

    ''' <summary>
    ''' Holds the instruction text drawn above the grid; its height is added to Height in Refresh
    ''' and pushes the grid down in SetLocationTop.
    ''' </summary>
    Private _labelInstructions As New XLabel

    Private _columns As New MyCollections.TCollection(Of FlexColumn)
    Public ReadOnly Property Columns() As MyCollections.TCollection(Of FlexColumn)
        Get
            Return _columns
        End Get
    End Property

    Private _rows As New MyCollections.TCollection(Of FlexRow)
    Public ReadOnly Property Rows() As MyCollections.TCollection(Of FlexRow)
        Get
            Return _rows
        End Get
    End Property

    ''' <summary>
    ''' Build fills this list in row-major order, and each cell's RowIndex and ColumnIndex point
    ''' back into Rows and Columns.
    ''' </summary>
    Private _cells As New MyCollections.TCollection(Of FlexCell)
    Public ReadOnly Property Cells() As MyCollections.TCollection(Of FlexCell)
        Get
            Return _cells
        End Get
    End Property

    Private _visible As Boolean = True
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal newValue As Boolean)
            _visible = newValue
        End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal newValue As Integer)
            _width = newValue
        End Set
    End Property

    ''' <summary>
    ''' Height is the full block including the label and a 2-pixel gap, while TableHeight below
    ''' covers only the grid itself.
    ''' </summary>
    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal newValue As Integer)
            _height = newValue
        End Set
    End Property

    Private _tableHeight As Integer
    Public Property TableHeight() As Integer
        Get
            Return _tableHeight
        End Get
        Set(ByVal newValue As Integer)
            _tableHeight = newValue
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal newValue As Integer)
            _left = newValue
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal newValue As Integer)
            _top = newValue
        End Set
    End Property

    Private _myColor As Color
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal newValue As Color)
            _myColor = newValue
        End Set
    End Property


    ''' <summary>
    ''' Discards any previous grid; a count of zero or less makes its loop run no times, leaving
    ''' that dimension empty.
    ''' </summary>
    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        Columns.Clear()
        Rows.Clear()
        Cells.Clear()

        For index As Integer = 0 To numberOfColumns - 1
            Dim newColumn As New FlexColumn
            Columns.Add(newColumn)
        Next

        For index As Integer = 0 To numberOfRows - 1
            Dim newRow As New FlexRow
            Rows.Add(newRow)
        Next

        ' Cells are created row by row, so each row's Cells list is indexed by column number and
        ' each column's list by row number; ApplyHints relies on Rows(r).Cells(c) meaning row r,
        ' column c.
        For rowIndex As Integer = 0 To Rows.Count - 1
            For columnIndex As Integer = 0 To Columns.Count - 1
                Dim newCell As New FlexCell
                newCell.RowIndex = rowIndex
                Rows(rowIndex).Cells.Add(newCell)
                newCell.ColumnIndex = columnIndex
                Columns(columnIndex).Cells.Add(newCell)
                Cells.Add(newCell)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Sizes are all derived from cellSize, so Refresh must run before SetLocationLeft and
    ''' SetLocationTop, which read Width, TableHeight and the label height. Example: 4 columns, 3
    ''' rows, cellSize 25 gives Width 100, TableHeight 75 and cells of 25 by 25.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer, ByVal instructions As String)
        MyColor = color
        TableHeight = Rows.Count * cellSize
        Width = Columns.Count * cellSize

        Dim cellWidth As Integer
        Try
            ' An empty grid divides by zero here; the exception is swallowed and cellWidth stays
            ' 0, so the layout simply has zero-width parts.
            cellWidth = Width \ Columns.Count
        Catch ex As System.DivideByZeroException
        End Try

        Dim cellHeight As Integer
        Try
            cellHeight = TableHeight \ Rows.Count
        Catch ex As System.DivideByZeroException
        End Try

        For Each column As FlexColumn In Columns
            column.Width = cellWidth
            ' Each column spans the full grid height and each row the full grid width, which is
            ' what their Draw lines use as length.
            column.Height = TableHeight
        Next
        For Each row As FlexRow In Rows
            row.Height = cellHeight
            row.Width = Width
        Next

        For Each cell As FlexCell In Cells
            cell.Width = cellWidth
            cell.Height = cellHeight

            cell.Refresh(font, color, keyColor)
        Next

        _labelInstructions.Text = instructions
        _labelInstructions.Font = font
        _labelInstructions.Color = color
        ' CalculateDimensions supplies the label Height used in the next line and later by
        ' SetLocationTop.
        _labelInstructions.CalculateDimensions()

        ' Example: TableHeight 75 and a label 14 high give Height 75 + 14 + 2 = 91.
        Height = TableHeight + _labelInstructions.Height + 2
    End Sub

    ''' <summary>
    ''' Skips row 0 and column 0 and reads hints in column-major order, with the row loop inside the
    ''' column loop. Example: a 3 by 3 grid reads four items: 0 for (row 1, col 1), 1 for (row 2,
    ''' col 1), 2 for (row 1, col 2) and 3 for (row 2, col 2).
    ''' </summary>
    Public Sub ApplyHints(ByVal hints As MySystem.Hints)
        Dim counter As Integer
        For ColID As Integer = 1 To Columns.Count - 1
            For RowID As Integer = 1 To Rows.Count - 1
                ' An active hint makes the cell a non-answer, so FlexCell.Draw always shows its
                ' text; otherwise the text is hidden unless the key is drawn or the cell is marked
                ' IsHint.
                If hints.Items(counter).Active = True Then
                    Rows(RowID).Cells(ColID).Answer = False
                Else
                    Rows(RowID).Cells(ColID).Answer = True
                End If
                counter += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same mapping as ApplyHints but over every cell, including row 0 and column 0, so hints must
    ''' hold at least Columns.Count × Rows.Count items.
    ''' </summary>
    Public Sub ApplyCountingHints(ByVal hints As MySystem.Hints)
        Dim counter As Integer
        For ColID As Integer = 0 To Columns.Count - 1
            For RowID As Integer = 0 To Rows.Count - 1
                If hints.Items(counter).Active = True Then
                    Rows(RowID).Cells(ColID).Answer = False
                Else
                    Rows(RowID).Cells(ColID).Answer = True
                End If
                counter += 1
            Next
        Next
    End Sub

    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each cell As FlexCell In Cells
            cell.RefreshKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Example: left 10 and cellWidth 25 with three columns give a table Left of 14 and column
    ''' lefts of 14, 39 and 64. The label is placed at the unshifted 10.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Const offset As Integer = 4
        Me.Left = left + offset

        For Each Row As FlexRow In Rows
            Row.SetLocationLeft(Me.Left)
        Next

        Dim newLeft As Integer = Me.Left
        Dim cellWidth As Integer
        Try
            cellWidth = Width \ Columns.Count
        Catch ex As System.DivideByZeroException
        End Try


        ' Columns are laid side by side from the table's left edge, each one cellWidth wide.
        For Each Column As FlexColumn In Columns
            Column.SetLocationLeft(newLeft)
            newLeft += cellWidth
        Next

        ' Must come after the column loop, because each cell copies its column's Left; the cell
        ' also centres its picture using the Width set in Refresh.
        For Each Cell As FlexCell In Cells
            Cell.SetLocationLeft(Columns(Cell.ColumnIndex).Left)
        Next

        _labelInstructions.Left = left
    End Sub

    ''' <summary>
    ''' Example: top 50 with non-blank instructions 14 high puts the label at 50 and the grid Top at
    ''' 66; with blank instructions the grid starts at 50.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Dim newTop As Integer = top
        _labelInstructions.Top = newTop
        If _labelInstructions.Text.Trim <> String.Empty Then
            newTop += _labelInstructions.Height + 2
        End If
        Me.Top = newTop

        ' Every column starts at the grid top, while rows are stacked below one another in the
        ' loop further down.
        For Each Column As FlexColumn In Columns
            Column.SetLocationTop(newTop)
        Next

        Dim cellHeight As Integer
        Try
            cellHeight = TableHeight \ Rows.Count
        Catch ex As System.DivideByZeroException
        End Try


        For Each Row As FlexRow In Rows
            Row.SetLocationTop(newTop)
            newTop += cellHeight
        Next

        ' Must follow the row loop, because each cell copies its row's Top.
        For Each Cell As FlexCell In Cells
            Cell.SetLocationTop(Rows(Cell.RowIndex).Top)
        Next
    End Sub

    ''' <summary>
    ''' Moves every placed part by the same delta without recomputing the layout, so relative
    ''' positions stay as SetLocationLeft left them.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment

        For Each Row As FlexRow In Rows
            Row.AdjustLocationLeft(leftAdjustment)
        Next

        For Each Column As FlexColumn In Columns
            Column.AdjustLocationLeft(leftAdjustment)
        Next

        For Each Cell As FlexCell In Cells
            Cell.AdjustLocationLeft(leftAdjustment)
        Next

        _labelInstructions.Left += leftAdjustment
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft; cells also move their pictures.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment

        For Each Row As FlexRow In Rows
            Row.AdjustLocationTop(topAdjustment)
        Next

        For Each Column As FlexColumn In Columns
            Column.AdjustLocationTop(topAdjustment)
        Next

        For Each Cell As FlexCell In Cells
            Cell.AdjustLocationTop(topAdjustment)
        Next

        _labelInstructions.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' Changes only the text colour of the cells and label; the key colour used for answers stays
    ''' as it was.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As Color)
        MyColor = newColor
        For Each Cell As FlexCell In Cells
            Cell.Color = newColor
        Next
        _labelInstructions.Color = newColor
    End Sub


    ''' <summary>
    ''' Model positions are scaled by zoom, then the offset is subtracted: a Left of 14 at zoom 2
    ''' with offsetLeft 8 draws at x 20. Lines are drawn before text, and the border is drawn last
    ''' so it lies on top.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        For Each Column As FlexColumn In Columns
            Column.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        For Each Row As FlexRow In Rows
            Row.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        For Each Cell As FlexCell In Cells
            Cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        ' A blank label is not drawn, which matches SetLocationTop reserving no space for it.
        If _labelInstructions.Text.Trim <> String.Empty Then
            _labelInstructions.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

        ' Columns draw only their left edges and rows only their top edges, so the right and
        ' bottom sides of the grid come from here.
        DrawBorder(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New System.ArgumentNullException("graphics")
        End If
        ' The pen width scales with zoom so lines keep their proportion; the pen is disposed at
        ' the end of the method.
        Dim thickness As Single = 1 * zoom
        Dim tableBorderPen As New Pen(Color.Black, thickness)

        'draw right side border
        Dim x1 As Single = (Left + Width) * zoom - offsetLeft
        Dim x2 As Single = (Left + Width) * zoom - offsetLeft
        Dim y1 As Single = Top * zoom - offsetTop
        Dim y2 As Single = (Top + TableHeight) * zoom - offsetTop
        graphics.DrawLine(tableBorderPen, x1, y1, x2, y2)

        'draw bottom border
        x1 = Left * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = (Top + TableHeight) * zoom - offsetTop
        y2 = (Top + TableHeight) * zoom - offsetTop
        graphics.DrawLine(tableBorderPen, x1, y1, x2, y2)

        tableBorderPen.Dispose()
    End Sub


    ''' <summary>
    ''' MemberwiseClone copies the scalar fields, then the three lists and the label are replaced so
    ''' that placing or editing the copy does not touch the original's parts.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Newtable As FlexTable = DirectCast(MemberwiseClone(), FlexTable)
        Newtable._columns = DirectCast(Columns.Clone(), MyCollections.TCollection(Of FlexColumn))
        Newtable._rows = DirectCast(Rows.Clone(), MyCollections.TCollection(Of FlexRow))
        Newtable._cells = DirectCast(Cells.Clone(), MyCollections.TCollection(Of FlexCell))
        ' Rows and columns of the copy must hold the same cell objects as its flat list.
        For Each Row As FlexRow In Newtable._rows
            Row.Cells.Clear()
        Next
        For Each Column As FlexColumn In Newtable._columns
            Column.Cells.Clear()
        Next
        ' Relinking depends on every cell's RowIndex and ColumnIndex being valid indexes into the
        ' copied lists; each row receives its cells in flat-list order.
        For Each Cell As FlexCell In Newtable._cells
            Newtable._rows(Cell.RowIndex).Cells.Add(Cell)
            Newtable._columns(Cell.ColumnIndex).Cells.Add(Cell)
        Next
        Newtable._labelInstructions = DirectCast(_labelInstructions.Clone(), XLabel)
        Return Newtable
    End Function

End Class

''' <summary>
''' Represents one grid column as a vertical line at Left spanning Height; its position and size are
''' set by FlexTable.
''' </summary>
Public Class FlexColumn
    Implements ICloneable

    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal newValue As Integer)
            _width = newValue
        End Set
    End Property


    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal newValue As Integer)
            _height = newValue
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal newValue As Integer)
            _left = newValue
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal newValue As Integer)
            _top = newValue
        End Set
    End Property

    Private _cells As New MyCollections.TCollection(Of FlexCell)
    Public ReadOnly Property Cells() As MyCollections.TCollection(Of FlexCell)
        Get
            Return _cells
        End Get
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
    ''' Draws only the column's left edge; the table's border supplies the final right edge.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New System.ArgumentNullException("graphics")
        End If
        Dim thickness As Single = 1 * zoom
        Dim tableBorderPen As New Pen(Color.Black, thickness)
        Dim x1 As Single = Left * zoom - offsetLeft
        Dim x2 As Single = Left * zoom - offsetLeft
        Dim y1 As Single = Top * zoom - offsetTop
        Dim y2 As Single = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(tableBorderPen, x1, y1, x2, y2)
        tableBorderPen.Dispose()
    End Sub

    ''' <summary>
    ''' The cells in the copy are new clones, not shared with any row, other column or flat list.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewColumn As FlexColumn = DirectCast(MemberwiseClone(), FlexColumn)
        Dim newCells As New MyCollections.TCollection(Of FlexCell)
        For Each Cell As FlexCell In Cells
            newCells.Add(DirectCast(Cell.Clone(), FlexCell))
        Next
        NewColumn._cells = newCells
        Return NewColumn
    End Function
End Class

''' <summary>
''' Represents one grid row as a horizontal line at Top spanning Width; its position and size are
''' set by FlexTable.
''' </summary>
Public Class FlexRow
    Implements ICloneable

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
        Set(ByVal newValue As Integer)
            _left = newValue
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal newValue As Integer)
            _top = newValue
        End Set
    End Property

    Private _cells As New MyCollections.TCollection(Of FlexCell)
    Public ReadOnly Property Cells() As MyCollections.TCollection(Of FlexCell)
        Get
            Return _cells
        End Get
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
    ''' Draws only the row's top edge; the table's border supplies the final bottom edge.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New System.ArgumentNullException("graphics")
        End If
        Dim thickness As Single = 1 * zoom
        Dim tableBorderPen As New Pen(Color.Black, thickness)
        Dim x1 As Single = Left * zoom - offsetLeft
        Dim x2 As Single = (Left + Width) * zoom - offsetLeft
        Dim y1 As Single = Top * zoom - offsetTop
        Dim y2 As Single = Top * zoom - offsetTop
        graphics.DrawLine(tableBorderPen, x1, y1, x2, y2)
        tableBorderPen.Dispose()
    End Sub

    ''' <summary>
    ''' As with columns, the cells in the copy are new clones that are not shared with any other
    ''' collection.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewRow As FlexRow = DirectCast(MemberwiseClone(), FlexRow)
        Dim newCells As New MyCollections.TCollection(Of FlexCell)
        For Each Cell As FlexCell In Cells
            newCells.Add(DirectCast(Cell.Clone(), FlexCell))
        Next
        NewRow._cells = newCells
        Return NewRow
    End Function
End Class

''' <summary>
''' Holds one cell's text, optional picture, colours and answer state, plus its position, which
''' FlexTable sets through the row and column it belongs to.
''' </summary>
Public Class FlexCell
    Implements ICloneable

    ''' <summary>
    ''' ColumnIndex and RowIndex are set by Build and are used by FlexTable to look up this cell's
    ''' column and row for positioning and for relinking in Clone.
    ''' </summary>
    Private _columnIndex As Integer
    Public Property ColumnIndex() As Integer
        Get
            Return _columnIndex
        End Get
        Set(ByVal newValue As Integer)
            _columnIndex = newValue
        End Set
    End Property

    Private _rowIndex As Integer
    Public Property RowIndex() As Integer
        Get
            Return _rowIndex
        End Get
        Set(ByVal newValue As Integer)
            _rowIndex = newValue
        End Set
    End Property


    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal newValue As Integer)
            _width = newValue
        End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal newValue As Integer)
            _height = newValue
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal newValue As Integer)
            _left = newValue
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal newValue As Integer)
            _top = newValue
        End Set
    End Property

    Private _text As String = String.Empty
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal newValue As String)
            _text = newValue
        End Set
    End Property

    ''' <summary>
    ''' The picture keeps its own position, separate from the cell's, so every move of the cell also
    ''' has to move the picture.
    ''' </summary>
    Private _picture As New XPicture
    Public Property Picture() As XPicture
        Get
            Return _picture
        End Get
        Set(ByVal newValue As XPicture)
            _picture = newValue
        End Set
    End Property

    Private _font As Font
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal newValue As Font)
            _font = newValue
        End Set
    End Property

    Private _color As Color
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal newValue As Color)
            _color = newValue
        End Set
    End Property

    Private _keyColor As Color
    Public Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal newValue As Color)
            _keyColor = newValue
        End Set
    End Property

    Private _alignment As StringAlignment
    Public Property Alignment() As StringAlignment
        Get
            Return _alignment
        End Get
        Set(ByVal newValue As StringAlignment)
            _alignment = newValue
        End Set
    End Property

    Private _lineAlignment As StringAlignment
    Public Property LineAlignment() As StringAlignment
        Get
            Return _lineAlignment
        End Get
        Set(ByVal newValue As StringAlignment)
            _lineAlignment = newValue
        End Set
    End Property

    Private _drawInRectangle As Boolean
    Public Property DrawInRectangle() As Boolean
        Get
            Return _drawInRectangle
        End Get
        Set(ByVal newValue As Boolean)
            _drawInRectangle = newValue
        End Set
    End Property

    Private _answer As Boolean
    ''' <summary>
    ''' Used for Fill-in-the-blank tables.  The 'blank' cells must be marked right/wrong.
    ''' </summary>
    Public Property Answer() As Boolean
        Get
            Return _answer
        End Get
        Set(ByVal value As Boolean)
            _answer = value
        End Set
    End Property

    ''' <summary>
    ''' Only matters when Answer is True and the key is not drawn; it then decides whether the text
    ''' is shown.
    ''' </summary>
    Private _isHint As Boolean
    Public Property IsHint() As Boolean
        Get
            Return _isHint
        End Get
        Set(ByVal value As Boolean)
            _isHint = value
        End Set
    End Property

    ''' <summary>
    ''' Centres the picture horizontally in the cell: Left 14, Width 25 and a picture width of 10
    ''' give 14 + 12 - 5 = 21.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        If Not (Picture.Image Is Nothing) Then
            Picture.Left = Me.Left + (Width \ 2) - (Picture.Width \ 2)
        End If
    End Sub

    ''' <summary>
    ''' Vertical counterpart of SetLocationLeft, centring the picture within the cell's Height.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        If Not (Picture.Image Is Nothing) Then
            Picture.Top = Me.Top + (Height \ 2) - (Picture.Height \ 2)
        End If
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
        If Not (Picture.Image Is Nothing) Then
            Picture.Left += leftAdjustment
        End If
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
        If Not (Picture.Image Is Nothing) Then
            Picture.Top += topAdjustment
        End If
    End Sub

    ''' <summary>
    ''' The picture takes the image's own pixel size and is not positioned here; it is centred only
    ''' when SetLocationLeft and SetLocationTop run afterwards.
    ''' </summary>
    Public Sub AddPicture(ByVal newImage As Image)
        If newImage Is Nothing Then
            Throw New System.ArgumentNullException("newImage")
        End If
        Picture.Width = newImage.Width
        Picture.Height = newImage.Height
        Picture.Image = newImage
    End Sub

    ''' <summary>
    ''' Called from FlexTable.Refresh; Font must be set this way before Draw, which reads Font.Name
    ''' and Font.Size.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.Font = font
        Me.Color = color
        Me.KeyColor = keyColor
    End Sub

    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        Me.KeyColor = keyColor
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        'draw Text
        If graphics Is Nothing Then
            Throw New System.ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New System.ArgumentNullException("stringFormat")
        End If

        Dim B As New SolidBrush(Color)
        Dim key As New SolidBrush(KeyColor)
        ' The font size scales with zoom, so size 10 at zoom 1.5 draws at 15.
        Dim fontVar As New Font(Font.Name, Font.Size * zoom, Font.Style)
        Dim myRectangleF As RectangleF = New RectangleF(Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)
        ' Works on a clone so that centring the text does not change the caller's shared
        ' StringFormat.
        Dim sf As StringFormat = CType(myStringFormat.Clone(), StringFormat)
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' Non-answers always show their text in Color. Answers show it in KeyColor when drawKey is
        ' set, in Color when the cell is a hint, and are left blank otherwise.
        If Answer Then
            If drawKey Then
                graphics.DrawString(Text, fontVar, key, myRectangleF, sf)
            Else
                If IsHint = True Then
                    graphics.DrawString(Text, fontVar, B, myRectangleF, sf)
                End If
            End If
        Else
            graphics.DrawString(Text, fontVar, B, myRectangleF, sf)
        End If

        'draw Picture
        If Not (Picture.Image Is Nothing) Then
            Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
        End If

        B.Dispose()
        key.Dispose()
        fontVar.Dispose()
        sf.Dispose()
    End Sub


    ''' <summary>
    ''' The copy keeps a reference to the same Font object, but gets its own picture so that it can
    ''' be placed independently.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewCell As FlexCell = DirectCast(MemberwiseClone(), FlexCell)
        NewCell.Picture = DirectCast(Picture.Clone(), XPicture)
        Return NewCell
    End Function

End Class
End Namespace
