Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components

Namespace RatioPercent


	''' <summary>
	''' Grid of cells for the ratio worksheet. Build creates the structure, ApplyItems fills the
	''' text, Refresh sizes it, SetLocationLeft and SetLocationTop place it, and Draw paints it, in
	''' that order.
	''' </summary>
	Public Class RatioConversionsTable
		Implements ICloneable

#Region " Constructor "

		Public Sub New()

		End Sub

#End Region

#Region " Attributes "

		''' <summary>
		''' Each cell object is held in three collections: its column, its row and this flat list.
		''' Sizes and positions set through this list are the ones Draw uses for cells.
		''' </summary>
		Private _columns As New TCollection(Of Column)()

		Private _rows As New TCollection(Of Row)()

		Private _cells As New TCollection(Of Cell)()

		Private _visible As Boolean = True

		''' <summary>
		''' Gets or sets whether the table is visible
		''' </summary>
		Public Property Visible() As Boolean
			Get
				Return _visible
			End Get
			Set(ByVal value As Boolean)
				_visible = value
			End Set
		End Property

		Private _width As Integer
		''' <summary>
		''' Gets or sets width in pixels
		''' </summary>
		Public Property Width() As Integer
			Get
				Return _width
			End Get
			Set(ByVal value As Integer)
				_width = value
			End Set
		End Property

		Private _height As Integer
		''' <summary>
		''' Gets or sets height in pixels
		''' </summary>
		Public Property Height() As Integer
			Get
				Return _height
			End Get
			Set(ByVal value As Integer)
				_height = value
			End Set
		End Property

		Private _left As Integer
		''' <summary>
		''' Gets or sets the corner of the table in pixels
		''' </summary>
		Public Property Left() As Integer
			Get
				Return _left
			End Get
			Set(ByVal value As Integer)
				_left = value
			End Set
		End Property

		Private _top As Integer
		''' <summary>
		''' Gets or sets the corner of the table in pixels
		''' </summary>
		Public Property Top() As Integer
			Get
				Return _top
			End Get
			Set(ByVal value As Integer)
				_top = value
			End Set
		End Property

		Private _myColor As Color
		''' <summary>
		''' Text colour last applied through Refresh or ApplyFontColorChange.
		''' </summary>
		Public Property MyColor() As Color
			Get
				Return _myColor
			End Get
			Set(ByVal value As Color)
				_myColor = value
			End Set
		End Property

	#End Region

#Region " Methods "

		''' <summary>
		''' Discards any earlier grid and creates an empty one. Cells are added row by row, so each
		''' row's Cells are ordered by column index and each column's Cells by row index.
		''' </summary>
		Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
			_columns.Clear()
			_rows.Clear()
			_cells.Clear()
			Dim column As Column
			' With zero or negative counts these loops do not run, which leaves an empty grid.
			For x As Integer = 0 To numberOfColumns - 1
				column = New Column()
				_columns.Add(column)
			Next

			Dim r As Row
			For x As Integer = 0 To numberOfRows - 1
				r = New Row()
				_rows.Add(r)
			Next

			For y As Integer = 0 To _rows.Count - 1
				For z As Integer = 0 To _columns.Count - 1
					Dim cell As Cell = New Cell()

					'Assigning a row index to its cell.
					cell.RowIndex = y
					'Adding cell to a Row _cells collection.
					_rows(y).Cells.Add(cell)

					'Assigning a column index to its cell.
					cell.ColumnIndex = z
					'Adding cell to a Column _cells collection.
					_columns(z).Cells.Add(cell)

					'Adding cell to Table _cells collection.
					_cells.Add(cell)
				Next
			Next
		End Sub

		''' <summary>
		''' Row 0 is a header row, so the value at position r goes to row r + 1. The table must be
		''' built with at least ratioValues.Count + 1 rows and five columns. Cell 0 of the header
		''' row stays empty.
		''' </summary>
		Public Sub ApplyItems(ByVal ratioValues As TCollection(Of RatioValue))
			' -- TOP ROW: Labels
			_rows(0).Cells(1).Text = "Ratio"
			_rows(0).Cells(2).Text = "Fraction"
			_rows(0).Cells(3).Text = "Percent"
			_rows(0).Cells(4).Text = "Decimal"
			' -- REST OF ROWS: Ratios and conversions
			For r As Integer = 0 To ratioValues.Count - 1
				' Column 0 holds the index and never gets an Answer flag, so it is always drawn.
				' The other four copy the hidden flag of the matching value, and Cell.Draw acts on
				' that flag.
				For c As Integer = 0 To 4
					Select Case c
						Case 0
							_rows(r + 1).Cells(c).Text = ratioValues(r).IndexValue
						Case 1
							_rows(r + 1).Cells(c).Text = ratioValues(r).RatioValue
							_rows(r + 1).Cells(c).Answer = ratioValues(r).RatioHidden
						Case 2
							_rows(r + 1).Cells(c).Text = ratioValues(r).FractionValue
							_rows(r + 1).Cells(c).Answer = ratioValues(r).FractionHidden
						Case 3
							_rows(r + 1).Cells(c).Text = ratioValues(r).PercentValue
							_rows(r + 1).Cells(c).Answer = ratioValues(r).PercentHidden
						Case 4
							_rows(r + 1).Cells(c).Text = ratioValues(r).DecimalValue
							_rows(r + 1).Cells(c).Answer = ratioValues(r).DecimalHidden
					End Select
				Next
			Next
		End Sub

		''' <summary>
		''' Sets sizes only. Call SetLocationLeft and SetLocationTop afterwards, because positions
		''' are worked out from these widths and heights.
		''' </summary>
		Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal tableWidth As Integer)
			' Assigns color
			MyColor = color
			' Rules for refreshing the Table.
			Width = tableWidth
			' Setting width of column 0 for labels to 60% of a fifth of the Table width
			Dim cellWidth As Integer
			Dim labelColumnWidth As Integer = CInt(Width \ 5 * 0.6)
			Try
				' The four value columns share what is left after the label column. Integer
				' division drops the remainder: 403 pixels left gives 100 each, and 3 pixels lie
				' past the last column but inside the row width.
				cellWidth = (Width - labelColumnWidth) \ 4
			Catch ex As DivideByZeroException

			End Try

			' Each row is given 2.4 times the font size. Font size 9 with 6 rows gives 129.6,
			' which rounds to 130.
			Height = CInt(_rows.Count * (font.Size * 2.4))
			' Making sure height is integer divided by number of rows.
			Dim cellHeight As Integer
			Try
				' With no rows the integer division throws, and cellHeight stays 0.
				cellHeight = Height \ _rows.Count
			Catch ex As DivideByZeroException

			End Try
			' Rounding Height down to a whole multiple of the row height makes the rows fill the
			' table exactly. In the example, 130 \ 6 = 21, so Height becomes 126.
			Height = _rows.Count * cellHeight

			' Set column widths
			_columns(0).Width = labelColumnWidth
			For x As Integer = 1 To _columns.Count - 1
				_columns(x).Width = cellWidth
			Next
			' Set column heights
			For Each col As Column In _columns
				' Column lines are drawn from Top down to Top + Height, so this sets how far the
				' vertical grid lines reach.
				col.Height = Height	' Sets heights for the Table (color key) display
			Next
			' Sets row widths
			For Each row As Row In _rows
				row.Width = Width
			Next
			' Assigning each cell corresponding column width and row height.
			' Refreshing the fonts and color for the Table.
			For Each cell As Cell In _cells
				' The cell takes its own column's width, so the label column cells are narrower
				' than the rest.
				cell.Width = _columns(cell.ColumnIndex).Width
				cell.Height = cellHeight
				cell.Refresh(font, color, keyColor)
			Next
		End Sub ' Refresh

		''' <summary>
		''' Refreshes the key color for the Table.
		''' </summary>
		''' <param name="keyColor">keyColor in color coding</param>
		Public Sub RefreshKeyColor(ByVal keyColor As Color)
			For Each cell As Cell In _cells
				cell.RefreshKeyColor(keyColor)
			Next
		End Sub

		''' <summary>
		''' The table starts 4 pixels to the right of the left value it is given. Columns are placed
		''' left to right, each one at the previous column's Left plus its Width. Cells then copy
		''' their column's Left, so the column loop must come first.
		''' </summary>
		Public Sub SetLocationLeft(ByVal left As Integer)
			Dim labelWidthExtra As Integer = 4
			Me.Left = left + labelWidthExtra

			' Assign each column Left value based on each previous column left + width
			Dim ncL As Integer	' Next column Left value
			For Each row As Row In _rows
				row.SetLocationLeft(Me.Left)
			Next
			ncL = Me.Left
			For Each column As Column In _columns
				column.SetLocationLeft(ncL)
				ncL += column.Width
			Next

			For Each cell As Cell In _cells
				cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
			Next
		End Sub

		''' <summary>
		''' Rows are stacked from Top in steps of Height divided by the row count. After Refresh
		''' this equals the cell height, because Height was made a whole multiple of it. Cells copy
		''' their row's Top after the rows are placed.
		''' </summary>
		Public Sub SetLocationTop(ByVal top As Integer)
			Dim rH As Integer
			Dim nrT As Integer ' next row top value

			Me.Top = top

			For Each column As Column In _columns
				column.SetLocationTop(Me.Top)
			Next
			nrT = Me.Top
			Try
				rH = Height \ _rows.Count
			Catch ex As DivideByZeroException

			End Try
			For Each row As Row In _rows
				row.SetLocationTop(nrT)
				nrT += rH
			Next

			For Each cell As Cell In _cells
				cell.SetLocationTop(_rows(cell.RowIndex).Top)
			Next
		End Sub

		''' <summary>
		''' Moves everything by the same amount without recalculating the layout. Pictures inside
		''' cells are moved along with their cells.
		''' </summary>
		Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			Me.Left = Me.Left + leftAdjustment
			For Each row As Row In _rows
				row.AdjustLocationLeft(leftAdjustment)
			Next
			For Each column As Column In _columns
				column.AdjustLocationLeft(leftAdjustment)
			Next
			For Each cell As Cell In _cells
				cell.AdjustLocationLeft(leftAdjustment)
			Next
		End Sub

		Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			Me.Top = Me.Top + topAdjustment
			For Each row As Row In _rows
				row.AdjustLocationTop(topAdjustment)
			Next
			For Each column As Column In _columns
				column.AdjustLocationTop(topAdjustment)
			Next
			For Each cell As Cell In _cells
				cell.AdjustLocationTop(topAdjustment)
			Next
		End Sub

		''' <summary>
		''' Changes the text colour only. The key colour used for answers stays as it was.
		''' </summary>
		Public Sub ApplyFontColorChange(ByVal newColor As Color)
			MyColor = newColor
			For Each cell As Cell In _cells
				cell.Color = newColor
			Next
		End Sub

		''' <summary>
		''' Layout is in unzoomed pixels. Each value is multiplied by zoom, and then the offset,
		''' which is in zoomed pixels, is subtracted. Columns draw their left edges and rows their
		''' top edges. DrawBorder adds the right and bottom edges to complete the grid.
		''' </summary>
		Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
					 ByVal offsetTop As Integer, ByVal zoom As Single, _
					 ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

			For Each column As Column In _columns
				column.Draw(graphics, offsetLeft, offsetTop, zoom)
			Next

			For Each row As Row In _rows
				row.Draw(graphics, offsetLeft, offsetTop, zoom)
			Next

			For Each cell As Cell In _cells
				cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
			Next
			' Draw Table border
			DrawBorder(graphics, offsetLeft, offsetTop, zoom)
		End Sub

		Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
							  ByVal offsetTop As Integer, ByVal zoom As Single)
			If graphics Is Nothing Then
				Throw New ArgumentNullException("graphics")
			End If

			Dim boldPen As Pen
			' The line thickness scales with zoom, so it keeps the same look at every zoom level.
			Dim penWidth As Single = 1 * zoom
			boldPen = New Pen(Color.Black, penWidth)

			' Border lines right and bottom
			Dim x1 As Single = ((Left + Width) * zoom) - offsetLeft
			Dim y1 As Single = (Top * zoom) - offsetTop
			Dim x2 As Single = ((Left + Width) * zoom) - offsetLeft
			Dim y2 As Single = ((Top + Height) * zoom) - offsetTop
			graphics.DrawLine(boldPen, x1, y1, x2, y2)
			x1 = (Left * zoom) - offsetLeft
			y1 = ((Top + Height) * zoom) - offsetTop
			x2 = ((Left + Width) * zoom) - offsetLeft
			y2 = ((Top + Height) * zoom) - offsetTop
			graphics.DrawLine(boldPen, x1, y1, x2, y2)

			' Pens wrap GDI+ resources, so each one is disposed as soon as its lines are drawn.
			boldPen.Dispose()
		End Sub

		''' <summary>
		''' Deep clone
		''' </summary>
		''' <returns>A new Table object</returns>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			' Copies array data into a new Table Array
			Dim newTable As RatioConversionsTable
			newTable = CType(Me.MemberwiseClone(), RatioConversionsTable)

			'Clones all columns

			Dim newColumns As TCollection(Of Column) = New TCollection(Of Column)()
			For Each column As Column In _columns
				newColumns.Add(CType(column.Clone(), Column))
			Next
			newTable._columns = newColumns

			'Clones all rows

			Dim newRows As TCollection(Of Row) = New TCollection(Of Row)()
			For Each row As Row In _rows
				newRows.Add(CType(row.Clone(), Row))
			Next
			newTable._rows = newRows

			'Clones all _cells
			Dim newCells As TCollection(Of Cell) = New TCollection(Of Cell)()
			For Each cell As Cell In Me._cells
				newCells.Add(CType(cell.Clone(), Cell))
			Next
			newTable._cells = newCells

			' Rows and columns hold the same cell objects as the flat list, as Build sets them up.
			For Each column As Column In newColumns
				column.Cells = New TCollection(Of Cell)()
			Next
			For Each row As Row In newRows
				row.Cells = New TCollection(Of Cell)()
			Next
			For Each cell As Cell In newCells
				newRows(cell.RowIndex).Cells.Add(cell)
				newColumns(cell.ColumnIndex).Cells.Add(cell)
			Next

			' Returns copied Table object
			Return newTable
		End Function

		#End Region

