''' <summary>
''' Lays out a value set as a text table and draws it: one top row holding the raw numbers joined by
''' commas, then one or two rows of label/answer cell pairs taken from the set's computed elements.
''' The calls run in order. Build creates the rows and cells. Refresh measures every cell with a
''' font, equalises the column widths and fixes each cell's size. SetLocationLeft and SetLocationTop
''' then place rows and cells, and Draw paints them, scaled by zoom and shifted by an offset. Sizes
''' and positions live in the Row and Cell objects, so placing or drawing before Refresh uses zero
''' widths and heights.
''' </summary>
Public Class MeanMedianModeTable
    Implements ICloneable

#Region "    Constructors"
    Public Sub New()

    End Sub
#End Region

#Region "    Interface"

    ''' <summary>
    ''' Ordered top to bottom; index 0 is always the raw-values row and the rest are label/answer
    ''' rows.
    ''' </summary>
    Private Rows As New MyCollections.TCollection(Of Row)

    Public Property Visible() As Boolean = True

    Public Property Width() As Integer
    Public Property Height() As Integer
    Public Property Left() As Integer
    Public Property Top() As Integer
    Public Property MyColor() As Color

    ''' <summary>
    ''' Rebuilds the rows from scratch, so calling it again discards earlier rows and their layout;
    ''' Refresh must run afterwards before placing or drawing.
    ''' </summary>
    Public Sub Build(ByVal valueSet As MeanMedianModeValueSet)
        Dim newRow As Row = Nothing

        Rows.Clear()

        'First Row
        newRow = New Row(valueSet.Values)
        Rows.Add(newRow)

        ' Elements go two per row, so each answer row has at most four cells (label, value, label,
        ' value), matching the four column widths. With 4 elements the rows take indexes 0–1 and
        ' 2–3; with 3, the second row holds only one pair; with 1 or 2, a single row holds them
        ' all.
        If valueSet.Elements.Count > 2 Then
            newRow = New Row(valueSet.Elements, 0, 2)
            Rows.Add(newRow)
            newRow = New Row(valueSet.Elements, 2, valueSet.Elements.Count)
            Rows.Add(newRow)
        Else
            newRow = New Row(valueSet.Elements, 0, valueSet.Elements.Count)
            Rows.Add(newRow)
        End If
    End Sub

    ''' <summary>
    ''' Measures each row, aligns the answer rows into shared columns, then sizes every cell and
    ''' sets the table's Width and Height. The table is as wide as the wider of the widest measured
    ''' row and the summed column widths.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        MyColor = color
        Dim column1Width As Integer
        Dim column2Width As Integer
        Dim column3Width As Integer
        Dim column4Width As Integer
        Dim totalHeight As Integer
        Dim totalWidth As Integer
        Dim size As New Size
        Dim myWidth As Integer
        Dim row As Row

        'Figure out which row is the longest
        For Each row In Rows
            ' TestWidth also stores each cell's measured width in the row's ColumnNWidth
            ' properties, which the next loops read, so it must run first.
            myWidth = row.TestWidth(font)
            If myWidth > totalWidth Then
                totalWidth = myWidth
            End If
        Next


        ' Starts at 1 so the single-cell values row does not set the width of column 1. For
        ' example, answer rows measured at 60, 50, 70, 50 and 55, 80 give columns 60, 80, 70, 50.
        For cellIndex As Integer = 1 To Rows.Count - 1

            'Get max cell widths
            If Rows(cellIndex).Column1Width > column1Width Then
                column1Width = Rows(cellIndex).Column1Width
            End If
            If Rows(cellIndex).Column2Width > column2Width Then
                column2Width = Rows(cellIndex).Column2Width
            End If
            If Rows(cellIndex).Column3Width > column3Width Then
                column3Width = Rows(cellIndex).Column3Width
            End If
            If Rows(cellIndex).Column4Width > column4Width Then
                column4Width = Rows(cellIndex).Column4Width
            End If
        Next
        ' Writing the maxima back makes the cells of every answer row line up vertically, even in
        ' a row with fewer cells.
        For cellIndex As Integer = 1 To Rows.Count - 1
            'Set the max cell widths
            Rows(cellIndex).Column1Width = column1Width
            Rows(cellIndex).Column2Width = column2Width
            Rows(cellIndex).Column3Width = column3Width
            Rows(cellIndex).Column4Width = column4Width
        Next
        ' With the columns from the example above the answer rows need 260; if the values row
        ' measured 300, totalWidth stays 300.
        If column1Width + column2Width + column3Width + column4Width > totalWidth Then
            totalWidth = column1Width + column2Width + column3Width + column4Width
        End If


        ' Row heights are summed, so the table's Height is the stack of all rows.
        For i As Integer = 0 To Rows.Count - 1
            Rows(i).Refresh(font, color, keyColor, totalWidth)
            totalHeight += Rows(i).Height
        Next

        Width = totalWidth
        Height = totalHeight

    End Sub

    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each row As Row In Rows
            row.ApplyKeyColorChange(keyColor)
        Next
    End Sub

    Public Sub ApplyFontColorChange(ByVal color As Color)
        For Each row As Row In Rows
            row.ApplyFontColorChange(color)
        Next
    End Sub

    Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each row As Row In Rows
            row.SetAnswerLineVisibility(visible)
        Next
    End Sub

    ''' <summary>
    ''' Adds a fixed 4-unit inset, then lays each row's cells out from that edge.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Dim buffer As Integer = 4
        Me.Left = left + buffer

        For Each row As Row In Rows
            row.SetLocationLeft(Me.Left)
        Next
        Dim newLeft As Integer = Me.Left

    End Sub

    ''' <summary>
    ''' Rows are stacked using the average row height rather than each row's own height; for
    ''' example, Height 60 with 3 rows puts rows at top, top+20 and top+40.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Dim newTop As Integer = Me.Top
        Dim rowHeight As Integer
        Try
            ' With no rows the division throws, rowHeight stays 0, and the loop below has nothing
            ' to place.
            rowHeight = Height \ Rows.Count
        Catch ex As DivideByZeroException

        End Try


        For Each row As Row In Rows
            row.SetLocationTop(newTop)
            newTop += rowHeight
        Next
    End Sub

    ''' <summary>
    ''' Moves by a relative amount, so it keeps the spacing set by SetLocationLeft.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        For Each row As Row In Rows
            row.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        For Each row As Row In Rows
            row.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' The offset is subtracted after zoom is applied, so it is in zoomed units; drawKey decides
    ''' whether answer text is painted.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        For Each row As Row In Rows
            row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the field values, then the row list is replaced with copies of each
    ''' row so the clone can be re-laid out without moving the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myObject As MeanMedianModeTable = DirectCast(Me.MemberwiseClone(), MeanMedianModeTable)

        Dim newRows As New MyCollections.TCollection(Of Row)
        For Each row As Row In Rows
            newRows.Add(DirectCast(row.Clone, Row))
        Next
        myObject.Rows = newRows
        Return myObject
    End Function

