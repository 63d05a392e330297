' Lays out and draws a fact family as a five-row grid. Row 0 holds a single triangle cell with the
' two operands at its base corners and the result at its apex. Rows 1 to 4 each hold a five-cell
' equation whose number cells are boxed answer-key cells. Build creates the rows, ApplyItems fills
' their text, Refresh sizes every row and cell from a font, and the SetLocation methods place
' them, while Draw only renders what those steps stored. Positions and sizes are in unzoomed
' units, and every draw routine multiplies by zoom and subtracts the offsets.
Namespace BasicNumberOperations
Public Class FactFamiliesTable
    Implements System.ICloneable

#Region "Private"
    ''' <summary>
    ''' ApplyItems and Refresh index rows 0 to 4 and cells 0 to 4 directly, so they rely on the
    ''' exact shape Build creates.
    ''' </summary>
    Private Rows As ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Row)
#End Region

    Public Sub New()
        Me.Rows = New ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Row)
    End Sub

#Region "Properties - Public"

    Private _visible As Boolean = True
    Public Property Visible() As Boolean
        Get
            Return Me._visible
        End Get
        Set(ByVal Value As Boolean)
            Me._visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Set only by Refresh, and always a multiple of 5; the exercise reads it for its inner and
    ''' outer width.
    ''' </summary>
    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return Me._width
        End Get
        Set(ByVal Value As Integer)
            Me._width = Value
        End Set
    End Property

    ''' <summary>
    ''' Set only by Refresh; it counts six cell units because row 0 is twice the height of the
    ''' others.
    ''' </summary>
    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return Me._height
        End Get
        Set(ByVal Value As Integer)
            Me._height = Value
        End Set
    End Property

    ''' <summary>
    ''' Includes the 4-unit margin added in SetLocationLeft, so it sits 4 units right of the value
    ''' the caller passed.
    ''' </summary>
    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return Me._left
        End Get
        Set(ByVal Value As Integer)
            Me._left = Value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return Me._top
        End Get
        Set(ByVal Value As Integer)
            Me._top = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored by Refresh and ApplyTextColorChange; cells draw with their own TextColor, not this
    ''' value.
    ''' </summary>
    Private _myColor As Color
    Public Property MyColor() As Color
        Get
            Return Me._myColor
        End Get
        Set(ByVal Value As Color)
            Me._myColor = Value
        End Set
    End Property


#End Region

