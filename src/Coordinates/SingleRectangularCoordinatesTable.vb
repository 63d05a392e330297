' Lays out the coordinates of a value set as a wrapped table of "label = (x, y)" entries and draws
' it, with answers optionally shown only as a line. Refresh rebuilds the table by splitting the
' coordinates into Rows. Each Row turns a coordinate into a right-aligned label cell and a centred
' answer cell, and the row heights sum into Height. SetLocationLeft and SetLocationTop then push
' positions down from table to rows to cells, so they must run after each Refresh. Draw walks the
' same hierarchy, scaling each cell by zoom.
Option Strict On
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Coordinates
Public Class SingleRectangularCoordinatesTable
    Implements ICloneable

    Private Rows As New TCollection(Of Row) 'List of Rows in the table

    Public Property Visible() As Boolean = True

    Public Property Width() As Integer
    Public Property Height() As Integer
    Public Property Left() As Integer
    Public Property Top() As Integer

    Public Property MyColor() As Color
    Public Sub Refresh(ByVal valueSet As SingleRectangularCoordinatesValueSet, ByVal font As Drawing.Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal task As Integer, ByVal rowSpacing As Integer)

        MyColor = color

        ' A gridSize of zero means no width was given, so the table falls back to 300 units wide.
        If gridSize = 0 Then
            Width = 300
        Else
            Width = gridSize
        End If

        Dim currentLeft, currentTop As Integer

        Dim CurrentRow As Row = Nothing

        ' Rows are rebuilt from scratch, so any positions set earlier are lost until
        ' SetLocationLeft and SetLocationTop run again.
        Rows.Clear()

        ' One whole coordinate's width is the measured sample entry plus two font sizes of
        ' padding. For example, a sample measuring 60 in a 10-point font gives 80, and a width of
        ' 300 then fits 300 \ 80 = 3 per row. Each of a coordinate's two cells gets 40. Math.Max
        ' keeps at least one per row when an entry is wider than the table.
        Dim cellWidth As Integer = CInt(StringUtilities.GetBufferedStringWidth("A = (9,9)", font) + (font.Size * 2))
        Dim cellsPerRow As Integer = Math.Max(1, Width \ cellWidth)
        Dim cellColumnWidth As Integer = cellWidth \ 2

        Dim TotalCoordinates As Integer = valueSet.Coordinates.Count
        Dim numberOfRows As Integer = CInt(MyMath.Utilities.RoundToNextWholeNumber(CDec(TotalCoordinates / cellsPerRow)))

        For i As Integer = 0 To numberOfRows - 1
            ' When a full row would reach past the last coordinate, the row takes all that remain.
            ' With 7 coordinates and 3 per row, rows cover indices 0-2 and 3-5. At currentLeft 6
            ' the test 6 + 3 > 6 holds, so the last row ends at 7 and holds only index 6.
            If currentLeft + cellsPerRow > TotalCoordinates - 1 Then
                CurrentRow = New Row(valueSet.Coordinates, currentLeft, currentLeft + (TotalCoordinates - currentLeft), Width, cellColumnWidth)
            Else
                CurrentRow = New Row(valueSet.Coordinates, currentLeft, currentLeft + cellsPerRow, Width, cellColumnWidth)
            End If

            ' The row must be refreshed before its Height is read, because that height comes from
            ' the cells' measured text.
            CurrentRow.Refresh(font, color, keyColor, task)

            ' Only the stacked height accumulates here, since row positions come later from
            ' SetLocationTop. Spacing follows every row, including the last, and the total becomes
            ' Height.
            currentTop += CInt(CurrentRow.Height + rowSpacing)
            Rows.Add(CurrentRow)
            currentLeft += cellsPerRow

        Next

        Height = currentTop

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
    ''' Insets the table 4 units from the given edge, and every row starts at that same left.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Dim dist As Integer = 4
        Me.Left = left + dist
        For Each row As Row In Rows
            row.SetLocationLeft(Me.Left)
        Next
        Dim right As Integer = Me.Left

    End Sub
    ''' <summary>
    ''' Rows are spaced by the average pitch, Height divided by the row count, not by each row's own
    ''' height. For example, Height 90 over 3 rows places them at top, top + 30 and top + 60.
    ''' Because Height includes rowSpacing, so does the pitch.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Dim currentTop As Integer = Me.Top
        Dim rowHeight As Integer

        ' With no rows the integer division throws, and the exception is swallowed. rowHeight
        ' stays 0 and the loop has nothing to place.
        Try
            rowHeight = Height \ Rows.Count
        Catch ex As DivideByZeroException
            'If there are no rows to draw, then skip it.
        End Try

        For Each row As Row In Rows
            row.SetLocationTop(currentTop)
            currentTop += rowHeight
        Next


    End Sub
    ''' <summary>
    ''' Shifts an already placed table, its rows and their cells by a delta without recomputing the
    ''' layout.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
        For Each row As Row In Rows
            row.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
        For Each row As Row In Rows
            row.AdjustLocationTop(topAdjustment)
        Next
    End Sub
    Public Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        For Each row As Row In Rows
            row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

    End Sub