#End Region

#Region "    Inner Classes"
    ''' <summary>
    ''' One horizontal strip of cells; it keeps its four column widths, which the table reads and
    ''' overwrites during Refresh.
    ''' </summary>
    Private Class Row
        Implements ICloneable

#Region "    Constructors"
        ''' <summary>
        ''' Builds the values row: one cell whose text is every number joined with ", ".
        ''' </summary>
        Public Sub New(ByVal values As MyCollections.TCollection(Of Decimal))
            Dim newCell As Cell
            newCell = New Cell(values)
            Cells.Add(newCell)
        End Sub

        ''' <summary>
        ''' elementEnd is exclusive. Each element adds a plain label cell followed by an answer
        ''' cell, so elements 0–1 give four cells in that order.
        ''' </summary>
        Public Sub New(ByVal elements As MyCollections.TCollection(Of MeanMedianModeElement), ByVal elementStart As Integer, ByVal elementEnd As Integer)
            Dim newCell As Cell = Nothing
            For i As Integer = elementStart To elementEnd - 1
                newCell = New Cell
                newCell.Text = elements(i).Label
                Cells.Add(newCell)
                newCell = New Cell
                newCell.Text = elements(i).Value
                newCell.IsAnswer = True
                Cells.Add(newCell)
            Next
        End Sub
#End Region

#Region "    Interface"
        Public Property Index() As Integer
        Public Property Width() As Integer
        Public Property Left() As Integer
        Public Property Top() As Integer
        Public Property Height() As Integer
        ''' <summary>
        ''' Set first by TestWidth from the cell's own measurement, then overwritten by the table
        ''' with the column maximum.
        ''' </summary>
        Public Property Column1Width() As Integer
        Public Property Column2Width() As Integer
        Public Property Column3Width() As Integer
        Public Property Column4Width() As Integer
        Public Property Cells() As New MyCollections.TCollection(Of Cell)

        ''' <summary>
        ''' Cell i gets the width of column i+1, and the row gets the width passed in. The row's
        ''' Height comes from its last cell; cells with different wrapped heights are not compared.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal myWidth As Integer)
            Dim myHeight As Integer
            Dim cellWidth As Integer
            For i As Integer = 0 To Cells.Count - 1
                Select Case i
                    Case 0
                        cellWidth = Column1Width
                    Case 1
                        cellWidth = Column2Width
                    Case 2
                        cellWidth = Column3Width
                    Case 3
                        cellWidth = Column4Width
                End Select
                Cells(i).Refresh(font, color, keyColor, cellWidth)
                myHeight = Cells(i).Height
            Next
            Width = myWidth
            Height = myHeight
        End Sub

        ''' <summary>
        ''' Returns the row's natural width as the sum of its cells' widths, each at least 50, and
        ''' records each cell's width as a column width along the way.
        ''' </summary>
        Public Function TestWidth(ByVal font As Font) As Integer
            Dim cellWidth As Integer
            Dim totalWidth As Integer
            ' The values row goes through this branch, so only Column1Width is set for it.
            If Cells.Count = 1 Then
                Column1Width = Cells(0).TestWidth(font)
                totalWidth = Column1Width
            Else
                For i As Integer = 0 To Cells.Count - 1
                    cellWidth = Cells(i).TestWidth(font)
                    totalWidth += cellWidth
                    Select Case i
                        Case 0
                            Column1Width = cellWidth
                        Case 1
                            Column2Width = cellWidth
                        Case 2
                            Column3Width = cellWidth
                        Case 3
                            Column4Width = cellWidth
                    End Select
                Next
            End If
            Return totalWidth
        End Function

        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            For Each cell As Cell In Cells
                cell.ApplyKeyColorChange(keyColor)
            Next
        End Sub

        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            For Each cell As Cell In Cells
                cell.AnswerLineVisible = visible
            Next
        End Sub

        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each cell As Cell In Cells
                cell.ApplyFontColorChange(color)
            Next
        End Sub

        ''' <summary>
        ''' Each cell starts where the previous one ended, using the widths set in Refresh, so
        ''' Refresh must come first.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            Dim cellLeft As Integer = left
            For Each cell As Cell In Cells
                cell.SetLocationLeft(cellLeft)
                cellLeft += cell.Width
            Next
        End Sub

        ''' <summary>
        ''' Every cell in the row shares the same top edge.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            For Each cell As Cell In Cells
                cell.SetLocationTop(top)
            Next
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            For Each cell As Cell In Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            For Each cell As Cell In Cells
                cell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Only checks graphics here; each cell checks the string format itself.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            For Each cell As Cell In Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End Sub

        ''' <summary>
        ''' The cell list is replaced with per-cell copies so the cloned row does not share cells
        ''' with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim myObject As Row = DirectCast(Me.MemberwiseClone(), Row)

            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Cells
                newCells.Add(DirectCast(cell.Clone, Cell))
            Next
            myObject.Cells = newCells

            Return myObject
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds one piece of text with its own size, position, colours and font. It draws as plain
    ''' text, or as an answer with an optional underline.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

#Region " Constructors "
        Public Sub New()

        End Sub

        ''' <summary>
        ''' CStr formats each number with the current culture, so 1.5 and 2 give "1.5, 2" in a
        ''' culture that uses a dot for decimals.
        ''' </summary>
        Public Sub New(ByVal values As MyCollections.TCollection(Of Decimal))
            Dim tempStringBuilder As String = String.Empty
            For i As Integer = 0 To values.Count - 1
                tempStringBuilder &= CStr(values(i))
                If i < values.Count - 1 Then
                    tempStringBuilder += ", "
                End If
            Next
            Me.Text = tempStringBuilder
        End Sub
#End Region

#Region " Interface "
        Public Property Index() As Integer
        Public Property Text() As String = String.Empty
        Public Property Width() As Integer
        Public Property Height() As Integer
        Public Property Left() As Integer
        Public Property Top() As Integer
        Public Property Font() As Font
        Public Property Color() As Color
        Public Property KeyColor() As Color
        Public Property IsAnswer() As Boolean
        Public Property AnswerLineVisible() As Boolean
        Public Property Alignment() As StringAlignment = StringAlignment.Near

        ''' <summary>
        ''' Width is imposed from outside; height is measured by wrapping the text at that width.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal myWidth As Integer)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
            Me.Width = myWidth
            ' The extra 4 units leave room under the text for the answer underline drawn at the
            ' bottom edge.
            Me.Height = Utilities.GetStringHeight(Text, Me.Font, Me.Width) + 4
        End Sub

        ''' <summary>
        ''' Widths below 50 are raised to 50, so short answers such as "3" still get a usable space
        ''' to write in.
        ''' </summary>
        Public Function TestWidth(ByVal font As Font) As Integer
            Dim tempWidth As Integer = Utilities.GetStringWidth(Text, font)
            ' The 50-unit floor also makes an empty cell take up space in the layout.
            If tempWidth < 50 Then
                tempWidth = 50
            End If
            Return tempWidth
        End Function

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

        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        Public Sub ApplyFontColorChange(ByVal color As Color)
            Me.Color = color
        End Sub

        ''' <summary>
        ''' Answer cells always get their underline when AnswerLineVisible is set. Their text, in
        ''' the key colour, appears only when drawKey is true. Other cells are always drawn in the
        ''' font colour.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
            Dim mySolidBrush As New SolidBrush(Me.Color)
            Dim keySolidBrush As New SolidBrush(Me.KeyColor)
            ' A new font at the zoomed size is created for each draw, so the stored Font's size
            ' stays unchanged.
            Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            ' Position and size are multiplied by zoom, then the offset is subtracted; a cell at
            ' Left 100 with zoom 2 and offsetLeft 50 draws at x 150.
            Dim myRectangleF As RectangleF = New RectangleF((Me.Left * zoom) - offsetLeft, (Me.Top * zoom) - offsetTop, Me.Width * zoom, Me.Height * zoom)
            'Figure out our line
            Dim lineStartLeft As Single = ((Me.Left + 2) * zoom) - offsetLeft
            ' The underline runs from 2 units inside the left edge to 6 units short of the right
            ' edge, along the cell's bottom.
            Dim lineEndLeft As Single = ((Me.Left + Me.Width - 6) * zoom) - offsetLeft
            Dim lineStartTop As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
            Dim lineEndTop As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
            ' The line thickness scales with zoom so the underline keeps its proportion.
            Dim lineWidth As Single = 1 * zoom
            Dim myPen As Pen = New Pen(System.Drawing.Color.Black, lineWidth)
            ' Works on a copy so the caller's StringFormat is not changed by this cell's alignment
            ' settings.
            Dim tempStringFormat As StringFormat = DirectCast(myStringFormat.Clone, StringFormat)
            tempStringFormat.Alignment = Me.Alignment
            tempStringFormat.LineAlignment = StringAlignment.Center

            If Me.IsAnswer Then
                If Me.AnswerLineVisible Then
                    graphics.DrawLine(myPen, lineStartLeft, lineStartTop, lineEndLeft, lineEndTop)
                End If
                If drawKey Then
                    graphics.DrawString(Text, myFont, keySolidBrush, myRectangleF, tempStringFormat)
                End If
            Else
                graphics.DrawString(Text, myFont, mySolidBrush, myRectangleF, tempStringFormat)
            End If
            ' Every drawing object created above is disposed here; an exception thrown while
            ' drawing would skip this.
            mySolidBrush.Dispose()
            keySolidBrush.Dispose()
            myFont.Dispose()
            myPen.Dispose()
            tempStringFormat.Dispose()
        End Sub

        ''' <summary>
        ''' The copy refers to the same Font instance as the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
#End Region
    End Class

#End Region

End Class