#Region "Methods - Create - Public"
    ''' <summary>
    ''' Clearing and recreating the rows discards their sizes, positions and fonts, so Refresh and
    ''' both SetLocation calls must run again before Draw.
    ''' </summary>
    Public Sub Build()
        Me.Rows.Clear()
        Dim row As Row = Nothing
        For y As Integer = 0 To 4 Step 1
             Select Case y 
                 Case 0 
                     ' A single cell with hasBorderedCells False, which the Row constructor turns
                     ' into the triangle cell.
                     row = New Row(1, False)
                 Case Else 
                     ' Five cells: the Row constructor makes cells 0, 2 and 4 bordered key cells
                     ' for the numbers, and leaves cells 1 and 3 plain for the operator and the
                     ' equals sign.
                     row = New Row(5, True)
             End Select 
            row.Index = y
            Me.Rows.Add(row)
        Next y
    End Sub
    ''' <summary>
    ''' Fills the triangle first and then the four equations; values become text when assigned to
    ''' the string properties.
    ''' </summary>
    Public Sub ApplyItems(ByVal valueSet As FactFamiliesValueSet)
        Dim keyValueString As String = String.Empty
        'Main values
        Me.Rows(0).Cells(0).TriangleLeft = valueSet.Value1
        Me.Rows(0).Cells(0).TriangleRight = valueSet.Value2
        Me.Rows(0).Cells(0).TriangleTop = valueSet.ValueResult

        ' A type of 0 selects addition and subtraction, and any other value selects multiplication
        ' and division.
        If valueSet.FactFamilyType = 0 Then
            Me.ApplyAdditionSubtraction(valueSet.Value1, valueSet.Value2, valueSet.ValueResult)
        Else
            Me.ApplyMultiplicationDivision(valueSet.Value1, valueSet.Value2, valueSet.ValueResult)
        End If
    End Sub
    ''' <summary>
    ''' Example: value1 3, value2 4, result 7 gives "3 + 4 = 7", "4 + 3 = 7", "7 - 3 = 4" and "7 - 4
    ''' = 3", with every number in a key cell at position 0, 2 or 4.
    ''' </summary>
    Public Sub ApplyAdditionSubtraction(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer)
        Me.Rows(1).Cells(0).Text = value1
        Me.Rows(1).Cells(1).Text = "+"
        Me.Rows(1).Cells(2).Text = value2
        Me.Rows(1).Cells(3).Text = "="
        Me.Rows(1).Cells(4).Text = result

        ' The second equation swaps the operands, which shows that the operation is commutative.
        Me.Rows(2).Cells(0).Text = value2
        Me.Rows(2).Cells(1).Text = "+"
        Me.Rows(2).Cells(2).Text = value1
        Me.Rows(2).Cells(3).Text = "="
        Me.Rows(2).Cells(4).Text = result

        ' The last two rows start from the result and take away each operand in turn, giving back
        ' the other one.
        Me.Rows(3).Cells(0).Text = result
        Me.Rows(3).Cells(1).Text = "-"
        Me.Rows(3).Cells(2).Text = value1
        Me.Rows(3).Cells(3).Text = "="
        Me.Rows(3).Cells(4).Text = value2

        Me.Rows(4).Cells(0).Text = result
        Me.Rows(4).Cells(1).Text = "-"
        Me.Rows(4).Cells(2).Text = value2
        Me.Rows(4).Cells(3).Text = "="
        Me.Rows(4).Cells(4).Text = value1

    End Sub
    ''' <summary>
    ''' Uses the same layout as ApplyAdditionSubtraction, with the operator symbols taken from
    ''' GetOperand for indices 2 and 3 instead of literals.
    ''' </summary>
    Public Sub ApplyMultiplicationDivision(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer)
        Dim operator1 As String = ZallaLor.MathResourceStudio5.MyMath.Utilities.GetOperand(2)
        Dim operator2 As String = ZallaLor.MathResourceStudio5.MyMath.Utilities.GetOperand(3)

        Me.Rows(1).Cells(0).Text = value1
        Me.Rows(1).Cells(1).Text = operator1
        Me.Rows(1).Cells(2).Text = value2
        Me.Rows(1).Cells(3).Text = "="
        ' Example: 3, 4 and 12 give "3 op1 4 = 12" and "4 op1 3 = 12" here and in row 2, then "12
        ' op2 3 = 4" and "12 op2 4 = 3" in rows 3 and 4.
        Me.Rows(1).Cells(4).Text = result

        Me.Rows(2).Cells(0).Text = value2
        Me.Rows(2).Cells(1).Text = operator1
        Me.Rows(2).Cells(2).Text = value1
        Me.Rows(2).Cells(3).Text = "="
        Me.Rows(2).Cells(4).Text = result

        Me.Rows(3).Cells(0).Text = result
        Me.Rows(3).Cells(1).Text = operator2
        Me.Rows(3).Cells(2).Text = value1
        Me.Rows(3).Cells(3).Text = "="
        Me.Rows(3).Cells(4).Text = value2

        Me.Rows(4).Cells(0).Text = result
        Me.Rows(4).Cells(1).Text = operator2
        Me.Rows(4).Cells(2).Text = value2
        Me.Rows(4).Cells(3).Text = "="
        Me.Rows(4).Cells(4).Text = value1
    End Sub

    ''' <summary>
    ''' The font must not be Nothing, because its Size drives every dimension. One cell unit is
    ''' three times the font size: at size 12 the unit is 36, the width is 180 and the height is
    ''' 216.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim sInput As String = "Input"
        Dim sOutput As String = "Output"
        Me.MyColor = color
      

        ' CInt is applied before multiplying by 5, so Width is always divisible by 5 and
        ' Row.Refresh can split it into five fields with no remainder.
        Me.Width = CInt(font.Size * 3) * 5
        Dim cellHeight As Integer = font.Size * 3
        ' The +1 makes room for row 0 at double height: 2 + 4 × 1 = 6 units, which equals the sum
        ' of the row heights stacked by SetLocationTop.
        Me.Height = (Me.Rows.Count + 1) * cellHeight
        For y As Integer = 0 To Rows.Count - 1 Step 1
            If y = 0 Then
                Me.Rows(y).Height = cellHeight * 2
            Else
                Me.Rows(y).Height = cellHeight
            End If
            ' Every row gets the full table width, and Row.Refresh divides it by its own cell
            ' count: 1 for the triangle row, 5 for the equation rows.
            Me.Rows(y).Width = Me.Width 
            ' Height and Width must be set before this call, because Row.Refresh derives every
            ' cell's size from them.
            Me.Rows(y).Refresh(font, color, keyColor)
        Next y
    End Sub

    ''' <summary>
    ''' Changes only the key colour, so sizes, fonts and positions set earlier stay valid.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
        For Each row As Row In Me.Rows
            row.RefreshKeyColor(keyColor)
        Next
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
        Dim currentLeft As Integer
        ' Example: left 50 puts the table and every row at 54, and each row then places its cells
        ' left to right from there.
        Dim margin As Integer = 4
        Me.Left = left + margin
        For Each row As Row In Me.Rows
            row.SetLocationLeft(Me.Left)
        Next
        currentLeft = Me.Left
    End Sub

    ''' <summary>
    ''' Rows are stacked using the heights set by Refresh. Example: top 0 and font 12 place the rows
    ''' at 0, 72, 108, 144 and 180.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Dim currentTop As Integer = top
        For Each row As Row In Me.Rows
            row.SetLocationTop(currentTop)
            currentTop += row.Height
        Next
    End Sub

    ''' <summary>
    ''' Shifts the table, its rows and their cells by the same delta without recomputing widths, so
    ''' the relative layout is kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        For Each row As Row In Me.Rows
            row.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub
    ''' <summary>
    ''' Moves the table, its rows and their cells by the same amount, so stacked row tops keep their
    ''' spacing.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        For Each Row As Row In Me.Rows
            Row.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Only TextColor changes on each cell; key cells keep their KeyColor, so key numbers stay in
    ''' their own colour.
    ''' </summary>
    Public Sub ApplyTextColorChange(ByVal newColor As System.Drawing.Color)
        Me.MyColor = newColor
        For Each row As Row In Me.Rows
            row.ApplyTextColorChange(newColor)
        Next
    End Sub

#End Region

#Region "Methods - Draw - Public"

    ''' <summary>
    ''' Draws all rows in order and does not read Visible, so callers decide whether to draw.
    ''' </summary>
    Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        For Each row As Row In Me.Rows
            row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
    End Sub