#Region "ICloneable"

    ''' <summary>
    ''' MemberwiseClone alone would share the Rows collection with the original, so each Row is
    ''' cloned, and each Row in turn clones its cells.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim tableCopy As SingleRectangularCoordinatesTable = CType(Me.MemberwiseClone, SingleRectangularCoordinatesTable)

        Dim newRows As New TCollection(Of Row)
        For Each row As Row In Rows
            newRows.Add(CType(row.Clone, Row))
        Next

        tableCopy.Rows = newRows

        Return tableCopy

    End Function

#End Region

    'Internal class that is used to track Rows
    Private Class Row
        Implements ICloneable


        Public Property Index() As Integer
        Public Property Width() As Integer
        Public Property Left() As Integer

        Public Property Top() As Integer
        Public Property Height() As Integer

        Public Property Column1Width() As Integer
        Public Property Column2Width() As Integer
        Public Property Column3Width() As Integer
        Public Property Column4Width() As Integer

        Public Property Cells() As TCollection(Of Cell) = New TCollection(Of Cell)

        ''' <summary>
        ''' Creates a label cell and then an answer cell for each coordinate from startCoordinate up
        ''' to, but not including, endCoordinate. A row for indices 3 to 6 therefore holds six
        ''' cells. Label and solution text are copied now, so later changes to the coordinates
        ''' appear only after a Refresh of the table.
        ''' </summary>
        Public Sub New(ByVal coordinates As TCollection(Of SingleRectangularCoordinate), ByVal startCoordinate As Integer, ByVal endCoordinate As Integer, ByVal myWidth As Integer, ByVal cellWidth As Integer)
            Width = myWidth

            Dim newCell As Cell = Nothing
            For i As Integer = startCoordinate To endCoordinate - 1
                'First the cell with the label for the coordindate
                newCell = New Cell
                newCell.Text = coordinates(i).Label & " ="
                newCell.Width = cellWidth
                newCell.Alignment = StringAlignment.Far
                Cells.Add(newCell)
                'then the cell with the value
                newCell = New Cell
                newCell.Text = coordinates(i).Solution
                newCell.Width = cellWidth
                newCell.Alignment = StringAlignment.Center
                newCell.IsAnswer = True
                Cells.Add(newCell)
            Next

        End Sub

        ''' <summary>
        ''' The row's Height is that of its tallest cell. Cells with blank text keep their previous
        ''' height, which is 0 for a new cell.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal task As Integer)

            Dim maxHeight As Integer

            For i As Integer = 0 To Cells.Count - 1
                Cells(i).Refresh(font, color, keyColor, task)
                If Cells(i).Height > maxHeight Then maxHeight = Cells(i).Height
            Next

            Height = maxHeight

        End Sub
        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            For Each cell As Cell In Cells
                cell.ApplyKeyColorChange(keyColor)
            Next
        End Sub
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each cell As Cell In Cells
                cell.ApplyFontColorChange(color)
            Next
        End Sub

        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            For Each cell As Cell In Cells
                cell.SetAnswerLineVisibility(visible)
            Next
        End Sub

        ''' <summary>
        ''' Cells sit side by side, each starting where the previous one's width ends. With 40-wide
        ''' cells from left 10, they begin at 10, 50, 90 and so on.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)

            Me.Left = left
            Dim currentLeft As Integer = left
            For Each cell As Cell In Cells
                cell.SetLocationLeft(currentLeft)
                currentLeft += cell.Width
            Next

        End Sub
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            For Each cell As Cell In Cells
                cell.SetLocationTop(top)
            Next
        End Sub
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            For Each tableCell As Cell In Cells
                tableCell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            For Each tableCell As Cell In Cells
                tableCell.AdjustLocationTop(topAdjustment)
            Next
        End Sub
        Public Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            For Each cell As Cell In Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End Sub
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim rowCopy As Row = CType(Me.MemberwiseClone, Row)

            Dim newCells As New TCollection(Of Cell)
            For Each tableCell As Cell In Cells
                newCells.Add(CType(tableCell.Clone, Cell))
            Next

            rowCopy.Cells = newCells

            Return rowCopy

        End Function

    End Class
    Private Class Cell
        Implements ICloneable


        ''' <summary>
        ''' Task value saved by Refresh. Draw treats 0 as the mode that can hide answers and any
        ''' other value as drawing all text plainly.
        ''' </summary>
        Private m_task As Integer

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
        ''' Height is the text's measured height when wrapped to the cell width, plus 4 units of
        ''' padding. Blank or whitespace-only text skips the measuring and keeps the current Height.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal task As Integer)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
            Me.m_task = task
            If Text.Trim <> String.Empty Then
                Height = (Utilities.GetStringHeight(Text, Me.Font, Width) + 4)
            End If

        End Sub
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
        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub
        Public Sub ApplyFontColorChange(ByVal color As Color)
            Me.Color = color
        End Sub
        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            If IsAnswer Then AnswerLineVisible = visible
        End Sub
        ''' <summary>
        ''' Stored positions are unzoomed, so each is scaled by zoom before the offset is
        ''' subtracted. Left 100 at zoom 1.5 with offsetLeft 20 draws at 130. The font is recreated
        ''' at the zoomed size.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")


            Dim textBrush As New SolidBrush(Me.Color)
            Dim keyBrush As New SolidBrush(Me.KeyColor)
            Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            Dim newstringformat As StringFormat
            Dim myPen As Pen

            Dim cellRectangle As RectangleF
            Dim cellLeft, cellTop, cellWidth, cellHeight As Single
            cellLeft = (Me.Left * zoom) - offsetLeft
            cellTop = (Me.Top * zoom) - offsetTop
            cellWidth = Me.Width * zoom
            cellHeight = Me.Height * zoom
            cellRectangle = New RectangleF(cellLeft, cellTop, cellWidth, cellHeight)


            ' The answer line runs along the cell's bottom edge, from 2 units inside the left edge
            ' to 6 units short of the right edge. It is horizontal and always black.
            Dim lineLeft As Single = (Me.Left + 2) * zoom - offsetLeft
            Dim lineRight As Single = (Me.Left + Me.Width - 6) * zoom - offsetLeft
            Dim lineTop As Single = (Me.Top + Me.Height) * zoom - offsetTop
            Dim lineBottom As Single = (Me.Top + Me.Height) * zoom - offsetTop
            Dim linePenWidth As Single = 1 * zoom

            myPen = New Pen(Color.Black, linePenWidth)

            ' The caller's format is cloned before its alignment changes, so the format shared by
            ' every cell stays untouched.
            newstringformat = CType(myStringFormat.Clone, StringFormat)
            newstringformat.Alignment = Me.Alignment
            newstringformat.LineAlignment = StringAlignment.Center
            ' In task 0, an answer cell draws its line when AnswerLineVisible is set. It draws its
            ' text in the key colour only when drawKey is set, and labels always use the text
            ' colour. Any other task draws every cell's text in the text colour, with no line.
            If m_task = 0 Then ' Normal
                If IsAnswer Then
                    If AnswerLineVisible Then
                        graphics.DrawLine(myPen, lineLeft, lineTop, lineRight, lineBottom)
                    End If
                    If drawKey Then
                        graphics.DrawString(Me.Text, myFont, keyBrush, cellRectangle, newstringformat)
                    End If
                Else
                    graphics.DrawString(Me.Text, myFont, textBrush, cellRectangle, newstringformat)
                End If
            Else
                graphics.DrawString(Me.Text, myFont, textBrush, cellRectangle, newstringformat)

            End If

            textBrush.Dispose()
            keyBrush.Dispose()
            myFont.Dispose()
            myPen.Dispose()
            newstringformat.Dispose()

        End Sub
        ''' <summary>
        ''' The Font reference is shared with the original, while the value fields are copied.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Return Me.MemberwiseClone()

        End Function

    End Class

End Class
End Namespace
