' Lays a list of rectangular coordinates out as a grid of text cells, measures it, positions it
' and draws it, optionally with answer keys. The table owns rows, and each row owns cells. Each
' coordinate becomes two cells: a right-aligned label followed by "=", then a centered answer
' cell. Refresh rebuilds every row and measures heights. Positions start at zero, so
' SetLocationLeft and SetLocationTop must be called after each Refresh and before Draw. Location,
' colour and visibility calls pass down from table to rows to cells, and Clone copies all three
' levels.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports ZallaLor.MathResourceStudio5.Utilities

Namespace Coordinates
    ''' <summary>
    ''' Width, Height, Left and Top are unzoomed layout units. Draw multiplies them by the zoom
    ''' factor and then subtracts the scroll offsets.
    ''' </summary>
    Public Class RectangularCoordinatesTable
        Implements ICloneable

        ''' <summary>
        ''' Holds one horizontal strip of label/answer cell pairs. Its Height is the tallest cell in
        ''' the strip.
        ''' </summary>
        Private Class Row
            Implements ICloneable

            Public Property Index As Integer
            Public Property Width As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property Height As Integer

            Public Property Column1Width As Integer
            Public Property Column2Width As Integer
            Public Property Column3Width As Integer
            Public Property Column4Width As Integer
            Public Property Cells As New MyCollections.TCollection(Of Cell)

            ''' <summary>
            ''' endCoordinate is exclusive, so a range of 3 to 6 adds coordinates 3, 4 and 5. That
            ''' gives six cells. cellWidth is the width of one cell, which is half of one
            ''' coordinate's pair.
            ''' </summary>
            Public Sub New(coordinates As MyCollections.TCollection(Of RectangularCoordinate), startCoordinate As Integer, endCoordinate As Integer, myWidth As Integer, cellWidth As Integer)
                Width = myWidth
                Dim cell As Cell = Nothing
                For i As Integer = startCoordinate To endCoordinate - 1
                    cell = New Cell()
                    cell.Text = coordinates(i).Label & " ="
                    cell.Width = cellWidth
                    cell.Alignment = StringAlignment.Far
                    Cells.Add(cell)

                    cell = New Cell()
                    cell.Text = coordinates(i).Solution
                    cell.Width = cellWidth
                    cell.Alignment = StringAlignment.Center
                    cell.IsAnswer = True
                    Cells.Add(cell)
                Next
            End Sub

            ''' <summary>
            ''' Cells with blank text keep their previous Height, which is 0 for a new cell. A row
            ''' with only blank cells therefore ends up 0 tall.
            ''' </summary>
            Public Sub Refresh(font As Font, color As Color, keyColor As Color, task As Integer)
                Dim largestHeight As Integer
                For i As Integer = 0 To Cells.Count - 1
                    Cells(i).Refresh(font, color, keyColor, task)
                    If Cells(i).Height > largestHeight Then
                        largestHeight = Cells(i).Height
                    End If
                Next
                Height = largestHeight
            End Sub

            Public Sub ApplyKeyColorChange(keyColor As Color)
                For Each cell As Cell In Cells
                    cell.ApplyKeyColorChange(keyColor)
                Next
            End Sub

            Public Sub ApplyFontColorChange(color As Color)
                For Each cell As Cell In Cells
                    cell.ApplyFontColorChange(color)
                Next
            End Sub

            Public Sub SetAnswerLineVisibility(visible As Boolean)
                For Each cell As Cell In Cells
                    cell.SetAnswerLineVisibility(visible)
                Next
            End Sub

            ''' <summary>
            ''' Places the cells edge to edge from the given left. With 50-wide cells starting at
            ''' 10, the cells sit at 10, 60, 110, and so on.
            ''' </summary>
            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
                Dim currentLeft As Integer = left
                For Each cell In Cells
                    cell.SetLocationLeft(currentLeft)
                    currentLeft = currentLeft + cell.Width
                Next
            End Sub

            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
                For Each cell As Cell In Cells
                    cell.SetLocationTop(top)
                Next
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left = Left + leftAdjustment
                For Each cell As Cell In Cells
                    cell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top = Top + topAdjustment
                For Each cell As Cell In Cells
                    cell.AdjustLocationTop(topAdjustment)
                Next
            End Sub

            Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                For Each cell As Cell In Cells
                    cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Next
            End Sub

            ''' <summary>
            ''' Copies the cells one by one so that the clone can be moved or recoloured without
            ''' affecting this row.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim o As Row = DirectCast(MemberwiseClone(), Row)
                Dim clonedCells As New MyCollections.TCollection(Of Cell)
                For Each cell As Cell In Me.Cells
                    clonedCells.Add(DirectCast(cell.Clone(), Cell))
                Next
                o.Cells = clonedCells
                Return o
            End Function
        End Class

        ''' <summary>
        ''' One piece of text with its own alignment, position and colours. IsAnswer marks the cells
        ''' that hold a solution.
        ''' </summary>
        Private Class Cell
            Implements ICloneable

            ''' <summary>
            ''' Stores the task value passed to Refresh. Draw uses it: 0 hides answers unless a key
            ''' is requested, while any other value prints every cell normally.
            ''' </summary>
            Private m_task As Integer

            Public Property Index As Integer
            Public Property Text As String = String.Empty
            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer

            Public Property Font As Font
            Public Property Color As Color
            Public Property KeyColor As Color
            Public Property IsAnswer As Boolean
            Public Property AnswerLineVisible As Boolean

            Public Property Alignment As StringAlignment = StringAlignment.Near

            ''' <summary>
            ''' Stores the font and colours for Draw. Height comes from the text wrapped to this
            ''' cell's Width plus 4 units of padding, so Width must already be set.
            ''' </summary>
            Public Sub Refresh(font As Font, color As Color, keyColor As Color, task As Integer)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
                Me.m_task = task
                If Not Text.Trim = String.Empty Then
                    Height = Utilities.GetStringHeight(Text, Font, Width) + 4
                End If
            End Sub

            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left = Left + leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top = Top + topAdjustment
            End Sub

            Public Sub ApplyKeyColorChange(keyColor As Color)
                Me.KeyColor = keyColor
            End Sub

            Public Sub ApplyFontColorChange(color As Color)
                Me.Color = color
            End Sub

            ''' <summary>
            ''' Only answer cells take the flag, so label cells never get a line.
            ''' </summary>
            Public Sub SetAnswerLineVisibility(visible As Boolean)
                If Me.IsAnswer Then
                    Me.AnswerLineVisible = visible
                End If
            End Sub

            ''' <summary>
            ''' All pens, brushes, the scaled font and the format are created on each call and
            ''' disposed at the end.
            ''' </summary>
            Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If
                Dim brush As New SolidBrush(Color)
                Dim brushKey As New SolidBrush(KeyColor)
                ' Scales the font size by zoom, so that text grows together with the rectangle it
                ' is drawn into.
                Dim scaledFont As New Font(Font.Name, Font.Size * zoom, Font.Style)
                Dim rect As RectangleF = New RectangleF(Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)
                ' The answer line runs along the cell's bottom edge. It starts 2 units in from the
                ' left and stops 6 units short of the right.
                Dim answerLineLeft As Single = (Left + 2) * zoom - offsetLeft
                Dim answerLineRight As Single = (Left + Width - 6) * zoom - offsetLeft
                Dim staticBottomPositionTop As Single = (Top + Height) * zoom - offsetTop
                Dim staticBottomPositionBottom As Single = (Top + Height) * zoom - offsetTop
                Dim lineWidth As Single = 1 * zoom
                Dim answerLinePen As New Pen(Color.Black, lineWidth)

                ' Works on a copy so that the per-cell alignment does not change the caller's
                ' shared StringFormat.
                Dim format = CType(myStringFormat.Clone(), StringFormat)
                format.Alignment = Alignment
                format.LineAlignment = StringAlignment.Center
                ' When task is 0, an answer cell draws its underline if that is enabled. It draws
                ' its text only when drawKey is set, and then in the key colour. Label cells and
                ' every cell under any other task use the normal colour.
                If m_task = 0 Then
                    If IsAnswer Then
                        If AnswerLineVisible Then
                            graphics.DrawLine(answerLinePen, answerLineLeft, staticBottomPositionTop, answerLineRight, staticBottomPositionBottom)
                        End If
                        If drawKey Then
                            graphics.DrawString(Text, scaledFont, brushKey, rect, format)
                        End If
                    Else
                        graphics.DrawString(Text, scaledFont, brush, rect, format)
                    End If
                Else
                    graphics.DrawString(Text, scaledFont, brush, rect, format)
                End If
                brush.Dispose()
                brushKey.Dispose()
                scaledFont.Dispose()
                answerLinePen.Dispose()
                format.Dispose()
            End Sub

            ''' <summary>
            ''' The copy shares the same Font object as the original, because no new font is created
            ''' here.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return MemberwiseClone()
            End Function
        End Class

        Public Property Visible As Boolean = True
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property MyColor As Color

        ''' <summary>
        ''' Refilled from scratch by each Refresh. SetLocationTop spaces these rows using the table
        ''' Height.
        ''' </summary>
        Private Rows As New MyCollections.TCollection(Of Row)

        ''' <summary>
        ''' Rebuilds every row from the value set's coordinates and totals the table height. Earlier
        ''' positions are lost, so the caller must place the table again afterwards.
        ''' </summary>
        Public Sub Refresh(valueSet As RectangularCoordinatesValueSet, font As Font, color As Color, keyColor As Color, gridSize As Integer, task As Integer, rowSpacing As Integer)
            MyColor = color

            ' A gridSize of 0 falls back to a width of 300 units.
            If gridSize = 0 Then
                Width = 300
            Else
                Width = gridSize
            End If

            Dim row As Row = Nothing
            Dim startIndex As Integer = 0
            Dim middleIndex As Integer
            Rows.Clear()
            ' Measures a sample label-and-pair string and adds twice the font size as padding. For
            ' example, a measured width of 80 with a 10-point font gives a cellWidth of 100.
            Dim cellWidth As Integer = CInt(StringUtilities.GetBufferedStringWidth("A = (-10,-10)", font) + font.Size * 2)
            ' Despite the comment, this counts coordinates per row, and each coordinate gives two
            ' cells. With Width 300 and cellWidth 100, that is 3 coordinates, or 6 cells. It is
            ' never below 1.
            Dim numberColumns As Integer = Math.Max(1, Width \ cellWidth) 'equals number of cells per row
            ' This half of cellWidth is also the width handed to Row for each individual cell.
            ' With cellWidth 100, each cell is 50 wide.
            middleIndex = cellWidth \ 2 'used for drawing the vertical line between factor and product columns

            Dim totalCoordinates As Integer = valueSet.Coordinates.Count
            ' The row count comes from RoundToNextWholeNumber of the ratio. With 7 coordinates and
            ' 3 per row, the ratio is 2.33.
            Dim totalRows As Integer = RoundToNextWholeNumber(totalCoordinates / numberColumns)
            Dim currentHeight As Integer = 0
            For ii As Integer = 0 To totalRows - 1
                ' The last partial row is cut off at the end of the list. With 7 coordinates and 3
                ' per row, the start indexes 0 and 3 take full rows, giving 0–3 and 3–6. Start 6
                ' fails the test, since 9 > 6, so that row covers 6–7.
                If startIndex + numberColumns > totalCoordinates - 1 Then
                    row = New Row(valueSet.Coordinates, startIndex, startIndex + (totalCoordinates - startIndex), Width, middleIndex)
                Else
                    row = New Row(valueSet.Coordinates, startIndex, startIndex + numberColumns, Width, middleIndex)
                End If
                row.Refresh(font, color, keyColor, task)
                ' rowSpacing is added after every row, including the last one.
                currentHeight += row.Height + rowSpacing
                Rows.Add(row)
                startIndex += numberColumns
            Next
            Height = currentHeight
        End Sub

        Public Sub ApplyKeyColorChange(keyColor As Color)
            For Each row As Row In Rows
                row.ApplyKeyColorChange(keyColor)
            Next
        End Sub

        Public Sub ApplyFontColorChange(color As Color)
            For Each row As Row In Rows
                row.ApplyFontColorChange(color)
            Next
        End Sub

        Public Sub SetAnswerLineVisibility(visible As Boolean)
            For Each row As Row In Rows
                row.SetAnswerLineVisibility(visible)
            Next
        End Sub

        ''' <summary>
        ''' Every row starts at the same left edge, which is the given left plus the 4-unit margin.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)
            'Add left margin
            Dim marginLeft As Integer = 4
            Me.Left = left + marginLeft
            For Each row As Row In Rows
                row.SetLocationLeft(Me.Left)
            Next
        End Sub

        ''' <summary>
        ''' Rows are not stacked by their own heights. Each one is moved down by the same step,
        ''' Height \ Rows.Count. That step is the average row height including spacing. For example,
        ''' rows 20 and 30 tall with spacing 5 give Height 60 and a step of 30.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            Me.Top = top
            Dim currentTop As Integer = Me.Top
            Dim rowHeight As Integer
            Try
                ' When there are no rows, the division throws and is caught here. rowHeight stays
                ' 0, and the loop below has nothing to place.
                rowHeight = Me.Height \ Rows.Count
            Catch ex As DivideByZeroException

            End Try

            For Each row As Row In Rows
                row.SetLocationTop(currentTop)
                currentTop += rowHeight
            Next
        End Sub

        ''' <summary>
        ''' Shifts the table and everything in it by the same delta, so the relative layout built by
        ''' SetLocationLeft is kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Left = Left + leftAdjustment
            For Each row As Row In Rows
                row.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Top = Top + topAdjustment

            For Each row As Row In Rows
                row.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Offsets are in zoomed units and are subtracted after scaling. Passing 0 offsets with
        ''' zoom 1 draws at the layout positions.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)
            For Each row As Row In Rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End Sub

        ''' <summary>
        ''' Replaces the rows collection with copies of each row so that the clone's layout is
        ''' independent. Cells still share their Font objects.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim table As RectangularCoordinatesTable = DirectCast(MemberwiseClone(), RectangularCoordinatesTable)
            Dim clonedRows As New MyCollections.TCollection(Of Row)
            For Each row As Row In Me.Rows
                clonedRows.Add(DirectCast(row.Clone(), Row))
            Next
            table.Rows = clonedRows
            Return table
        End Function
    End Class
End Namespace