#End Region

#Region "ICloneable"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the size, position and colour values; the collection reference is
        ' then replaced with Rows.Clone, so the copy does not hold this table's collection object.
        Dim sis As FactFamiliesTable = MemberwiseClone()
        sis.Rows = Me.Rows.Clone
        Return sis
    End Function

#End Region

        ''' <summary>
        ''' A horizontal strip of cells: it decides their widths and places them side by side, while
        ''' every cell's height and top copy the row's.
        ''' </summary>
        Private Class Row
            Implements System.ICloneable

            ''' <summary>
            ''' With bordered cells, positions 0, 2 and 4 become boxed key cells and positions 1 and
            ''' 3 stay plain. Without them, every cell becomes a triangle cell, which Build uses for
            ''' its one-cell row 0.
            ''' </summary>
            Public Sub New(ByVal numberOfCells As Integer, ByVal hasBorderedCells As Boolean)
                Dim cell As Cell
                For x As Integer = 0 To numberOfCells - 1 Step 1
                    cell = New Cell
                    cell.Index = x
                    If hasBorderedCells = True Then
                        Select Case x
                            Case 0, 2, 4
                                cell.HasBorder = True
                                cell.IsKey = True
                        End Select
                    Else
                        cell.HasTriangle = True
                    End If
                    Me.Cells.Add(cell)
                Next x
            End Sub
#Region "PROPERTIES - Public"
            Private _index As Integer
            Public Property Index() As Integer
                Get
                    Return Me._index
                End Get
                Set(ByVal Value As Integer)
                    Me._index = Value
                End Set
            End Property

            Private _width As Integer
            Public Property Width() As Integer
                Get
                    Return Me._width
                End Get
                Set(ByVal Value As Integer)
                    Me._width = Value
                End Set
            End Property

            Private _left As Integer
            Public Property Left() As Integer
                Get
                    Return Me._left
                End Get
                Set(ByVal Value As Integer)
                    Me._left = Value
                End Set
            End Property

            Private _top As Integer
            Public Property Top() As Integer
                Get
                    Return Me._top
                End Get
                Set(ByVal Value As Integer)
                    Me._top = Value
                End Set
            End Property


            Private _height As Integer
            Public Property Height() As Integer
                Get
                    Return Me._height
                End Get
                Set(ByVal Value As Integer)
                    Me._height = Value
                End Set
            End Property

            ''' <summary>
            ''' Created when the field is declared, so the constructor can add cells before any
            ''' property is set.
            ''' </summary>
            Private _cells As New ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Cell)
            Public Property Cells() As ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Cell)
                Get
                    Return Me._cells
                End Get
                Set(ByVal Value As ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of Cell))
                    Me._cells = Value
                End Set
            End Property
#End Region


            ''' <summary>
            ''' Example: width 180 with five cells gives a field of 36, number cells of 42 and
            ''' operator cells of 27. The total is 180, since 3(f + 6) + 2(f − 9) = 5f. A one-cell
            ''' row of width 180 gets a field of 180, and its cell at index 0 gets 186.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
                Dim cellTriangleWidth As Integer
                Dim cellWidth As Integer
                ' Integer division; the widths add up exactly to the row width because the table
                ' always passes a multiple of 5.
                Dim cellField As Integer = Me.Width \ Me.Cells.Count
                cellTriangleWidth = cellField + 6
                cellWidth = cellField - 9

                For Each Cell As Cell In Me.Cells
                    ' Every cell takes the full row height, so triangle cells are twice as tall as
                    ' equation cells.
                    Cell.Height = Me.Height
                    Select Case Cell.Index
                        Case 0, 2, 4
                            Cell.Width = cellTriangleWidth
                        Case Else
                            Cell.Width = cellWidth
                    End Select
                    ' Each cell keeps a reference to the same font; it scales its own copy only
                    ' while drawing.
                    Cell.Refresh(font, color, keyColor)
                Next
            End Sub

            Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
                For Each cell As Cell In Me.Cells
                    cell.RefreshKeyColor(keyColor)
                Next
            End Sub

            Public Sub ApplyTextColorChange(ByVal newColor As System.Drawing.Color)
                For Each cell As Cell In Me.Cells
                    cell.TextColor = newColor
                Next
            End Sub

            ''' <summary>
            ''' Cells are placed one after another using widths from Refresh. Example: widths 42,
            ''' 27, 42, 27 and 42 starting at 54 put the cells at 54, 96, 123, 165 and 192.
            ''' </summary>
            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
                Dim currentLeft As Integer = left
                For Each Cell As Cell In Cells
                    Cell.SetLocationLeft(currentLeft)
                    currentLeft += Cell.Width
                Next
            End Sub

            ''' <summary>
            ''' Every cell shares the row's top, so text is centred in the row's own height.
            ''' </summary>
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
                For Each Cell As Cell In Cells
                    Cell.SetLocationTop(top)
                Next
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
                For Each Cell As Cell In Me.Cells
                    Cell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationTop(topAdjustment)
                Next
            End Sub