#Region " Column Class "


		''' <summary>
		''' Holds a column's cells and position. It draws only its own left grid line.
		''' </summary>
		Private Class Column
			Implements ICloneable

#Region " Constructor "

			Public Sub New()

			End Sub

	#End Region

#Region " Attributes "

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
			''' <summary>
			''' Gets or sets the corner of the column in Table in pixels
			''' </summary>
			Public Property Left() As Integer
				Get
					Return _left
				End Get
				Set(ByVal value As Integer)
					_left = value
				End Set
			End Property

			Private _top As Integer
			''' <summary>
			''' Gets or sets the corner of the column in Table in pixels
			''' </summary>
			Public Property Top() As Integer
				Get
					Return _top
				End Get
				Set(ByVal value As Integer)
					_top = value
				End Set
			End Property

			Private _cells As TCollection(Of Cell) = New TCollection(Of Cell)()
			Public Property Cells() As TCollection(Of Cell)
				Get
					Return _cells
				End Get
				Set(ByVal value As TCollection(Of Cell))
					_cells = value
				End Set
			End Property

	#End Region

#Region " Methods "

			Public Sub SetLocationLeft(ByVal left As Integer)
				Me.Left = left
			End Sub

			Public Sub SetLocationTop(ByVal top As Integer)
				Me.Top = top
			End Sub

			Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
				Me.Left = Me.Left + leftAdjustment
			End Sub

			Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
				Me.Top = Me.Top + topAdjustment
			End Sub

			Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
						 ByVal offsetTop As Integer, ByVal zoom As Single)
				If graphics Is Nothing Then
					Throw New ArgumentNullException("graphics")
				End If
				Dim boldPen As Pen
				Dim penWidth As Single = 1 * zoom
				boldPen = New Pen(Color.Black, penWidth)
				Dim x1 As Single = (Me.Left * zoom) - offsetLeft
				Dim y1 As Single = (Me.Top * zoom) - offsetTop
				Dim x2 As Single = (Me.Left * zoom) - offsetLeft
				Dim y2 As Single = ((Me.Top + Me.Height) * zoom) - offsetTop
				graphics.DrawLine(boldPen, x1, y1, x2, y2)
				boldPen.Dispose()
			End Sub

			''' <summary>
			''' Deep clone
			''' </summary>
			''' <returns>Returns a new Column object</returns>
			Public Function Clone() As Object Implements System.ICloneable.Clone
				Dim newColumn As Column = CType(Me.MemberwiseClone(), Column)

				'Clones all _cells
				Dim newCells As TCollection(Of Cell) = New TCollection(Of Cell)()
				For Each cell As Cell In Me.Cells
					newCells.Add(CType(cell.Clone(), Cell))
				Next
				newColumn.Cells = newCells

				Return newColumn
			End Function

	#End Region
		End Class

#End Region

#Region " Row Class "

		''' <summary>
		''' Holds a row's cells and position. It draws only its own top grid line.
		''' </summary>
		Private Class Row
			Implements ICloneable

