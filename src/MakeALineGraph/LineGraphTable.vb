' Lays out and paints a two-column table of a line graph's data: a title row, a header row holding
' the axis titles, then one row per x/y value pair. Build creates the rows from a value set.
' Refresh then sizes them from the font and table width and fills in the titles and colours.
' SetLocationLeft and SetLocationTop place the rows, and Draw paints each row's rule and cell
' text, followed by the table's vertical lines. Positions are stored unzoomed; zoom and offsets
' are applied only while painting, so the same layout can be drawn at any scale.
Option Strict On
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace MakeALineGraph
    Public Class LineGraphTable
        Implements ICloneable

        ''' <summary>
        ''' Row order is fixed: index 0 is the one-cell title row, index 1 is the two-cell header
        ''' row, and the rest are data rows. Refresh and DrawLines address rows 0 and 1 by position.
        ''' </summary>
        Private Rows As New TCollection(Of Row)
        Public Property Visible As Boolean = True
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property RowHeight As Integer
        Public Property MyColor As Color

        ''' <summary>
        ''' Clears and recreates every row, so earlier sizes and positions are lost; call Refresh
        ''' and the location setters again afterwards. Example: three values give five rows with
        ''' Index 0 to 4, each data row showing the x label and the y number as text.
        ''' </summary>
        Public Sub Build(ByVal valueSet As LineGraphsValueSet)
            Dim newRow As Row = Nothing
            Rows.Clear()
            ' The title row gets one cell; Row.Refresh gives the row with Index 0 a single
            ' full-width cell.
            newRow = New Row(1)
            newRow.Index = 0
            Rows.Add(newRow)
            newRow = New Row(2)
            newRow.Index = 1
            Rows.Add(newRow)
            For i As Integer = 0 To valueSet.Values.Count - 1
                newRow = New Row(2)
                newRow.Cells(0).Text = valueSet.Values(i).XValue
                newRow.Cells(1).Text = CType(valueSet.Values(i).YValue, String)
                newRow.Index = i + 2
                Rows.Add(newRow)
            Next
        End Sub
        ''' <summary>
        ''' RowHeight is the font size times 2.4, rounded by CInt. Example: size 10 gives 24, so
        ''' five rows give Height 120. Rows 0 and 1 must already exist, so Build has to run first or
        ''' the indexing below fails.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal tableWidth As Integer, ByVal headerColor As Color, ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String)
            MyColor = color
            Width = tableWidth
            RowHeight = CInt(font.Size * 2.4)
            Height = Me.Rows.Count * RowHeight
            Rows(0).Cells(0).Text = graphTitle
            Rows(1).Cells(0).BackgroundColor = headerColor
            Rows(1).Cells(0).Text = xAxisTitle
            Rows(1).Cells(1).BackgroundColor = headerColor
            Rows(1).Cells(1).Text = yAxisTitle
            For Each tableRow As Row In Me.Rows
                tableRow.Height = RowHeight
                ' Each row gets the full table width; Row.Refresh halves it for two-cell rows.
                tableRow.Width = Width
                tableRow.Refresh(font, color)
            Next
        End Sub
        ''' <summary>
        ''' The stored Left is the argument plus 4 pixels of padding. Rows place their second cell
        ''' using their own Width, so Refresh must run first, or both cells start at the same x.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Dim padding As Integer = 4
            Me.Left = left + padding
            For Each tableRow As Row In Me.Rows
                tableRow.SetLocationLeft(Me.Left)
            Next
        End Sub
        ''' <summary>
        ''' Height comes only from Refresh, so calling this before Refresh gives a step of 0 and
        ''' stacks every row at the same top.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            Dim currentTop As Integer = Me.Top
            Dim rowStep As Integer
            Try
                ' After Refresh this equals RowHeight. Example: Height 120 over 5 rows gives 24,
                ' so the rows start at top, top+24, top+48 and so on. With no rows the division
                ' throws, the catch leaves rowStep at 0, and the loop has nothing to place.
                rowStep = Me.Height \ Me.Rows.Count
            Catch ex As DivideByZeroException

            End Try

            For Each tableRow As Row In Me.Rows
                tableRow.SetLocationTop(currentTop)
                currentTop += rowStep
            Next
        End Sub
        ''' <summary>
        ''' Shifts by a delta with no padding, unlike SetLocationLeft; every row and cell moves by
        ''' the same amount.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            For Each tableRow As Row In Me.Rows
                tableRow.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            For Each tableRow As Row In Me.Rows
                tableRow.AdjustLocationTop(topAdjustment)
            Next
        End Sub
        Public Sub ApplyTextColorChange(ByVal newColor As Color)
            MyColor = newColor
            For Each tableRow As Row In Me.Rows
                tableRow.ApplyTextColorChange(newColor)
            Next
        End Sub
        ''' <summary>
        ''' Rows are painted before DrawLines, so the vertical lines lie on top of header cell fills
        ''' rather than being covered by them.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            For Each tableRow As Row In Me.Rows
                tableRow.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
            Me.DrawLines(graphics, offsetLeft, offsetTop, zoom)
        End Sub
        Public Sub DrawLines(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            ' Pen width scales with zoom so lines keep their proportion to the text.
            Dim penWidth As Single = 1.0F * zoom
            Dim myPen As New Pen(Color.Black, penWidth)
            Dim x1 As Single
            Dim x2 As Single
            Dim y1 As Single
            Dim y2 As Single
            ' Screen coordinate is the stored coordinate times zoom minus the offset. Example:
            ' Left 104, zoom 2, offsetLeft 50 gives x 158.
            x1 = Me.Left * zoom - offsetLeft
            x2 = Me.Left * zoom - offsetLeft
            ' Vertical lines start at the header row's top, so the title row has no dividers, and
            ' they end at the table's bottom.
            y1 = Me.Rows(1).Top * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            ' The middle line sits at Left + Width \ 2, the same x Row.SetLocationLeft gives the
            ' second cell. Example: Width 201 puts it 100 past Left.
            x1 = (Me.Left + Me.Width \ 2) * zoom - offsetLeft
            x2 = (Me.Left + Me.Width \ 2) * zoom - offsetLeft
            y1 = Me.Rows(1).Top * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            x1 = (Me.Left + Me.Width) * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = Me.Rows(1).Top * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()
        End Sub
        ''' <summary>
        ''' MemberwiseClone alone would leave both tables sharing one Rows collection. Replacing it
        ''' with cloned rows lets the copy be moved and restyled without touching the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim o As LineGraphTable = CType(Me.MemberwiseClone(), LineGraphTable)
            Dim sourceCells As TCollection(Of Row) = New TCollection(Of Row)()
            For Each formulaCell As Row In Me.Rows
                sourceCells.Add(CType(formulaCell.Clone(), Row))
            Next
            o.Rows = sourceCells
            Return o
        End Function

