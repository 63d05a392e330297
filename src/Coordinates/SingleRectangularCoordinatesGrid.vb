Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Coordinates

  Public Class SingleRectangularCoordinatesGrid
    Implements ICloneable

#Region " Member Variables "

    Private m_columnWidth As Single
    Private m_rowHeight As Single
    Private m_innerWidth As Single
    Private m_innerHeight As Single
    Private m_innerLeft As Single
    Private m_innerTop As Single

    Private m_columns As New TCollection(Of Column)
    Private m_rows As New TCollection(Of Row)
    Private m_cells As New TCollection(Of Cell)
    Private m_coordinates As New TCollection(Of SingleRectangularCoordinate)
    Private m_task As Integer

#End Region

#Region " Constructors "

    Public Sub New()
    End Sub

#End Region
#Region " Properties "

    Public Property Visible() As Boolean = True

    ''' <summary>
    ''' The width of this SingleRectangularCoordinatesGrid in pixels.
    ''' </summary>
    Public Property Width() As Integer

    ''' <summary>
    ''' The height of this SingleRectangularCoordinatesGrid in pixels.
    ''' </summary>
    Public Property Height() As Integer

    Public Property Left() As Integer

    Public Property Top() As Integer

    ''' <summary>
    ''' The font to use for the cell texts.
    ''' </summary>
    Public Property Font() As Font

    ''' <summary>
    ''' The color to use for the axes and the coordinates.
    ''' </summary>
    Public Property Color() As Color

    Public Property KeyColor() As Color

#End Region