#Region " Constructor "

			Public Sub New()

			End Sub

	#End Region

#Region " Attributes "

			Private _width As Integer
			Public Property Width() As Integer
				Get
					Return _width
				End Get
				Set(ByVal value As Integer)
					_width = value
				End Set
			End Property

			Private _left As Integer
			''' <summary>
			''' Gets or sets the corner of the row in Table in pixels
			''' </summary>
			Public Property Left() As Integer
				Get
					Return _left
				End Get
				Set(ByVal value As Integer)
					_left = value
				End Set
			End Property

			Private _top As Integer
			''' <summary>
			''' Gets or sets the corner of the row in Table in pixels
			''' </summary>
			Public Property Top() As Integer
				Get
					Return _top
				End Get
				Set(ByVal value As Integer)
					_top = value
				End Set
			End Property

			Private _cells As TCollection(Of Cell) = New TCollection(Of Cell)()
			Public Property Cells() As TCollection(Of Cell)
				Get
					Return _cells
				End Get
				Set(ByVal value As TCollection(Of Cell))
					_cells = value
				End Set
			End Property

	#End Region

#Region " Methods "

			Public Sub SetLocationLeft(ByVal left As Integer)
				Me.Left = left
			End Sub

			Public Sub SetLocationTop(ByVal top As Integer)
				Me.Top = top
			End Sub

			Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
				Me.Left = Me.Left + leftAdjustment
			End Sub

			Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
				Me.Top = Me.Top + topAdjustment
			End Sub

			Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
						 ByVal offsetTop As Integer, ByVal zoom As Single)
				If graphics Is Nothing Then
					Throw New ArgumentNullException("graphics")
				End If
				Dim boldPen As Pen
				Dim penWidth As Single = 1 * zoom
				boldPen = New Pen(Color.Black, penWidth)
				Dim x1 As Single = (Me.Left * zoom) - offsetLeft
				Dim y1 As Single = (Me.Top * zoom) - offsetTop
				Dim x2 As Single = ((Me.Left + Me.Width) * zoom) - offsetLeft
				Dim y2 As Single = (Me.Top * zoom) - offsetTop
				graphics.DrawLine(boldPen, x1, y1, x2, y2)
				boldPen.Dispose()
			End Sub

			Public Function Clone() As Object Implements System.ICloneable.Clone
				Dim newRowObject As Row = CType(Me.MemberwiseClone(), Row)

				'Clones all _cells
				Dim newCells As TCollection(Of Cell) = New TCollection(Of Cell)()
				For Each cell As Cell In Me.Cells
					newCells.Add(CType(cell.Clone(), Cell))
				Next
				newRowObject.Cells = newCells

				Return newRowObject
			End Function

	#End Region
		End Class