#Region "METHODS - Draw - Public"

            Public Sub Draw(ByVal graphics As Graphics, _
                            ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, _
                            ByVal zoom As Single, _
                            ByVal myStringFormat As StringFormat, _
                            ByVal drawKey As Boolean)
                ' Checks graphics before any cell draws, so a null Graphics fails without drawing
                ' part of the row.
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                For Each Cell As Cell In Me.Cells
                    Cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Next
            End Sub

#End Region

#Region "ICloneable"

            Public Function Clone() As Object Implements System.ICloneable.Clone
                ' MemberwiseClone keeps the size and position values, and the cell collection
                ' reference is replaced with Cells.Clone, so the copy does not hold this row's
                ' collection object.
                Dim sis As Row = MemberwiseClone()
                sis.Cells = Me.Cells.Clone
                Return sis
            End Function

#End Region

        End Class
        ''' <summary>
        ''' Holds either one equation token in Text or three triangle labels, plus the flags that
        ''' choose how Draw renders it; positions and sizes are in unzoomed units.
        ''' </summary>
        Private Class Cell
            Implements System.ICloneable

            Public Sub New()
                Me.TextColor = Color.Black
                Me.KeyColor = Color.Red
                Me.BackgroundColor = Color.White
            End Sub

#Region "Properties - Public"
            Private _index As Integer
            Public Property Index() As Integer
                Get
                    Return Me._index
                End Get
                Set(ByVal Value As Integer)
                    Me._index = Value
                End Set
            End Property


            Private _width As Integer
            Public Property Width() As Integer
                Get
                    Return Me._width
                End Get
                Set(ByVal Value As Integer)
                    Me._width = Value
                End Set
            End Property

            Private _height As Integer
            Public Property Height() As Integer
                Get
                    Return Me._height
                End Get
                Set(ByVal Value As Integer)
                    Me._height = Value
                End Set
            End Property

            Private _left As Integer
            Public Property Left() As Integer
                Get
                    Return Me._left
                End Get
                Set(ByVal Value As Integer)
                    Me._left = Value
                End Set
            End Property

            Private _top As Integer
            Public Property Top() As Integer
                Get
                    Return Me._top
                End Get
                Set(ByVal Value As Integer)
                    Me._top = Value
                End Set
            End Property

            ''' <summary>
            ''' Drawn only for cells without a triangle, by DrawLabels.
            ''' </summary>
            Private _text As String = String.Empty   'Default
            Public Property Text() As String
                Get
                    Return Me._text
                End Get
                Set(ByVal Value As String)
                    Me._text = Value
                End Set
            End Property
            ''' <summary>
            ''' The three triangle labels are drawn only for triangle cells: this one at the apex,
            ''' the left one at the bottom-left and the right one at the bottom-right.
            ''' </summary>
            Private _triangleTop As String = String.Empty   'Default
            Public Property TriangleTop() As String
                Get
                    Return Me._triangleTop
                End Get
                Set(ByVal Value As String)
                    Me._triangleTop = Value
                End Set
            End Property
            Private _triangleLeft As String = String.Empty   'Default
            Public Property TriangleLeft() As String
                Get
                    Return Me._triangleLeft
                End Get
                Set(ByVal Value As String)
                    Me._triangleLeft = Value
                End Set
            End Property
            Private _triangleRight As String = String.Empty   'Default
            Public Property TriangleRight() As String
                Get
                    Return Me._triangleRight
                End Get
                Set(ByVal Value As String)
                    Me._triangleRight = Value
                End Set
            End Property
            ''' <summary>
            ''' Remains Nothing until Refresh. DrawLabels and DrawTriangleLabels read its Name and
            ''' Size, so drawing before Refresh throws.
            ''' </summary>
            Private _font As Font
            Public Property Font() As Font
                Get
                    Return Me._font
                End Get
                Set(ByVal Value As Font)
                    Me._font = Value
                End Set
            End Property

            Private _textColor As Color = Color.Black 'Default
            Public Property TextColor() As Color
                Get
                    Return Me._textColor
                End Get
                Set(ByVal Value As Color)
                    Me._textColor = Value
                End Set
            End Property

            ''' <summary>
            ''' Colours the text of key cells, which is drawn only when the caller asks for the key.
            ''' </summary>
            Private _keyColor As Color = Color.Red 'Default
            Public Property KeyColor() As Color
                Get
                    Return Me._keyColor
                End Get
                Set(ByVal Value As Color)
                    Me._keyColor = Value
                End Set
            End Property

            Private _backgroundColor As Color = Color.White 'Default
            Public Property BackgroundColor() As Color
                Get
                    Return Me._backgroundColor
                End Get
                Set(ByVal Value As Color)
                    Me._backgroundColor = Value
                End Set
            End Property
            ''' <summary>
            ''' Set on cells 0, 2 and 4 of equation rows; their text is drawn only when drawKey is
            ''' True, in KeyColor rather than TextColor.
            ''' </summary>
            Private _isKey As Boolean
            Public Property IsKey() As Boolean
                Get
                    Return Me._isKey
                End Get
                Set(ByVal Value As Boolean)
                    Me._isKey = Value
                End Set
            End Property
            ''' <summary>
            ''' The border is drawn whether or not drawKey is set, so a sheet without the key shows
            ''' empty boxes where the numbers go.
            ''' </summary>
            Private _hasBorder As Boolean
            Public Property HasBorder() As Boolean
                Get
                    Return Me._hasBorder
                End Get
                Set(ByVal Value As Boolean)
                    Me._hasBorder = Value
                End Set
            End Property

            Private _hasTriangle As Boolean
            Public Property HasTriangle() As Boolean
                Get
                    Return Me._hasTriangle
                End Get
                Set(ByVal Value As Boolean)
                    Me._hasTriangle = Value
                End Set
            End Property