#Region " Methods "

    Public Sub Build(ByVal valueSet As SingleRectangularCoordinatesValueSet)
      ' One extra line is added for the zero line and one for the margin that holds the axis
      ' numbers. For example, XAxisMaxValue 10 gives 11 columns. Row 0 is the top margin and has
      ' no line drawn.
      Dim columnSize As Integer = valueSet.XAxisMaxValue + 2
      Dim rowSize As Integer = valueSet.YAxisMaxValue + 2

      'Answers
      m_coordinates = valueSet.Coordinates

      'Clear any existing column, row, or cell data in the collections.
      m_columns.Clear()
      m_rows.Clear()
      m_cells.Clear()

      'Add columns and rows to the collections.
      For colCount As Integer = 0 To columnSize - 1
        Dim nColumn As Column = New Column()
        m_columns.Add(nColumn)
      Next
      For rowCount As Integer = 0 To rowSize - 1
        Dim nRow As Row = New Row()
        m_rows.Add(nRow)
      Next

      'Add cells to the collection.
      For row As Integer = 0 To m_rows.Count - 1
        For col As Integer = 0 To m_columns.Count - 1
          Dim nCell As Cell = New Cell()

          nCell.RowIndex = row
          nCell.ColumnIndex = col

          m_cells.Add(nCell)
        Next
      Next

      'Convert coordinate's Y value into row number
      For n As Integer = 0 To m_coordinates.Count - 1
        m_coordinates(n).Task = m_task
        ' Column 0 holds the y-axis numbers, so X is shifted by one. X 0 lands on column 1, which
        ' is the y-axis line. X must not exceed XAxisMaxValue to index an existing column.
        m_coordinates(n).Column = m_coordinates(n).CoordinateX + 1
        ' Y values 0 to 9 map to row Count - 1 - Y, because row numbers grow downward while Y
        ' grows upward. For example, with YAxisMaxValue 8 there are 10 rows, so Y 0 lands on row 9
        ' (the x-axis line), Y 3 on row 6 and Y 8 on row 1. Any other Y leaves Row as it was.
        Select Case m_coordinates(n).CoordinateY
          Case Is = 0 : m_coordinates(n).Row = m_rows.Count - 1
          Case Is = 1 : m_coordinates(n).Row = m_rows.Count - 2
          Case Is = 2 : m_coordinates(n).Row = m_rows.Count - 3
          Case Is = 3 : m_coordinates(n).Row = m_rows.Count - 4
          Case Is = 4 : m_coordinates(n).Row = m_rows.Count - 5
          Case Is = 5 : m_coordinates(n).Row = m_rows.Count - 6
          Case Is = 6 : m_coordinates(n).Row = m_rows.Count - 7
          Case Is = 7 : m_coordinates(n).Row = m_rows.Count - 8
          Case Is = 8 : m_coordinates(n).Row = m_rows.Count - 9
          Case Is = 9 : m_coordinates(n).Row = m_rows.Count - 10
          Case Else
        End Select
      Next

    End Sub

    ''' <summary>
    ''' Updates font, color, keyColor, task number, etc properties before drawing started.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer)
      'Set font, color, etc properties
      Me.Font = font
      Me.Color = color
      Me.KeyColor = keyColor
      m_task = task
      '-----------------------------------------------------
      ' Set column width, height, and sizes.
      '-----------------------------------------------------
      If m_columns.Count > m_rows.Count Then
        'Set Column Width(m_columnWidth) Based on max Column size possible.
        Try
          ' The axis with more lines sets the cell size, so the whole grid fits inside gridSize
          ' while cells stay square. Integer division truncates. For example, gridSize 300 with 12
          ' columns and 10 rows gives 25 per cell, so the inner size is 300 by 250. With no
          ' columns, because Build has not run, the division throws and the previous width is
          ' kept.
          m_columnWidth = gridSize \ m_columns.Count
        Catch ex As System.DivideByZeroException
          'Do nothing
        End Try
        'Square Cells.
        m_rowHeight = m_columnWidth
      Else
        'Set Row Height(m_rowHeight) Based on max Row size possible.
        Try
          ' With equal counts this branch is used. When both counts are zero, the division throws
          ' and m_rowHeight keeps its previous value.
          m_rowHeight = gridSize \ m_rows.Count
        Catch ex As DivideByZeroException
          'Do nothing
        End Try
        'Square Cells.
        m_columnWidth = m_rowHeight
      End If
      'Set total width and height(m_innerWidth, m_innerHeight)
      m_innerWidth = m_columnWidth * m_columns.Count
      m_innerHeight = m_rowHeight * m_rows.Count
      '-----------------------------------------------------
      ' Apply changes.
      '-----------------------------------------------------
      'Apply new column length to each column, row width to each row
      For Each nColumn As Column In m_columns
        nColumn.Height = m_innerHeight
      Next
      For Each nRow As Row In m_rows
        nRow.Width = m_innerWidth
      Next
      'Apply font, color, cell width/height(as columnWidth/rowHeight), and text to cells.
      For Each nCell As Cell In m_cells
        nCell.Width = m_columnWidth
        nCell.Height = m_rowHeight
        ' Axis number text always uses DimGray here, not the grid Color. ApplyFontColorChange
        ' overrides it later.
        nCell.Refresh(font, Color.DimGray, keyColor)
        nCell.Text = String.Empty
      Next
      'Add Axes numbers as cell text
      Dim axisNumbering As Integer
      If showAxes Then
        For xCol As Integer = 1 To m_columns.Count - 1
          ' Cells are stored row by row, so the index is row * columnCount + column. The last row
          ' carries the x-axis numbers, and column xCol shows xCol - 1.
          With m_cells(m_columns.Count * (m_rows.Count - 1) + xCol)
            .Text = axisNumbering.ToString
            .Alignment = StringAlignment.Center
            .LineAlignment = StringAlignment.Far
          End With
          axisNumbering += 1
        Next
        axisNumbering = 0
        For yRow As Integer = m_rows.Count - 1 To 1 Step -1
          ' Column 0 of each row from the bottom up carries the y-axis numbers. Row yRow shows
          ' Count - 1 - yRow, and row 0 gets none.
          With m_cells(yRow * m_columns.Count)
            .Text = axisNumbering.ToString
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
          End With
          axisNumbering += 1
        Next
      End If

      For n As Integer = 0 To m_coordinates.Count - 1
        ' Every coordinate takes the grid's task value, so a changed task applies without calling
        ' Build again.
        m_coordinates(n).Task = m_task
      Next

      'Set control Width and Height
      Me.Width = CInt(m_innerWidth)
      Me.Height = CInt(m_innerHeight + 10)
    End Sub

    ''' <summary>
    ''' Updates key color for each cell object.
    ''' </summary>
    ''' <param name="keyColor"></param>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
      'Update key color of each cell
      For Each nCell As Cell In m_cells
        nCell.RefreshKeyColor(keyColor)
      Next
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
      Me.Left = left
      'Assign left initiator as inner left and top.
      m_innerLeft = left
      'Used for Location of component's subatomic parts.
      Dim componentLeft As Single = left
      ' Refresh must run before placement, because the spacing comes from m_columnWidth.
      Dim componentGap As Single = m_columnWidth

      'Set relative x,y locations
      For Each nRow As Row In m_rows
        ' Each row line starts at the grid's left edge and spans the full inner width.
        nRow.SetLocationLeft(componentLeft)
      Next
      For Each nColumn As Column In m_columns
        nColumn.SetLocationLeft(componentLeft)
        componentLeft += componentGap
      Next
      For Each nCell As Cell In m_cells
        ' Columns are placed first, because each cell copies its column's left.
        nCell.SetLocationLeft(m_columns(nCell.ColumnIndex).Left)
      Next

      'Map Coordinate Left Location from X index
      For n As Integer = 0 To m_coordinates.Count - 1
        ' Points sit on the column line, so they land on grid intersections rather than in cell
        ' centers.
        m_coordinates(n).Left = m_columns(m_coordinates(n).Column).Left
      Next
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
      'Assign initiator as control's top and inner top
      Me.Top = top
      m_innerTop = top
      'Used for Location of component's subatomic parts.
      Dim componentTop As Single = top
      Dim componentGap As Single = m_rowHeight

      'Set relative x,y locations
      For Each nColumn As Column In m_columns
        nColumn.SetLocationTop(componentTop)
      Next
      For Each nRow As Row In m_rows
        ' Row 0 sits at the given top, and each following row is one m_rowHeight lower.
        nRow.SetLocationTop(componentTop)
        componentTop += componentGap
      Next
      For Each nCell As Cell In m_cells
        ' Rows are placed first, because each cell copies its row's top.
        nCell.SetLocationTop(m_rows(nCell.RowIndex).Top)
      Next

      'Map Coordinate Top Location from Y index
      For n As Integer = 0 To m_coordinates.Count - 1
        ' This needs Build to have set Row, and it must follow the row placement above.
        m_coordinates(n).Top = m_rows(m_coordinates(n).Row).Top
      Next
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      'Adjust the control left and column left.
      Me.Left += leftAdjustment
      m_innerLeft += leftAdjustment

      'Adjust the location of each Row, Column, Cell, and Coordinate
      For Each nRow As Row In m_rows
        nRow.AdjustLocationLeft(leftAdjustment)
      Next
      For Each nColumn As Column In m_columns
        nColumn.AdjustLocationLeft(leftAdjustment)
      Next
      For Each nCell As Cell In m_cells
        nCell.AdjustLocationLeft(leftAdjustment)
      Next
      For Each nCoordinate As SingleRectangularCoordinate In m_coordinates
        nCoordinate.Left += leftAdjustment
      Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      'Adjust the control top and column top.
      Me.Top += topAdjustment
      m_innerTop += topAdjustment

      'Adjust the location of each Row, Column, Cell, and Coordinate
      For Each nRow As Row In m_rows
        nRow.AdjustLocationTop(topAdjustment)
      Next
      For Each nColumn As Column In m_columns
        nColumn.AdjustLocationTop(topAdjustment)
      Next
      For Each nCell As Cell In m_cells
        nCell.AdjustLocationTop(topAdjustment)
      Next
      For Each nCoordinate As SingleRectangularCoordinate In m_coordinates
        nCoordinate.Top += topAdjustment
      Next
    End Sub


    Public Sub ApplyFontColorChange(ByVal color As Color)
      'Assign owner to color for individual colored pieces.
      For Each nCell As Cell In m_cells
        nCell.Color = color
      Next
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
      'Lines
      For xCol As Integer = 1 To m_columns.Count - 1
        ' Column 0 is the label margin, so no line is drawn there.
        m_columns(xCol).Draw(graphics, offsetLeft, offsetTop, zoom, Color.DarkGray, False)
      Next
      For yRow As Integer = 1 To m_rows.Count - 1
        m_rows(yRow).Draw(graphics, offsetLeft, offsetTop, zoom, Color.DarkGray, False)
      Next
      'Draw Axes with only one dark line for X/Y)
      m_columns(1).Draw(graphics, offsetLeft, offsetTop, zoom, Color.Black, True)
      ' The axes are drawn after the gray grid lines so the black covers them. Column 1 is X 0 and
      ' the last row is Y 0.
      m_rows(m_rows.Count - 1).Draw(graphics, offsetLeft, offsetTop, zoom, Color.Black, True)

      'Axes numbering (Draw)
      For xCol As Integer = 1 To m_columns.Count - 1
        ' The x-axis number cell is shifted left by half a column so the number centers under its
        ' line, not between lines.
        m_cells(m_columns.Count * (m_rows.Count - 1) + xCol).Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, m_columnWidth / 2, 0)
      Next
      For yRow As Integer = 1 To m_rows.Count - 1
        ' The y-axis number cell is shifted up by half a row so the number centers on its line.
        m_cells(yRow * m_columns.Count).Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 0, m_rowHeight / 2)
      Next

      ' Dots are drawn before labels so the label text stays on top.
      DrawCoordinates(graphics, offsetLeft, offsetTop, zoom, drawKey)
      DrawCoordinateLabels(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

    End Sub

    Public Sub DrawCoordinates(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean)
      If graphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
      End If

      Dim brush As SolidBrush = Nothing
      Dim height As Single
      Dim width As Single
      Dim x As Single
      Dim y As Single
      Dim rectF As RectangleF

      For Each coordinate As SingleRectangularCoordinate In m_coordinates
        ' The 8 by 8 dot is offset by 4 so it centers on the intersection. Zoom scales both the
        ' position and the size.
        x = (coordinate.Left - 4) * zoom - offsetLeft
        y = (coordinate.Top - 4) * zoom - offsetTop
        width = 8 * zoom
        height = 8 * zoom
        rectF = New RectangleF(x, y, width, height)

        If Not brush Is Nothing Then brush.Dispose()
        ' Task 0 points are always drawn in Color. Any other task is drawn in KeyColor only when
        ' drawKey is True.
        If coordinate.Task = 0 Then
          brush = New SolidBrush(Me.Color)
          graphics.FillEllipse(brush, rectF)
        Else
          If drawKey Then
            brush = New SolidBrush(Me.KeyColor)
            graphics.FillEllipse(brush, rectF)
          End If
        End If
      Next

      If Not brush Is Nothing Then brush.Dispose()
    End Sub

    Public Sub DrawCoordinateLabels(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
      If graphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
      End If

      Dim brush As SolidBrush = Nothing
      Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
      ' The label is offset from the point by a tenth of the zoomed font height. For example, a
      ' font height of 20 places the label 6 to the right and 2 below the point.
      Dim fontHeight As Single = CSng(font.Height / 10)
      ' The format is cloned so that changing its alignment here does not change the caller's
      ' format.
      Dim csf As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
      csf.Alignment = StringAlignment.Near
      csf.LineAlignment = StringAlignment.Near
      Dim x As Single
      Dim y As Single

      For Each coordinate As SingleRectangularCoordinate In m_coordinates
        x = coordinate.Left * zoom + fontHeight * 3 - offsetLeft
        y = coordinate.Top * zoom + fontHeight * 1 - offsetTop

        If Not brush Is Nothing Then brush.Dispose()
        ' The same task rule as for the dots decides whether the label is drawn.
        If coordinate.Task = 0 Then
          brush = New SolidBrush(Color)
          graphics.DrawString(coordinate.Label, font, brush, x, y, csf)
        Else
          If drawKey Then
            brush = New SolidBrush(Me.KeyColor)
            graphics.DrawString(coordinate.Label, font, brush, x, y, csf)
          End If
        End If
      Next

      If Not brush Is Nothing Then brush.Dispose()
      font.Dispose()
      csf.Dispose()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim newCoordinatesGrid As SingleRectangularCoordinatesGrid = Nothing

      ' MemberwiseClone shares every reference field, so each collection field is replaced with
      ' its own Clone result. Font stays shared.
      newCoordinatesGrid = DirectCast(Me.MemberwiseClone(), SingleRectangularCoordinatesGrid)

      newCoordinatesGrid.m_columns = DirectCast(m_columns.Clone(), TCollection(Of Column))
      newCoordinatesGrid.m_rows = DirectCast(m_rows.Clone(), TCollection(Of Row))
      newCoordinatesGrid.m_cells = DirectCast(m_cells.Clone(), TCollection(Of Cell))
      newCoordinatesGrid.m_coordinates = DirectCast(m_coordinates.Clone(), TCollection(Of SingleRectangularCoordinate))

      Return newCoordinatesGrid
    End Function

#End Region

#Region "Subclasses"

    ''' <summary>
    ''' A Column is the vertical grouping of cells.  Represented as a left positioned line.
    ''' </summary>
    Private Class Column
      Implements ICloneable

      Public Property Height() As Single
      Public Property Left() As Single
      Public Property Top() As Single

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

      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As System.Drawing.Color, ByVal drawArrows As Boolean)
        If graphics Is Nothing Then
          Throw New ArgumentNullException("graphics")
        End If

        ' The pen width follows zoom, and the custom arrow cap is sized in pen widths, so the
        ' arrow scales with zoom too.
        Dim penWidth As Single = 1 * zoom
        Dim pen As New Pen(color, penWidth)

        If drawArrows Then
          Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
          gp.AddLine(0, 0, -4, -6)
          gp.AddLine(0, 0, 4, -6)
          Dim cap As New System.Drawing.Drawing2D.CustomLineCap(Nothing, gp)
          ' The start point is the top end, so the y-axis arrow points up.
          pen.CustomStartCap = cap
          cap.Dispose()
          gp.Dispose()
        End If

        Dim x1 As Single = Me.Left * zoom - offsetLeft
        Dim x2 As Single = Me.Left * zoom - offsetLeft
        Dim y1 As Single = Me.Top * zoom - offsetTop
        Dim y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop

        graphics.DrawLine(pen, x1, y1, x2, y2)

        pen.Dispose()
      End Sub

      Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone()
      End Function
    End Class

    ''' <summary>
    ''' A Row is the horizontal grouping of cells.  Represented as a top positioned line.
    ''' </summary>
    Private Class Row
      Implements ICloneable

      'Row Line properties
      Public Property Width() As Single
      Public Property Left() As Single
      Public Property Top() As Single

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

      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As System.Drawing.Color, ByVal drawArrows As Boolean)
        If graphics Is Nothing Then
          Throw New ArgumentNullException("graphics")
        End If

        Dim penWidth As Single = 1 * zoom
        Dim pen As New Pen(color, penWidth)

        If drawArrows Then
          Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
          gp.AddLine(0, 0, -4, -6)
          gp.AddLine(0, 0, 4, -6)
          Dim cap As New System.Drawing.Drawing2D.CustomLineCap(Nothing, gp)
          ' The end point is the right end, so the x-axis arrow points right.
          pen.CustomEndCap = cap
          cap.Dispose()
          gp.Dispose()
        End If

        Dim x1 As Single = Me.Left * zoom - offsetLeft
        Dim x2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
        Dim y1 As Single = Me.Top * zoom - offsetTop
        Dim y2 As Single = Me.Top * zoom - offsetTop

        graphics.DrawLine(pen, x1, y1, x2, y2)

        pen.Dispose()
      End Sub

      Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone()
      End Function
    End Class

    ''' <summary>
    ''' Cell of row, column combinations used in axes and coordinate drawing
    ''' </summary>
    Private Class Cell
      Implements ICloneable

      Private m_answer As Boolean

      Public Property ColumnIndex() As Integer
      Public Property RowIndex() As Integer
      Public Property Width() As Single
      Public Property Height() As Single
      Public Property Left() As Single
      Public Property Top() As Single

      Public Property Text() As String = String.Empty
      Public Property Font() As Font
      Public Property Color() As Color
      Public Property KeyColor() As Color
      Public Property Alignment() As StringAlignment
      Public Property LineAlignment() As StringAlignment

      'Returns if the cell's text is the answer in the example.
      Public ReadOnly Property Answer() As Boolean
        Get
          Return m_answer
        End Get
      End Property

      'Cell Location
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

      'Editing
      Public Sub Refresh(ByVal font As Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        Me.Font = font
        Me.Color = color
        Me.KeyColor = keyColor
      End Sub
      Public Sub RefreshKeyColor(ByVal keyColor As Color)
        Me.KeyColor = keyColor
      End Sub

      ''' <summary>
      ''' Draws text based on Cell.Font, Cell.Color, Cell.Text, etc.
      ''' </summary>
      ''' <param name="graphics">The Graphics object.</param>
      ''' <param name="offsetLeft">The left offset of the viewport.</param>
      ''' <param name="offsetTop">The top offset of the viewport.</param>
      ''' <param name="zoom">The zoom of the image in the viewport.</param>
      ''' <param name="drawKey">True when drawing key, else False.</param>
      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal adjustLeft As Single, ByVal adjustTop As Single)
        If graphics Is Nothing Then
          Throw New ArgumentNullException("graphics")
        End If

        If myStringFormat Is Nothing Then
          Throw New ArgumentNullException("stringFormat")
        End If

        Dim brush As New SolidBrush(Color)
        Dim keyBrush As New SolidBrush(KeyColor)
        ' Refresh must have set Font before Draw runs. The font is rebuilt at the zoomed size for
        ' each call.
        Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        'RectangleF used for drawing text.
        Dim x As Single = (Me.Left - adjustLeft) * zoom - offsetLeft
        Dim y As Single = (Me.Top - adjustTop) * zoom - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom
        Dim rectF As New RectangleF(x, y, width, height)

        'Clone stringFormat in order to modify alignment without altering
        'the original stringFormat.
        Dim csf As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
        csf.Alignment = Me.Alignment
        csf.LineAlignment = Me.LineAlignment

        'Draw cell text onto rectF.
        If Answer Then
          ' Answer text is drawn only when drawKey is True, and in KeyColor. Other text is always
          ' drawn in Color.
          If drawKey Then graphics.DrawString(Text, font, keyBrush, rectF, csf)
        Else
          graphics.DrawString(Text, font, brush, rectF, csf)
        End If

        brush.Dispose()
        keyBrush.Dispose()
        font.Dispose()
        csf.Dispose()
      End Sub

      Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone()
      End Function
    End Class

#End Region

  End Class

End Namespace