#End Region

#Region " Cell Class "

		''' <summary>
		''' One text slot in the grid. Answer cells are drawn in the key colour, and only when the
		''' key is requested.
		''' </summary>
		Private Class Cell
			Implements ICloneable

#Region " Constructor "

			Public Sub New()

			End Sub

	#End Region

#Region " Attributes "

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
			''' <summary>
			''' Gets or sets the upper-left corner of the cell in pixels
			''' </summary>
			Public Property Left() As Integer
				Get
					Return _left
				End Get
				Set(ByVal value As Integer)
					_left = value
				End Set
			End Property

			Private _top As Integer
			''' <summary>
			''' Gets or sets the upper-left corner of the cell in pixels
			''' </summary>
			Public Property Top() As Integer
				Get
					Return _top
				End Get
				Set(ByVal value As Integer)
					_top = value
				End Set
			End Property

			Private _text As String = String.Empty
			''' <summary>
			''' Gets or sets the text value for the cell
			''' </summary>
			Public Property Text() As String
				Get
					Return _text
				End Get
				Set(ByVal value As String)
					_text = value
				End Set
			End Property

			Private _picture As XPicture = New XPicture
			''' <summary>
			''' Gets or sets the picture for the cell
			''' </summary>
			Public Property Picture() As XPicture
				Get
					Return _picture
				End Get
				Set(ByVal value As XPicture)
					_picture = value
				End Set
			End Property

			Private _font As Font
			''' <summary>
			''' Gets or sets the font for the cell
			''' </summary>
			Public Property Font() As Font
				Get
					Return _font
				End Get
				Set(ByVal value As Font)
					_font = value
				End Set
			End Property

			Private _color As Color
			''' <summary>
			''' Gets or sets the color for the cell
			''' </summary>
			Public Property Color() As Color
				Get
					Return _color
				End Get
				Set(ByVal value As Color)
					_color = value
				End Set
			End Property

			Private _keyColor As Color
			''' <summary>
			''' Gets or sets the key color for the cell
			''' </summary>
			Public Property KeyColor() As Color
				Get
					Return _keyColor
				End Get
				Set(ByVal value As Color)
					_keyColor = value
				End Set
			End Property

			Private _answer As Boolean
			Public Property Answer() As Boolean
				Get
					Return _answer
				End Get
				Set(ByVal value As Boolean)
					_answer = value
				End Set
			End Property

	#End Region

#Region " Methods "

			''' <summary>
			''' Centres the picture using the cell's Width, so Width must already be set by Refresh
			''' before this is called.
			''' </summary>
			Public Sub SetLocationLeft(ByVal left As Integer)
				Me.Left = left
				If Not (Picture.Image Is Nothing) Then
					Picture.Left = Me.Left + Me.Width \ 2 - Picture.Width \ 2
				End If
			End Sub

			Public Sub SetLocationTop(ByVal top As Integer)
				Me.Top = top
				If Not (Picture.Image Is Nothing) Then
					Picture.Top = Me.Top + Me.Height \ 2 - Picture.Height \ 2
				End If
			End Sub

			Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
				Me.Left = Me.Left + leftAdjustment
				If Not (Picture.Image Is Nothing) Then
					Picture.Left += leftAdjustment
				End If
			End Sub

			Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
				Me.Top = Me.Top + topAdjustment
				If Not (Picture.Image Is Nothing) Then
					Picture.Top += topAdjustment
				End If
			End Sub

			Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
				Me.Font = font
				Me.Color = color
				Me.KeyColor = keyColor
			End Sub

			''' <summary>
			''' Refreshes the key color for a cell.
			''' </summary>
			''' <param name="keyColor">keyColor in color coding</param>
			Public Sub RefreshKeyColor(ByVal keyColor As Color)
				Me.KeyColor = keyColor
			End Sub

			''' <summary>
			''' Font must have been set by Refresh before drawing. Otherwise Me.Font is Nothing when
			''' it is read.
			''' </summary>
			Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
						 ByVal offsetTop As Integer, ByVal zoom As Single, _
						 ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
				' Draws text if it exists
				' Draws picture if it exists

				' Draws text in Table
				If graphics Is Nothing Then
					Throw New ArgumentNullException("graphics")
				End If

				If myStringFormat Is Nothing Then
					Throw New ArgumentNullException("stringFormat")
				End If

				' Tells program which color to use
				Dim fontBrush As SolidBrush = New SolidBrush(Me.Color)
				Dim keyBrush As SolidBrush = New SolidBrush(Me.KeyColor)
				' Tells program which font to use
				Dim newFont As Font = New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

				Dim x As Single = (Me.Left * zoom) - offsetLeft
				Dim y As Single = (Me.Top * zoom) - offsetTop
				Dim w As Single = Me.Width * zoom
				Dim h As Single = Me.Height * zoom
				' Tells program where to put the text
				Dim cellRectangle As RectangleF = New RectangleF(x, y, w, h)
				' Tells program how to align the text in the cell(s)

				' Gets clone of the stringFormat in case it's modified here
				Dim cellStringFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
				cellStringFormat.Alignment = StringAlignment.Center
				cellStringFormat.LineAlignment = StringAlignment.Center
				' Draws the text in the cell
				' Answer cells are drawn in the key color only when the key is drawn.
				If Answer Then
					If drawKey Then
						graphics.DrawString(Text, newFont, keyBrush, cellRectangle, cellStringFormat)
					End If
				Else
					graphics.DrawString(Text, newFont, fontBrush, cellRectangle, cellStringFormat)
				End If

				If Not (Picture.Image Is Nothing) Then
					Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
				End If
				' Cleanup any resource being used.
				fontBrush.Dispose()
				keyBrush.Dispose()
				newFont.Dispose()
				cellStringFormat.Dispose()
			End Sub

			Public Function Clone() As Object Implements System.ICloneable.Clone
				Dim newCell As Cell = CType(Me.MemberwiseClone(), Cell)
				' MemberwiseClone copies only the reference to Picture. Cloning it gives the copy
				' its own picture, so moving the copy does not move the original's picture. Font
				' is still shared.
				newCell.Picture = CType(Picture.Clone(), XPicture)
				Return newCell
			End Function

	#End Region
		End Class

#End Region

	End Class

End Namespace