#Region "Cell"
        ''' <summary>
        ''' One table cell. Its coordinates are unzoomed, like the table's. Font stays Nothing until
        ''' Refresh sets it, and Draw reads Font, so Refresh must precede Draw.
        ''' </summary>
        Private Class Cell
            Implements ICloneable

            Private _answer As Boolean
            Private _index As Integer
            Private _width As Integer
            Private _height As Integer
            Private _left As Integer
            Private _top As Integer
            Private _text As String = String.Empty
            Private _font As Font
            Private _textColor As Color = Color.Black
            ''' <summary>
            ''' A white background means no fill in Draw, so new cells are transparent until a
            ''' colour is set.
            ''' </summary>
            Private _backgroundColor As Color = Color.White

            Public Property Index() As Integer
                Get
                    Return Me._index
                End Get
                Set(ByVal value As Integer)
                    Me._index = value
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
            Public Property Text() As String
                Get
                    Return Me._text
                End Get
                Set(ByVal value As String)
                    Me._text = value
                End Set
            End Property
            Public Property Font() As Font
                Get
                    Return Me._font
                End Get
                Set(ByVal value As Font)
                    Me._font = value
                End Set
            End Property
            Public Property TextColor() As Color
                Get
                    Return Me._textColor
                End Get
                Set(ByVal value As Color)
                    Me._textColor = value
                End Set
            End Property
            Public Property BackgroundColor() As Color
                Get
                    Return Me._backgroundColor
                End Get
                Set(ByVal value As Color)
                    Me._backgroundColor = value
                End Set
            End Property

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
            Public Sub Refresh(ByVal font As Font, ByVal textColor As Color)
                Me.Font = font
                Me.TextColor = textColor
            End Sub
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                Else
                    Dim bgBrush As SolidBrush = Nothing
                    ' A temporary font scaled by zoom, disposed at the end of the method, so text
                    ' grows with the lines.
                    Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                    Dim myRect As New RectangleF(CSng(Me.Left * zoom - offsetLeft), CSng(Me.Top * zoom - offsetTop), CSng(Me.Width * zoom), CSng(Me.Height * zoom))
                    ' The ARGB values are compared because Color equality also compares whether a
                    ' colour is named. A white built from ARGB values would not equal Color.White
                    ' with =.
                    If Me.BackgroundColor.ToArgb() <> Color.White.ToArgb() Then
                        bgBrush = New SolidBrush(Me.BackgroundColor)
                        graphics.FillRectangle(bgBrush, myRect)
                        bgBrush.Dispose()
                    End If
                    ' The caller's format is cloned so that setting centred alignment here does
                    ' not change it for other drawing.
                    Dim format As StringFormat = CType(myStringFormat.Clone(), StringFormat)
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Center
                    bgBrush = New SolidBrush(Me.TextColor)
                    graphics.DrawString(Me.Text, myFont, bgBrush, myRect, format)
                    bgBrush.Dispose()
                    format.Dispose()
                    myFont.Dispose()
                End If
            End Sub
            ''' <summary>
            ''' A shallow copy: the clone shares the original's Font object and Text string.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function
        End Class
