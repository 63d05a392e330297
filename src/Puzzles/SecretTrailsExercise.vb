' Lays out and paints a number-grid puzzle in which a hidden path through the cells leads to a
' printed result. The exercise owns one value set and one table and forwards every layout, colour
' and drawing call to the table after the base class has handled its own part. The table keeps
' rows, columns and a flat, row-major list of cells; each cell carries its own position and size,
' and its text or picture. Calls must run in order: CreateStructure builds the grid,
' RefreshStructureFormat sizes the cells and fills their text, CalculateDimensions reads the size,
' and the SetLocation calls position everything, because each step reads what the one before it
' wrote.
Imports ZallaLor.Math
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Puzzles.Calculation

Namespace Puzzles
	''' <summary>
	''' Puzzle exercise whose layout and drawing are done by its SecretTrailsTable, and whose
	''' content comes from the value set given to the constructor.
	''' </summary>
	Public Class SecretTrailsExercise
		Inherits Items.Exercise

#Region "Private Vars"
		''' <summary>
		''' Filled by CreateStructure and RefreshStructureFormat; it stays empty (no rows, columns
		''' or cells) until CreateStructure runs.
		''' </summary>
		Private _table As New SecretTrailsTable
		''' <summary>
		''' The initializer's instance is replaced by the constructor's argument, so every method
		''' works on the caller's value set.
		''' </summary>
		Private _valueSet As New SecretTrailsValueSet
#End Region

#Region "Public Subs"
		Public Sub New(ByVal valueSet As SecretTrailsValueSet)
			_valueSet = valueSet
		End Sub
		''' <summary>
		''' Must run before RefreshStructureFormat and before any drawing, since it creates the
		''' cells and the trail that those calls index into.
		''' </summary>
		Public Overrides Sub CreateStructure()
			_table.ApplyValues(_valueSet)
		End Sub
		''' <summary>
		''' Sets cell sizes from cellSize, so it must come before CalculateDimensions and the
		''' SetLocation calls, which read the table's Width and Height.
		''' </summary>
		Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
			_table.Refresh(font, color, keyColor, cellSize, _valueSet)
		End Sub
		Public Overrides Sub CalculateDimensions()
			InnerHeight = _table.Height
			InnerWidth = _table.Width
			' The outer width adds room for the exercise number to the left of the grid; the inner
			' size is the grid alone.
			OuterWidth = _table.Width + ExerciseNumberingAreaWidth
		End Sub
		Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
			MyBase.SetLocationLeft(left, columnWidth)
			' Shifts the grid right by the numbering area so the number and the grid do not
			' overlap.
			_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
		End Sub
		Public Overrides Sub SetLocationTop(ByVal top As Integer)
			MyBase.SetLocationTop(top)
			' VB names ignore case, so Top here resolves to the parameter top; the grid's top is
			' the same as the exercise's top, with no vertical offset.
			_table.SetLocationTop(Top)
		End Sub
		''' <summary>
		''' Only shows an information message; the function has no Return, so it yields the Boolean
		''' default, False.
		''' </summary>
		Public Overrides Function Edit() As Boolean
			MessageBox.Show(My.Resources.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
		End Function
		Public Overrides Function AcquireFormattedSolution() As String
			Return String.Empty
		End Function
		Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
			_table.ApplyFontColorChange(newColor)
		End Sub
		Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
			_table.ApplyKeyColorChange(keyColor)
		End Sub
		Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			MyBase.AdjustLocationLeft(leftAdjustment)
			_table.AdjustLocationLeft(leftAdjustment)
		End Sub
		Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			MyBase.AdjustLocationTop(topAdjustment)
			_table.AdjustLocationTop(topAdjustment)
		End Sub
		''' <summary>
		''' MemberwiseClone alone would leave the copy sharing the value set, table and number label
		''' with this instance, so those three are cloned one by one.
		''' </summary>
		Public Overrides Function Clone() As Object
			' Copy it and deep copy its variables
			Dim newObject As SecretTrailsExercise = DirectCast(MemberwiseClone(), SecretTrailsExercise)
			newObject._valueSet = DirectCast(_valueSet.Clone(), SecretTrailsValueSet)
			newObject._table = DirectCast(_table.Clone(), SecretTrailsTable)
			newObject.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
			Return newObject
		End Function
		''' <summary>
		''' The number is drawn first and the table second; both use the same zoom and offsets, so
		''' they stay aligned at any scale.
		''' </summary>
		Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
			ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
			_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
		End Sub
#End Region

#Region "Write XML"
		Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
			Return Nothing
		End Function
#End Region

	End Class

	''' <summary>
	''' Grid of cells built from a value set. Cells sit in _cells in row-major order: index = row *
	''' columnCount + column.
	''' </summary>
	Public Class SecretTrailsTable
		Implements ICloneable

#Region "Private Vars"
		Private _columns As New TCollection(Of Column)
		Private _rows As New TCollection(Of Row)
		''' <summary>
		''' Build adds the same Cell instance to its row, its column and this flat list, which is
		''' the one that layout, drawing and trail indices use.
		''' </summary>
		Private _cells As New TCollection(Of Cell)
		Private _visible As Boolean = True
		Private _width As Integer
		Private _height As Integer
		Private _left As Integer
		Private _top As Integer
		Private _myColor As Color
		Private _keyColor As Color
		''' <summary>
		''' Indices into _cells, in path order; the first and last cells get circles, and DrawTrail
		''' joins their centres in this order.
		''' </summary>
		Private _trail() As Integer
#End Region

#Region "Public Properties"
		Public Property Visible() As Boolean
			Get
				Return _visible
			End Get
			Set(ByVal newValue As Boolean)
				_visible = newValue
			End Set
		End Property
		Public Property Width() As Integer
			Get
				Return _width
			End Get
			Set(ByVal newValue As Integer)
				_width = newValue
			End Set
		End Property
		Public Property Height() As Integer
			Get
				Return _height
			End Get
			Set(ByVal newValue As Integer)
				_height = newValue
			End Set
		End Property
		Public Property Left() As Integer
			Get
				Return _left
			End Get
			Set(ByVal newValue As Integer)
				_left = newValue
			End Set
		End Property
		Public Property Top() As Integer
			Get
				Return _top
			End Get
			Set(ByVal newValue As Integer)
				_top = newValue
			End Set
		End Property
		Public Property MyColor() As Color
			Get
				Return _myColor
			End Get
			Set(ByVal newValue As Color)
				_myColor = newValue
			End Set
		End Property
		Public Property KeyColor() As Color
			Get
				Return _keyColor
			End Get
			Set(ByVal newValue As Color)
				_keyColor = newValue
			End Set
		End Property
#End Region

#Region "Cell, Row and Column Classes"
		''' <summary>
		''' Holds the left edge for every cell in one column; the table copies Column.Left into each
		''' cell when it lays out.
		''' </summary>
		Private Class Column
			Implements ICloneable

#Region "Private Vars"
			Private _left As Integer
			Private _top As Integer
			Private _cells As New TCollection(Of Cell)
#End Region

#Region "Public Properties"
			Public Property Left() As Integer
				Get
					Return _left
				End Get
				Set(ByVal newValue As Integer)
					_left = newValue
				End Set
			End Property
			Public Property Top() As Integer
				Get
					Return _top
				End Get
				Set(ByVal newValue As Integer)
					_top = newValue
				End Set
			End Property
			Public Property Cells() As TCollection(Of Cell)
				Get
					Return _cells
				End Get
				Set(ByVal newValue As TCollection(Of Cell))
					_cells = newValue
				End Set
			End Property
#End Region

#Region "Public Subs"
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
#End Region

#Region "Interface Methods"
			' A shallow copy would copy the property that refers to the object, not the object!
			Public Function Clone() As Object Implements System.ICloneable.Clone
				Dim newObject As Column = DirectCast(MemberwiseClone(), Column)
				Dim newCells As New TCollection(Of Cell)
				For Each cell As Cell In Me.Cells
					newCells.Add(DirectCast(cell.Clone(), Cell))
				Next
				newObject.Cells = newCells
				Return newObject
			End Function
#End Region

		End Class
		Private Class Row
			Implements ICloneable

#Region "Private Vars"
			Private _left As Integer
			Private _top As Integer
			Private _cells As New TCollection(Of Cell)
#End Region

#Region "Public Properties"
			Public Property Left() As Integer
				Get
					Return _left
				End Get
				Set(ByVal newValue As Integer)
					_left = newValue
				End Set
			End Property
			Public Property Top() As Integer
				Get
					Return _top
				End Get
				Set(ByVal newValue As Integer)
					_top = newValue
				End Set
			End Property
			Public Property Cells() As TCollection(Of Cell)
				Get
					Return _cells
				End Get
				Set(ByVal newValue As TCollection(Of Cell))
					_cells = newValue
				End Set
			End Property
#End Region

#Region "Public Subs"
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
#End Region

#Region "Interface Methods"
			' A shallow copy would copy the property that refers to the object, not the object!
			Public Function Clone() As Object Implements System.ICloneable.Clone
				Dim newObject As Row = DirectCast(MemberwiseClone(), Row)
				Dim newCells As New TCollection(Of Cell)
				For Each cell As Cell In Me.Cells
					newCells.Add(DirectCast(cell.Clone(), Cell))
				Next
				newObject.Cells = newCells
				Return newObject
			End Function
#End Region
		End Class
		''' <summary>
		''' One grid square: it draws its left and bottom edges, an optional circle, and either
		''' centred text or a centred picture.
		''' </summary>
		Private Class Cell
			Implements ICloneable

#Region "Private Vars"
			Private _columnIndex As Integer
			Private _rowIndex As Integer
			Private _width As Integer
			Private _height As Integer
			Private _left As Integer
			Private _top As Integer
			Private _text As String = String.Empty
			Private _font As Font
			Private _color As Color
			''' <summary>
			''' When set, Draw paints nothing for this cell: no borders, text or picture.
			''' </summary>
			Private _cellHidden As Boolean
			Private _borderHidden As Boolean
			Private _hasCircle As Boolean
			Private _picture As New XPicture
#End Region

#Region "Public Properties"
			Public Property ColumnIndex() As Integer
				Get
					Return _columnIndex
				End Get
				Set(ByVal newValue As Integer)
					_columnIndex = newValue
				End Set
			End Property
			Public Property RowIndex() As Integer
				Get
					Return _rowIndex
				End Get
				Set(ByVal newValue As Integer)
					_rowIndex = newValue
				End Set
			End Property
			Public Property Width() As Integer
				Get
					Return _width
				End Get
				Set(ByVal newValue As Integer)
					_width = newValue
				End Set
			End Property
			Public Property Height() As Integer
				Get
					Return _height
				End Get
				Set(ByVal newValue As Integer)
					_height = newValue
				End Set
			End Property
			Public Property Left() As Integer
				Get
					Return _left
				End Get
				Set(ByVal newValue As Integer)
					_left = newValue
				End Set
			End Property
			Public Property Top() As Integer
				Get
					Return _top
				End Get
				Set(ByVal newValue As Integer)
					_top = newValue
				End Set
			End Property
			Public Property Text() As String
				Get
					Return _text
				End Get
				Set(ByVal newValue As String)
					_text = newValue
				End Set
			End Property
			Public Property Font() As Font
				Get
					Return _font
				End Get
				Set(ByVal newValue As Font)
					_font = newValue
				End Set
			End Property
			Public Property Color() As Color
				Get
					Return _color
				End Get
				Set(ByVal newValue As Color)
					_color = newValue
				End Set
			End Property
			Public Property CellHidden() As Boolean
				Get
					Return _cellHidden
				End Get
				Set(ByVal newValue As Boolean)
					_cellHidden = newValue
				End Set
			End Property
			Public Property BorderHidden() As Boolean
				Get
					Return _borderHidden
				End Get
				Set(ByVal newValue As Boolean)
					_borderHidden = newValue
				End Set
			End Property
			Public Property HasCircle() As Boolean
				Get
					Return _hasCircle
				End Get
				Set(ByVal newValue As Boolean)
					_hasCircle = newValue
				End Set
			End Property
			Public Property Picture() As XPicture
				Get
					Return _picture
				End Get
				Set(ByVal newValue As XPicture)
					_picture = newValue
				End Set
			End Property
#End Region

#Region "Public Subs"
			''' <summary>
			''' Keeps a picture centred horizontally. For example, a cell at left 104 with width 40
			''' and a 20-wide image places the image at 104 + 20 - 10 = 114.
			''' </summary>
			Public Sub SetLocationLeft(ByVal left As Integer)
				Me.Left = left
				If Picture.Image IsNot Nothing Then
					Picture.Left = Me.Left + (Me.Width \ 2) - (Picture.Width \ 2)
				End If
			End Sub
			''' <summary>
			''' The vertical counterpart of SetLocationLeft: the picture is centred inside the
			''' cell's height.
			''' </summary>
			Public Sub SetLocationTop(ByVal top As Integer)
				Me.Top = top
				If Picture.Image IsNot Nothing Then
					Picture.Top = Me.Top + (Me.Height \ 2) - (Picture.Height \ 2)
				End If
			End Sub
			''' <summary>
			''' Moves the picture by the same amount instead of recentring it, which keeps the
			''' centring done by SetLocationLeft.
			''' </summary>
			Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
				Left += leftAdjustment
				If Picture.Image IsNot Nothing Then
					Picture.Left += leftAdjustment
				End If
			End Sub
			Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
				Top += topAdjustment
				If Picture.Image IsNot Nothing Then
					Picture.Top += topAdjustment
				End If
			End Sub
			Public Sub Refresh(ByVal font As Font, ByVal color As Color)
				Me.Font = font
				Me.Color = color
			End Sub
			''' <summary>
			''' Takes the image's own size, so centring uses the real image size, and clears Text
			''' because Draw shows either the picture or the text, never both.
			''' </summary>
			Public Sub AddPicture(ByVal newImage As Image)
				Picture.Width = newImage.Width
				Picture.Height = newImage.Height
				Picture.Image = newImage
				Text = String.Empty
			End Sub
			''' <summary>
			''' Model coordinates map to the view as value * zoom - offset. The argument checks run
			''' before anything is drawn, so a null graphics or format throws even for hidden cells.
			''' </summary>
			Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
				If Not Graphics Is Nothing Then
					If Not MyStringFormat Is Nothing Then
						If Not CellHidden Then
							' Each cell draws only its left and bottom edges; the table's
							' DrawBorder adds the outer right and top edges, which completes the
							' grid.
							If Not BorderHidden Then
								DrawLeftBorder(Graphics, OffsetLeft, OffsetTop, Zoom)
								DrawBottomBorder(Graphics, OffsetLeft, OffsetTop, Zoom)
							End If
							If HasCircle Then
								DrawCircle(Graphics, OffsetLeft, OffsetTop, Zoom)
							End If
							' The font is scaled by zoom and then disposed, so the text keeps its
							' size relative to the cell at any zoom.
							If Picture.Image Is Nothing Then
								Dim bgBrush As New SolidBrush(_color)
								Dim scaledFont As New Font(Font.Name, Font.Size * Zoom, Font.Style)
								Dim viewLeft As Single = Me.Left * Zoom - OffsetLeft
								Dim viewTop As Single = Me.Top * Zoom - OffsetTop
								Dim viewWidth As Single = Me.Width * Zoom
								Dim viewHeight As Single = Me.Height * Zoom
								Dim rect As New RectangleF(viewLeft, viewTop, viewWidth, viewHeight)
								' Works on a clone so that centring the text does not change the
								' caller's StringFormat, which is shared by every cell.
								Dim stringFormatCopy As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
								stringFormatCopy.Alignment = StringAlignment.Center
								stringFormatCopy.LineAlignment = StringAlignment.Center
								Graphics.DrawString(Text, scaledFont, bgBrush, rect, stringFormatCopy)
								bgBrush.Dispose()
								scaledFont.Dispose()
								stringFormatCopy.Dispose()
							Else
								Picture.Draw(Graphics, Zoom, OffsetLeft, OffsetTop)
							End If
						End If
					Else
						Throw New ArgumentNullException("stringFormat")
					End If
				Else
					Throw New ArgumentNullException("graphics")
				End If
			End Sub
			Public Sub DrawLeftBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
				If Not Graphics Is Nothing Then
					Dim pen As Pen
					' The border pen grows with zoom, so lines keep their look at any scale.
					Dim width As Single = 1 * Zoom
					pen = New Pen(Color.Black, width)
					Dim x1 As Single = Me.Left * Zoom - offsetLeft
					Dim x2 As Single = Me.Left * Zoom - offsetLeft
					Dim y1 As Single = Me.Top * Zoom - offsetTop
					Dim y2 As Single = (Me.Top + Me.Height) * Zoom - offsetTop
					Graphics.DrawLine(pen, x1, y1, x2, y2)
					pen.Dispose()
				Else
					Throw New ArgumentNullException("graphics")
				End If
			End Sub
			Public Sub DrawBottomBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
				If Not Graphics Is Nothing Then
					Dim pen As Pen
					Dim width As Single = 1 * Zoom
					pen = New Pen(Color.Black, width)
					Dim x1 As Single = Me.Left * Zoom - offsetLeft
					Dim x2 As Single = (Me.Left + Me.Width) * Zoom - offsetLeft
					Dim y1 As Single = (Me.Top + Me.Height) * Zoom - offsetTop
					Dim y2 As Single = (Me.Top + Me.Height) * Zoom - offsetTop
					Graphics.DrawLine(pen, x1, y1, x2, y2)
					pen.Dispose()
				Else
					Throw New ArgumentNullException("graphics")
				End If
			End Sub
			''' <summary>
			''' Uses the cell's text colour, so ApplyFontColorChange also recolours the circles. The
			''' pen has the default width of 1 and is not scaled by zoom.
			''' </summary>
			Public Sub DrawCircle(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
				If Not Graphics Is Nothing Then
					Dim myCirclePen As New Pen(_color)
					' The inset is in model units, before zoom. A 40-unit cell gives an ellipse 40
					' - 6 = 34 wide at zoom 1, or 68 at zoom 2.
					Const paddingFromBorders As Integer = 3
					Dim viewLeft, viewTop, viewWidth, viewHeight As Integer
					viewLeft = CInt((Me.Left + paddingFromBorders) * Zoom - OffsetLeft)
					viewTop = CInt((Me.Top + paddingFromBorders) * Zoom - OffsetTop)
					viewWidth = CInt((Me.Width - (paddingFromBorders * 2)) * Zoom)
					viewHeight = CInt((Me.Height - (paddingFromBorders * 2)) * Zoom)
					Dim rect As New Rectangle(viewLeft, viewTop, viewWidth, viewHeight)
					graphics.DrawEllipse(myCirclePen, rect)
					myCirclePen.Dispose()
				Else
					Throw New ArgumentNullException("graphics")
				End If
			End Sub
#End Region

#Region "Interface Methods"
			''' <summary>
			''' The font reference stays shared, but the picture is cloned so that moving the copy's
			''' picture does not move the original's.
			''' </summary>
			Public Function Clone() As Object Implements System.ICloneable.Clone
				Dim newObject As Cell = DirectCast(MemberwiseClone(), Cell)
				newObject.Picture = DirectCast(Picture.Clone(), XPicture)
				Return newObject
			End Function
#End Region

		End Class
#End Region

#Region "Public Subs"
		Public Sub New()
		End Sub
		''' <summary>
		''' Clears first so a second ApplyValues call starts from an empty grid. Cells are created
		''' row by row, so cells(r * numberOfColumns + c) is at row r, column c.
		''' </summary>
		Private Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
			_columns.Clear()
			_rows.Clear()
			_cells.Clear()
			Dim column As Column
			Dim row As Row
			Dim cell As Cell
			Dim rowIndex, columnIndex As Integer
			For i As Integer = 0 To numberOfColumns - 1
				column = New Column
				_columns.Add(column)
			Next
			For i As Integer = 0 To numberOfRows - 1
				row = New Row
				_rows.Add(row)
			Next
			For rowIndex = 0 To _rows.Count - 1
				For columnIndex = 0 To _columns.Count - 1
					cell = New Cell
					cell.RowIndex = rowIndex
					_rows(rowIndex).Cells.Add(cell)
					cell.ColumnIndex = columnIndex
					_columns(columnIndex).Cells.Add(cell)
					_cells.Add(cell)
				Next
			Next
		End Sub
		''' <summary>
		''' Builds one row more than the puzzle square. For 3x3 that extra row holds cells 9 to 11:
		''' 9 is hidden, 10 shows the operation sign with no border, and 11 shows the solution in a
		''' circle. A trail size that matches neither case leaves the grid unbuilt.
		''' </summary>
		Public Sub ApplyValues(ByVal valueSet As SecretTrailsValueSet)
			Select Case valueSet.TrailSize
				Case SecretTrailsTrailSizeEnumeration.ThreeXThree
					Build(3, 4)
					_cells(9).CellHidden = True
					_cells(10).BorderHidden = True
					' The trail indices must point into the cells built just above, because
					' DrawTrail reads _cells(_trail(i)) directly.
					_trail = valueSet.AcquireTrail()
					_cells(11).Text = CStr(valueSet.Solution)
					' Circles the start of the trail; the solution cell, circled next, is the end
					' point.
					_cells(valueSet.AcquireTrail()(0)).HasCircle = True
					_cells(11).HasCircle = True
					If valueSet.Operation = SecretTrailsOperationEnumeration.Addition Then
						_cells(10).AddPicture(My.Resources.Addition)
					Else
						_cells(10).AddPicture(My.Resources.Subtraction)
					End If
				' Same layout with 4 columns and 5 rows: cells 16 and 17 are hidden, 18 holds the
				' operation sign, and 19 holds the solution.
				Case SecretTrailsTrailSizeEnumeration.FourXFour
					Build(4, 5)
					_cells(16).CellHidden = True
					_cells(17).CellHidden = True
					_cells(18).BorderHidden = True
					_trail = valueSet.AcquireTrail()
					_cells(19).Text = CStr(valueSet.Solution)
					_cells(valueSet.AcquireTrail()(0)).HasCircle = True
					_cells(19).HasCircle = True
					If valueSet.Operation = SecretTrailsOperationEnumeration.Addition Then
						_cells(18).AddPicture(My.Resources.Addition)
					Else
						_cells(18).AddPicture(My.Resources.Subtraction)
					End If
			End Select
		End Sub
		''' <summary>
		''' Needs ApplyValues first: the text goes into existing cells and the spacing divides by
		''' the row and column counts.
		''' </summary>
		Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer, ByVal valueSet As SecretTrailsValueSet)
			MyColor = color
			Me.KeyColor = keyColor
			' Values go to cells by position in row-major order, so value i lands in row i \
			' columnCount and column i Mod columnCount.
			For i As Integer = 0 To valueSet.Values.Count - 1
				_cells(i).Text = MathResourceStudio5.MyMath.Utilities.NumberToCurrentCultureFormat(valueSet.Values(i))
			Next
			' With cellSize 40 on a 3x4 grid, Height = 160 and Width = 120, so the spacing below
			' comes back to 40 for each row and column.
			Height = _rows.Count * cellSize
			Width = _columns.Count * cellSize
			Dim columnSpacing As Integer
			Dim rowSpacing As Integer
			' Integer division by a zero count throws; catching it leaves the spacing at 0 when no
			' grid has been built.
			Try
				columnSpacing = Width \ _columns.Count
			Catch ex As System.DivideByZeroException
			End Try
			Try
				rowSpacing = Height \ _rows.Count
			Catch ex As System.DivideByZeroException
			End Try
			For Each cell As Cell In _cells
				cell.Width = columnSpacing
				cell.Height = rowSpacing
				cell.Refresh(font, color)
			Next
		End Sub
		''' <summary>
		''' Needs Refresh first, since the column spacing comes from Width and the picture centring
		''' comes from each cell's Width.
		''' </summary>
		Public Sub SetLocationLeft(ByVal left As Integer)
			' With left 100, width 120 and 3 columns, the grid starts at 104 and the columns at
			' 104, 144 and 184.
			Dim padding As Integer = 4
			Me.Left = left + padding
			For Each row As Row In _rows
				row.SetLocationLeft(Me.Left)
			Next
			Dim columnLeft As Integer = Me.Left
			Dim columnSpacing As Integer
			Try
				columnSpacing = Me.Width \ _columns.Count
			Catch ex As System.DivideByZeroException
			End Try
			For Each column As Column In _columns
				column.SetLocationLeft(columnLeft)
				columnLeft += columnSpacing
			Next
			' Cells take their column's left edge through ColumnIndex, which also recentres any
			' picture.
			For Each cell As Cell In _cells
				cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
			Next
		End Sub
		''' <summary>
		''' No padding is added vertically. Rows step down by Height \ rowCount, and each cell takes
		''' its row's top.
		''' </summary>
		Public Sub SetLocationTop(ByVal top As Integer)
			Me.Top = top
			For Each column As Column In _columns
				column.SetLocationTop(Me.Top)
			Next
			Dim rowTop As Integer = Me.Top
			Dim rowSpacing As Integer
			Try
				rowSpacing = Me.Height \ _rows.Count
			Catch ex As System.DivideByZeroException
			End Try
			For Each row As Row In _rows
				row.SetLocationTop(rowTop)
				rowTop += rowSpacing
			Next
			For Each cell As Cell In _cells
				cell.SetLocationTop(_rows(cell.RowIndex).Top)
			Next
		End Sub
		''' <summary>
		''' Rows, columns and cells all shift by the same delta, so their positions relative to each
		''' other stay as SetLocationLeft set them.
		''' </summary>
		Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			Me.Left += leftAdjustment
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
			Me.Top += topAdjustment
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
		''' Updates every cell's colour, which Draw uses for text and circles; the trail keeps its
		''' separate key colour.
		''' </summary>
		Public Sub ApplyFontColorChange(ByVal newColor As Color)
			_myColor = newColor
			For Each cell As Cell In _cells
				cell.Color = newColor
			Next
		End Sub
		''' <summary>
		''' Only stored; DrawTrail reads it the next time it paints.
		''' </summary>
		Public Sub ApplyKeyColorChange(ByVal newColor As Color)
			_keyColor = newColor
		End Sub
		''' <summary>
		''' The trail is painted first, so the cell text, circles and borders appear on top of it.
		''' It is drawn only when drawKey is True.
		''' </summary>
		Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
			If drawKey Then
				DrawTrail(graphics, offsetLeft, offsetTop, zoom)
			End If
			For Each cell As Cell In _cells
				cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
			Next
			DrawBorder(graphics, offsetLeft, offsetTop, zoom)
		End Sub
		''' <summary>
		''' Draws only the outer right and top edges, the two that the cells' own left and bottom
		''' lines do not cover.
		''' </summary>
		Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
			If Not Graphics Is Nothing Then
				Dim pen As Pen
				Dim width As Single = 1 * Zoom
				pen = New Pen(Color.Black, width)
				Dim x1 As Single = (Me.Left + Me.Width) * Zoom - offsetLeft
				Dim x2 As Single = (Me.Left + Me.Width) * Zoom - offsetLeft
				Dim y1 As Single = Me.Top * Zoom - offsetTop
				Dim y2 As Single = (Me.Top + Me.Height) * Zoom - offsetTop
				Graphics.DrawLine(pen, x1, y1, x2, y2)
				x1 = Me.Left * Zoom - offsetLeft
				x2 = (Me.Left + Me.Width) * Zoom - offsetLeft
				y1 = Me.Top * Zoom - offsetTop
				y2 = Me.Top * Zoom - offsetTop
				Graphics.DrawLine(pen, x1, y1, x2, y2)
				pen.Dispose()
			Else
				Throw New ArgumentNullException("graphics")
			End If
		End Sub
		''' <summary>
		''' Needs ApplyValues first so that _trail is set, and needs the layout calls first so that
		''' the cell centres are final.
		''' </summary>
		Public Sub DrawTrail(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
			If Not Graphics Is Nothing Then
				Dim cell As Cell
				Dim x, y As Integer
				Dim trailPoint As Point
				Dim trailPoints() As Point = Nothing
				For i As Integer = 0 To _trail.Length - 1
					cell = _cells(_trail(i))
					' Uses the cell centre. With left 104, width 40 and zoom 1, x is 124 minus
					' offsetLeft.
					x = CInt((cell.Left + (cell.Width \ 2)) * zoom) - offsetLeft
					y = CInt((cell.Top + (cell.Height \ 2)) * zoom) - offsetTop
					trailPoint = New Point(x, y)
					' The array grows by one slot per trail cell and keeps the earlier points, so
					' it ends up the same length as _trail.
					ReDim Preserve trailPoints(i)
					trailPoints(i) = trailPoint
				Next
				Dim g As New System.Drawing.Drawing2D.GraphicsPath
				' AddLines joins the points in trail order into one connected polyline; round
				' anchors mark both ends.
				g.AddLines(trailPoints)
				Dim myPen As New Pen(_keyColor, 2 * zoom)
				myPen.StartCap = Drawing2D.LineCap.RoundAnchor
				myPen.EndCap = Drawing2D.LineCap.RoundAnchor
				graphics.DrawPath(myPen, g)
				myPen.Dispose()
				g.Dispose()
			Else
				Throw New ArgumentNullException("graphics")
			End If
		End Sub
#End Region

#Region "Interface Methods"
		''' <summary>
		''' MemberwiseClone copies the sizes, colours and position and shares the _trail array
		''' reference; the row, column and cell lists are rebuilt from clones so that layout changes
		''' on the copy leave the original alone.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim newObject As SecretTrailsTable = DirectCast(MemberwiseClone(), SecretTrailsTable)

			Dim newColumns As New TCollection(Of Column)
			For Each column As Column In Me._columns
				newColumns.Add(DirectCast(column.Clone(), Column))
			Next
			newObject._columns = newColumns

			Dim newRows As New TCollection(Of Row)
			For Each row As Row In Me._rows
				newRows.Add(DirectCast(row.Clone(), Row))
			Next
			newObject._rows = newRows

			Dim newCells As New TCollection(Of Cell)
			For Each cell As Cell In Me._cells
				newCells.Add(DirectCast(cell.Clone(), Cell))
			Next
			newObject._cells = newCells

			Return newObject
		End Function
#End Region

	End Class
End Namespace