#End Region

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

            ''' <summary>
            ''' Keeps the font reference as passed; the drawing methods build a zoomed font from it
            ''' for each draw call.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
                Me.Font = font
                Me.TextColor = color
                Me.KeyColor = keyColor
             
            End Sub
            Public Sub RefreshKeyColor(ByVal keyColor As System.Drawing.Color)
                Me.KeyColor = keyColor
            End Sub


#Region "Draw - Sub - Public"

            Public Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                            ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, _
                            ByVal zoom As Single, _
                            ByVal myStringFormat As System.Drawing.StringFormat, _
                            ByVal drawKey As Boolean)
               
                ' Triangle cells draw their outline and then their labels; all other cells draw
                ' their text and, if bordered, their box.
                If HasTriangle = True Then
                    Me.DrawTriangle(graphics, offsetLeft, offsetTop, zoom)
                    Me.DrawTriangleLabels(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                Else
                    Me.DrawLabels(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
               
            End Sub

            Public Sub DrawLabels(ByVal graphics As System.Drawing.Graphics, _
                                   ByVal offsetLeft As Integer, _
                                   ByVal offsetTop As Integer, _
                                   ByVal zoom As Single, _
                                   ByVal myStringFormat As System.Drawing.StringFormat, _
                                   ByVal drawKey As Boolean)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
                Dim brush As SolidBrush = Nothing

                ' Calculate font for zoom
                Dim zoomFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                ' create the rectangle
                Dim rect As RectangleF
                ' Example: Left 100, Top 40, Width 42, Height 36, zoom 1.5 and offsets 20 and 10
                ' give a rectangle at (130, 50), 63 wide and 54 high.
                Dim left As Single = Me.Left * zoom - offsetLeft
                Dim top As Single = Me.Top * zoom - offsetTop
                Dim width As Single = Me.Width * zoom
                Dim height As Single = Me.Height * zoom
                rect = New RectangleF(left, top, width, height)

                ' Working on a clone leaves the caller's StringFormat alignment unchanged; the
                ' clone is disposed below.
                Dim cellFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
                cellFormat.Alignment = System.Drawing.StringAlignment.Center
                cellFormat.LineAlignment = System.Drawing.StringAlignment.Center
                ' If it's part of the operation, 
                If Me.IsKey = True Then
                    ' A key cell with drawKey False draws nothing and leaves brush as Nothing,
                    ' which is why Dispose below is guarded.
                    If drawKey = True Then
                        brush = New SolidBrush(Me.KeyColor)
                        graphics.DrawString(Me.Text, zoomFont, brush, rect, cellFormat)
                    End If
                Else
                    brush = New SolidBrush(Me.TextColor)
                    graphics.DrawString(Me.Text, zoomFont, brush, rect, cellFormat)
                End If
                ' Release resources
                If Not brush Is Nothing Then brush.Dispose()
                If Not zoomFont Is Nothing Then zoomFont.Dispose()
                cellFormat.Dispose()
                ' The border is drawn after the text and regardless of drawKey.
                If Me.HasBorder = True Then Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)
            End Sub

            Public Sub DrawBorder(ByVal graphics As System.Drawing.Graphics, _
                                  ByVal offsetLeft As Integer, _
                                  ByVal offsetTop As Integer, _
                                  ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                ' Pen width scales with zoom, one unit at zoom 1.
                Dim penThickness As Single = 1 * zoom
                Dim indentValue As Integer = 4
                Dim pen As Pen = New System.Drawing.Pen(System.Drawing.Color.Black, penThickness)
                ' Draws four lines inset 4 unzoomed units from each edge. Example: Left 100, Top
                ' 40, Width 42, Height 36 at zoom 1 with no offset give a box from (104, 44) to
                ' (138, 72).
                Dim x1 As Single = (Me.Left + indentValue) * zoom - offsetLeft
                Dim x2 As Single = (Me.Left + indentValue) * zoom - offsetLeft
                Dim y1 As Single = (Me.Top + indentValue) * zoom - offsetTop
                Dim y2 As Single = (Me.Top + Me.Height - indentValue) * zoom - offsetTop

                graphics.DrawLine(pen, x1, y1, x2, y2)

                x1 = (Me.Left + Me.Width - indentValue) * zoom - offsetLeft
                x2 = (Me.Left + Me.Width - indentValue) * zoom - offsetLeft
                y1 = (Me.Top + indentValue) * zoom - offsetTop
                y2 = (Me.Top + Me.Height - indentValue) * zoom - offsetTop

                graphics.DrawLine(pen, x1, y1, x2, y2)

                x1 = (Me.Left + indentValue) * zoom - offsetLeft
                x2 = (Me.Left + Me.Width - indentValue) * zoom - offsetLeft
                y1 = (Me.Top + indentValue) * zoom - offsetTop
                y2 = (Me.Top + indentValue) * zoom - offsetTop

                graphics.DrawLine(pen, x1, y1, x2, y2)

                x1 = (Me.Left + indentValue) * zoom - offsetLeft
                x2 = (Me.Left + Me.Width - indentValue) * zoom - offsetLeft
                y1 = (Me.Top + Me.Height - indentValue) * zoom - offsetTop
                y2 = (Me.Top + Me.Height - indentValue) * zoom - offsetTop

                graphics.DrawLine(pen, x1, y1, x2, y2)
                pen.Dispose()

            End Sub

            ''' <summary>
            ''' Draws all three labels into one rectangle inside the triangle, and uses three
            ''' alignments to put one label at each corner of it.
            ''' </summary>
            Public Sub DrawTriangleLabels(ByVal graphics As System.Drawing.Graphics, _
                           ByVal offsetLeft As Integer, _
                           ByVal offsetTop As Integer, _
                           ByVal zoom As Single, _
                           ByVal myStringFormat As System.Drawing.StringFormat, _
                           ByVal drawKey As Boolean)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
                Dim brush As SolidBrush = Nothing

                ' Calculate font for zoom
                Dim zoomFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                ' create the rectangle
                Dim rect As RectangleF

                ' Example: Left 0, Top 0, Width 186, Height 72, font 12 and zoom 1 give a
                ' rectangle at x 58, y 14.4, 69 wide and 54 high, inside the triangle's base from
                ' 46 to 138.
                Dim left As Single = (CType((Me.Left + Me.Width \ 4), Integer) + Me.Font.Size) * zoom - offsetLeft
                Dim top As Single = CType((Me.Top + Me.Font.Size * 1.2) * zoom - offsetTop, Single)
                Dim width As Single = (Me.Width \ 2 - Me.Font.Size * 2) * zoom
                Dim height As Single = CType((Me.Height - Me.Font.Size * 1.5) * zoom, Single)
                rect = New RectangleF(left, top, width, height)
                ' All three labels use TextColor and ignore drawKey, so the triangle's numbers
                ' always show.
                brush = New SolidBrush(Me.TextColor)
                Dim cellFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
                ' Apply format on top
                cellFormat.Alignment = System.Drawing.StringAlignment.Center
                cellFormat.LineAlignment = System.Drawing.StringAlignment.Near
                graphics.DrawString(Me.TriangleTop, zoomFont, brush, rect, cellFormat)
                ' Apply format on left
                cellFormat.Alignment = System.Drawing.StringAlignment.Near
                cellFormat.LineAlignment = System.Drawing.StringAlignment.Far
                graphics.DrawString(Me.TriangleLeft, zoomFont, brush, rect, cellFormat)
                ' Apply format on right
                cellFormat.Alignment = System.Drawing.StringAlignment.Far
                cellFormat.LineAlignment = System.Drawing.StringAlignment.Far
                graphics.DrawString(Me.TriangleRight, zoomFont, brush, rect, cellFormat)
                cellFormat.Dispose()
                ' Release resources
                If Not brush Is Nothing Then brush.Dispose()
                If Not zoomFont Is Nothing Then zoomFont.Dispose()
            End Sub

            Public Sub DrawTriangle(ByVal graphics As System.Drawing.Graphics, _
                                  ByVal offsetLeft As Integer, _
                                  ByVal offsetTop As Integer, _
                                  ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                Dim penThickness As Single = 1 * zoom
                Dim indentValue As Integer = 4
                Dim pen As Pen = New System.Drawing.Pen(System.Drawing.Color.Black, penThickness)
                ' The apex is at the top centre, and the base corners are a quarter and three
                ' quarters across, 4 units above the bottom. Example: Width 186 and Height 72 at
                ' the origin give an apex at (93, 0) and corners at (46, 68) and (138, 68).
                Dim x1 As Single = (Me.Left + Me.Width \ 2) * zoom - offsetLeft
                Dim x2 As Single = (Me.Left + Me.Width \ 4) * zoom - offsetLeft
                Dim y1 As Single = Me.Top * zoom - offsetTop
                Dim y2 As Single = (Me.Top + Me.Height - indentValue) * zoom - offsetTop

                graphics.DrawLine(pen, x1, y1, x2, y2)

                x1 = (Me.Left + Me.Width \ 2) * zoom - offsetLeft
                x2 = (Me.Left + (Me.Width \ 4) * 3) * zoom - offsetLeft
                y1 = Me.Top * zoom - offsetTop
                y2 = (Me.Top + Me.Height - indentValue) * zoom - offsetTop

                graphics.DrawLine(pen, x1, y1, x2, y2)

                x1 = (Me.Left + Me.Width \ 4) * zoom - offsetLeft
                x2 = (Me.Left + (Me.Width \ 4) * 3) * zoom - offsetLeft
                y1 = (Me.Top + Me.Height - indentValue) * zoom - offsetTop
                y2 = (Me.Top + Me.Height - indentValue) * zoom - offsetTop

                graphics.DrawLine(pen, x1, y1, x2, y2)

                pen.Dispose()
            End Sub

#End Region


#Region "ICloneable"

            Public Function Clone() As Object Implements System.ICloneable.Clone
                ' A shallow copy: the clone shares the Font object, and its strings are shared
                ' until one of them is assigned anew.
                Dim Cell As Cell = MemberwiseClone()
                Return Cell
            End Function

#End Region

        End Class

End Class
End Namespace
