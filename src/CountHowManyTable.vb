''' <summary>
''' Arranges a counted quantity as a grid of identical pictures, ten per row, through a hierarchy of
''' table, rows and cells. Build creates rows and cells from the count and image. Refresh then sizes
''' them from the picture size, and the location methods place them, with each level passing
''' positions down to its children. Sizes must be set before positions, because the table's
''' SetLocationTop and the row's SetLocationLeft step through the heights and widths Refresh stored.
''' Clone copies the whole hierarchy so the layouts of a copy and its source stay independent, while
''' the pictures themselves remain shared.
''' </summary>
Public Class CountHowManyTable
    Implements System.ICloneable

    'Private data members
    Private Rows As New MyCollections.TCollection(Of Row)
    Private _visible As Boolean = True
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer
    Private _myColor As Color

    'Properties
    Public Property Visible() As Boolean
        Get
            Visible = _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
        End Set
    End Property
    Public Property Width() As Integer
        'Width of table background
        Get
            Width = _width

        End Get
        Set(ByVal Value As Integer)
            _width = Value

        End Set
    End Property
    Public Property Height() As Integer
        'Height of table background
        Get
            Height = _height

        End Get
        Set(ByVal Value As Integer)
            _height = Value

        End Set
    End Property
    Public Property Left() As Integer
        Get
            Left = _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Top = _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property
    Public Property MyColor() As Color
        Get
            MyColor = _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    'Methods
    Public Sub Build(ByVal value As Integer, ByVal myImage As Image)
        ' A count is split into full rows of ten plus one shorter last row for any remainder. For
        ' 23, 23 Mod 10 is 3, so 23 \ 10 + 1 gives 3 rows: rows 0 and 1 get ten cells and row 2
        ' gets three. For 20, the remainder is 0, so there are two full rows and no short one. A
        ' count of 0 gives no rows at all.
        Dim row As Row = Nothing, cell As Cell = Nothing, numberOfRowsRequired As Integer, numberOfItemsInLastRow As Integer, i As Integer
        Me.Rows.Clear()
        numberOfItemsInLastRow = value Mod 10
        If numberOfItemsInLastRow = 0 Then
            numberOfRowsRequired = value \ 10
        Else
            numberOfRowsRequired = (value \ 10) + 1
        End If
        For i = 0 To numberOfRowsRequired - 1
            ' Only the final row takes the remainder size, and only when there is a remainder.
            ' Otherwise every row, including the last, is full.
            If numberOfItemsInLastRow > 0 AndAlso i = numberOfRowsRequired - 1 Then
                row = New Row(numberOfItemsInLastRow, myImage)
            Else
                row = New Row(10, myImage)
            End If
            row.Index = i
            Me.Rows.Add(row)
        Next
    End Sub

    Public Sub Refresh(ByVal imageSize As Integer)
        Dim rowHeight As Integer
        ' Each cell is the image plus 2 units, which leaves the 1-unit inset that Cell.Draw uses
        ' on every side. The table is always ten cells wide, even if every row is short, and one
        ' row height tall per row. For example, imageSize 20 with 23 items gives width 220 and
        ' height 66.
        rowHeight = imageSize + 2
        Me.Width = 10 * (imageSize + 2)
        Me.Height = Me.Rows.Count * rowHeight
        For Each row As Row In Me.Rows
            row.Height = rowHeight
            row.Width = Me.Width
            row.Refresh(imageSize)
        Next
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
        ' Every row starts at the same left, 4 units right of the given value; rows differ only in
        ' their tops.
        Dim cursor As Integer, cellLeft As Integer = 4
        Me.Left = left + cellLeft
        For Each row As Row In Me.Rows
            row.SetLocationLeft(Me.Left)
        Next
        cursor = Me.Left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Dim cursor As Integer, cellHeight As Integer
        Me.Top = top
        cursor = Me.Top
        Try
            ' Integer division by zero throws, so a table with no rows keeps cellHeight at 0 and
            ' the loop below places nothing. Otherwise Height equals the row count times the row
            ' height from Refresh, so this recovers that row height: 3 rows totalling 66 give 22,
            ' and rows start at top, top+22 and top+44. If Refresh has not run, Height is 0 and
            ' every row gets the same top.
            cellHeight = Me.Height \ Me.Rows.Count
        Catch ex As System.DivideByZeroException
            'do nothing
        End Try
        For Each row As Row In Me.Rows
            row.SetLocationTop(cursor)
            cursor += cellHeight
        Next
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        For Each row As Row In Me.Rows
            row.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        For Each row As Row In Me.Rows
            row.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' Only the cell pictures are painted here; drawKey is passed down, but cells draw the same
        ' either way, and the outline is left to DrawLines.
        For Each row As Row In Me.Rows
            row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
    End Sub

    Public Sub DrawLines(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        ' Each coordinate is scaled by zoom before the offset is subtracted, so offsets are in
        ' zoomed units, and the pen width scales with zoom as well. The four lines trace the left,
        ' right, top and bottom edges of the table's full ten-cell width, even when the last row
        ' is short.
        Dim myPen As Pen, penWidth As Single, x1 As Single, x2 As Single, y1 As Single, y2 As Single
        penWidth = 1 * zoom
        myPen = New Pen(Color.Black, penWidth)
        x1 = Me.Left * zoom - offsetLeft
        x2 = Me.Left * zoom - offsetLeft
        y1 = Me.Top * zoom - offsetTop
        y2 = (Me.Top + Me.Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        x1 = (Me.Left + Me.Width) * zoom - offsetLeft
        x2 = (Me.Left + Me.Width) * zoom - offsetLeft
        y1 = Me.Top * zoom - offsetTop
        y2 = (Me.Top + Me.Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        x1 = Me.Left * zoom - offsetLeft
        x2 = (Me.Left + Me.Width) * zoom - offsetLeft
        y1 = Me.Top * zoom - offsetTop
        y2 = Me.Top * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        x1 = Me.Left * zoom - offsetLeft
        x2 = (Me.Left + Me.Width) * zoom - offsetLeft
        y1 = (Me.Top + Me.Height) * zoom - offsetTop
        y2 = (Me.Top + Me.Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' One horizontal strip of cells, whose position is set by the table and passed on to each
    ''' cell.
    ''' </summary>
    Private Class Row
        Implements ICloneable
        'Private Data Members
        Private _index As Integer
        Private _width As Integer
        Private _left As Integer
        Private _top As Integer
        Private _height As Integer
        Private _cells As New MyCollections.TCollection(Of Cell)

        'Properties
        Public Property Index() As Integer
            Get
                Index = _index
            End Get
            Set(ByVal Value As Integer)
                _index = Value
            End Set
        End Property
        Public Property Width() As Integer
            'Width of row background
            Get
                Width = _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property
        Public Property Left() As Integer
            Get
                Left = _left
            End Get
            Set(ByVal Value As Integer)
                _left = Value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Top = _top
            End Get
            Set(ByVal Value As Integer)
                _top = Value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Height = _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property
        Public Property Cells() As MyCollections.TCollection(Of Cell)
            Get
                Cells = _cells
            End Get
            Set(ByVal Value As MyCollections.TCollection(Of Cell))
                _cells = Value
            End Set
        End Property

        'Methods
        Public Sub New(ByVal numberOfCells As Integer, ByVal selectedImage As Image)
            ' Every cell gets the same image reference. A count of zero or less leaves the row
            ' empty.
            Dim cell As Cell, i As Integer
            For i = 0 To numberOfCells - 1
                cell = New Cell()
                cell.Index = i
                cell.CellImage = selectedImage
                Me.Cells.Add(cell)
            Next
        End Sub

        Public Sub Refresh(ByVal imageSize As Integer)
            For Each cell As Cell In Me.Cells
                cell.Height = imageSize + 2
                cell.Width = imageSize + 2
                cell.Refresh()
            Next
        End Sub

        Public Sub SetLocationLeft(ByVal left As Integer)
            Dim cursor As Integer
            Me.Left = left
            ' Cells are packed left to right with no gaps, each starting where the previous cell's
            ' width ends, so Refresh must have set the widths first. With imageSize 20, cells
            ' start at left, left+22, left+44 and so on.
            cursor = left
            For Each cell As Cell In Me.Cells
                cell.SetLocationLeft(cursor)
                cursor += cell.Width
            Next
        End Sub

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

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            For Each cell As Cell In Me.Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedRow As Row, clonedCells As MyCollections.TCollection(Of Cell)
            ' The copied row gets new cell objects, so repositioning it leaves the source row
            ' alone; each cell's image is still shared.
            clonedRow = CType(MemberwiseClone, Row)
            clonedCells = New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Me.Cells
                clonedCells.Add(CType(cell.Clone, Cell))
            Next
            clonedRow.Cells = clonedCells
            Return clonedRow
        End Function
    End Class

    ''' <summary>
    ''' One picture slot, whose Left, Top, Width and Height are in unzoomed layout units and are
    ''' converted to drawing coordinates only in Draw.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        'Private Data Members
        Private _index As Integer
        Private _cellImage As Image
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer

        'Properties
        Public Property Index() As Integer
            Get
                Index = _index
            End Get
            Set(ByVal Value As Integer)
                _index = Value
            End Set
        End Property
        Public Property CellImage() As Image
            Get
                CellImage = _cellImage
            End Get
            Set(ByVal Value As Image)
                _cellImage = Value
            End Set
        End Property
        Public Property Width() As Integer
            'Width of cell within table
            Get
                Width = _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property
        Public Property Height() As Integer
            'Height of cell within table
            Get
                Height = _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property
        Public Property Left() As Integer
            Get
                Left = _left
            End Get
            Set(ByVal Value As Integer)
                _left = Value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Top = _top
            End Get
            Set(ByVal Value As Integer)
                _top = Value
            End Set
        End Property

        'Methods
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

        Public Sub Refresh()
            'No code required
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim bounds As System.Drawing.RectangleF, x1 As Single, y1 As Single, w1 As Single, h1 As Single
            ' The picture is inset 1 unit on each side of the cell before zooming. For example,
            ' Left 10, Top 5, Width 22, Height 22, zoom 2 and zero offsets give a rectangle at 22,
            ' 12 sized 40 by 40, which is the 20-unit image at double size. A cell with no image
            ' draws nothing.
            x1 = (Me.Left + 1) * zoom - offsetLeft
            y1 = (Me.Top + 1) * zoom - offsetTop
            w1 = (Me.Width - 2) * zoom
            h1 = (Me.Height - 2) * zoom
            bounds = New System.Drawing.RectangleF(x1, y1, w1, h1)
            If Not Me.CellImage Is Nothing Then
                graphics.DrawImage(Me.CellImage, bounds)
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedCell As Cell
            ' A memberwise copy is enough here because a cell holds only numbers and one image
            ' reference, which the copy shares.
            clonedCell = CType(MemberwiseClone, Cell)
            Return clonedCell
        End Function
    End Class

    'ICloneable.Clone
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedObj As CountHowManyTable, clonedRows As MyCollections.TCollection(Of Row)
        ' MemberwiseClone alone would leave both tables pointing at the same rows and cells, so
        ' moving one would move the other. Replacing the rows with cloned rows prevents this.
        clonedObj = CType(MemberwiseClone, CountHowManyTable)
        clonedRows = New MyCollections.TCollection(Of Row)
        For Each row As Row In Me.Rows
            clonedRows.Add(CType(row.Clone, Row))
        Next
        clonedObj.Rows = clonedRows
        Return clonedObj
    End Function
End Class