#End Region

#Region "Row"
        ''' <summary>
        ''' One table line. Width is the full table width, and its cells receive either the whole
        ''' width or half of it.
        ''' </summary>
        Private Class Row
            Implements ICloneable

            Public Property Index() As Integer
            Public Property Width() As Integer
            Public Property Left() As Integer
            Public Property Top() As Integer
            Public Property Height() As Integer
            Public Property Cells() As New TCollection(Of Cell)
            Public Sub New(ByVal numberOfCells As Integer)
                For i As Integer = 0 To numberOfCells - 1
                    Dim newCell As New Cell
                    newCell.Index = i
                    Me.Cells.Add(newCell)
                Next
            End Sub
            Public Sub Refresh(ByVal font As Font, ByVal textColor As Color)
                For Each rowCell As Cell In Me.Cells
                    rowCell.Height = Me.Height
                    ' Only the row with Index 0 (the title) has one full-width cell; other rows
                    ' split the width. Example: Width 201 gives each cell 100, losing a pixel to
                    ' integer division.
                    If Me.Index = 0 Then
                        rowCell.Width = Me.Width
                        rowCell.Refresh(font, textColor)
                    Else
                        rowCell.Width = Me.Width \ 2
                        rowCell.Refresh(font, textColor)
                    End If
                Next
            End Sub
            Public Sub ApplyTextColorChange(ByVal newColor As Color)
                For Each rowCell As Cell In Me.Cells
                    rowCell.TextColor = newColor
                Next
            End Sub
            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
                For Each rowCell As Cell In Me.Cells
                    ' Cell 0 starts at the row's left, and cell 1 starts at left + Width \ 2.
                    ' Width must already be set by Refresh.
                    If rowCell.Index = 0 Then
                        rowCell.SetLocationLeft(left)
                    Else
                        rowCell.SetLocationLeft(left + (Me.Width \ 2))
                    End If
                Next
            End Sub
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
                For Each rowCell As Cell In Me.Cells
                    rowCell.SetLocationTop(top)
                Next
            End Sub
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
                For Each rowCell As Cell In Me.Cells
                    rowCell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
                For Each rowCell As Cell In Me.Cells
                    rowCell.AdjustLocationTop(topAdjustment)
                Next
            End Sub
            ''' <summary>
            ''' Draws a horizontal rule along the row's bottom edge across the full width, then
            ''' paints the cells over it.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                Dim penWidth As Single = 1.0F * zoom
                Dim myPen As New Pen(Color.Black, penWidth)
                Dim x1 As Single = Me.Left * zoom - offsetLeft
                Dim x2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
                Dim y1 As Single = (Me.Top + Me.Height) * zoom - offsetTop
                Dim y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
                graphics.DrawLine(myPen, x1, y1, x2, y2)
                myPen.Dispose()
                For Each rowCell As Cell In Me.Cells
                    rowCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Next
            End Sub
            ''' <summary>
            ''' The copy gets its own cloned cells, so moving it leaves the original row's cells in
            ''' place.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim o As Row = CType(Me.MemberwiseClone(), Row)
                Dim sourceCells As TCollection(Of Cell) = New TCollection(Of Cell)()
                For Each formulaCell As Cell In Me.Cells
                    sourceCells.Add(CType(formulaCell.Clone(), Cell))
                Next
                o.Cells = sourceCells
                Return o
            End Function
        End Class
#End Region

    End Class
End Namespace
