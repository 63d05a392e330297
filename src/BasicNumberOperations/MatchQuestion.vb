' Lays out and draws one question row of a matching exercise: a lettered index, the two operands
' with the operation symbol, an equals sign, a right-aligned answer letter over a line, and a dot
' just past the row's right edge. The call order mirrors the answer entry. CreateStructure creates
' six keyed labels, RefreshStructureFormat fills and measures them, CalculateDimensions sums a
' width, and SetLocationLeft and SetLocationTop place the labels, line and dot. The Adjust methods
' move labels, line, dot and stored edges together, and Draw hides the answer letter unless a key
' is requested and the mode is not Lines.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace BasicNumberOperations
Public Class MatchQuestion

#Region " VARIABLES "

  Private _labels As New Components.XLabelCollection
  ''' <summary>
  ''' Line under the answer; it runs from just after the equals label to the right edge and is
  ''' positioned by the SetLocation methods.
  ''' </summary>
  Private _line As New Components.XLine
  Private _operationValues As New OperationValues
  Private _left As Integer
  ''' <summary>
  ''' Right edge passed to SetLocationLeft; the answer label and the line both end there.
  ''' </summary>
  Private _right As Integer
  Private _color As Drawing.Color = Drawing.Color.Black
  Private _width, _height, _top As Integer
  Private _connectionPoint As Point
  Private _matchingOptions As MatchingEnumeration
#End Region

#Region " PROPERTIES "

  Public Property Width() As Integer
    Get
      Return _width
    End Get
    Set(ByVal Value As Integer)
      _width = Value
    End Set
  End Property
  Public Property Height() As Integer
    Get
      Return _height
    End Get
    Set(ByVal Value As Integer)
      _height = Value
    End Set
  End Property
  Public Property Top() As Integer
    Get
      Return _top
    End Get
    Set(ByVal Value As Integer)
      _top = Value
    End Set
  End Property
  Public Property ConnectionPoint() As Point
    Get
      Return _connectionPoint
    End Get
    Set(ByVal value As Point)
      _connectionPoint = value
    End Set
  End Property
  Public Property MatchingOptions() As MatchingEnumeration
    Get
      Return _matchingOptions
    End Get
    Set(ByVal value As MatchingEnumeration)
      _matchingOptions = value
    End Set
  End Property
#End Region

#Region " CONSTRUCTION/COMPILE "

  Public Sub New(ByVal operationValues As OperationValues)
    _operationValues = operationValues
  End Sub
  ''' <summary>
  ''' Labels are added in this creation order, which is the order Draw and the width sum walk. The
  ''' left-to-right layout order is set separately in SetLocationLeft, where operand sits between
  ''' value1 and value2.
  ''' </summary>
  Public Sub CreateStructure()
    _labels.Clear()
    Dim label As New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "index")
    label = New XLabel
    label.Alignment = StringAlignment.Far
    _labels.Add(label, "value1")
    label = New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "value2")
    label = New XLabel
    label.Alignment = StringAlignment.Center
    _labels.Add(label, "operand")
    label = New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "equals")
    label = New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "answer")
  End Sub
  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
    _color = color
    For Each item As XLabel In _labels
      Select Case item.Key
        Case "index"
          item.Text = (Utilities.GetLetterForNumber(_operationValues.Index).ToLower(System.Globalization.CultureInfo.CurrentCulture) + ".")
        Case "value1"
          item.Text = Utilities.NumberToCurrentCultureFormat(_operationValues.Value1)
        Case "value2"
          item.Text = Utilities.NumberToCurrentCultureFormat(_operationValues.Value2)
        Case "operand"
          item.Text = GetOperand()
        Case "equals"
          item.Text = My.Resources.SymbolEquivalent
        Case "answer"
          item.Text = _operationValues.MatchLetter
      End Select
      item.Font = font
      item.Color = color
      item.CalculateDimensions()
    Next
    ' Set after the loop so the answer letter uses the key color instead of the general color
    ' given to every label.
    _labels("answer").Color = keyColor
    _line.Color = color
  End Sub
  Private Function GetOperand() As String
    Select Case _operationValues.Operation
      Case OperationEnumeration.Addition
        Return My.Resources.SymbolAddition
      Case OperationEnumeration.Subtraction
        Return My.Resources.SymbolSubtraction
      Case OperationEnumeration.Multiplication
        Return My.Resources.SymbolMultiplication
      Case OperationEnumeration.Division
        Return Utilities.GetHorizontalDivisionFormat()
    End Select
    ' Reached for any operation other than the four listed, leaving the operand label empty.
    Return String.Empty
  End Function
  Public Sub CalculateDimensions()
    CalculateInnerWidthHorizontal()
    CalculateInnerHeightHorizontal()
  End Sub
  Private Sub CalculateInnerWidthHorizontal()
    Dim width As Integer
    For Each item As XLabel In _labels
      width += item.Width
      width += 2
    Next
    ' Each label counts with the 2-unit gap used in SetLocationLeft, plus 50; e.g. six labels
    ' totalling 58 give 58 + 12 + 50 = 120.
    _width = width + 50
  End Sub
  Private Sub CalculateInnerHeightHorizontal()
    _height = _labels("value1").Height
  End Sub
#End Region

#Region " ALIGNMENT "

  Public Sub SetLocationLeft(ByVal leftAlign As Integer, ByVal rightAlign As Integer)
    _left = leftAlign
    _right = rightAlign
    Dim nextXposition As Integer = leftAlign
    _labels("index").Left = nextXposition
    nextXposition += (_labels("index").Width + 2)
    _labels("value1").Left = nextXposition
    nextXposition += (_labels("value1").Width + 2)
    _labels("operand").Left = nextXposition
    nextXposition += (_labels("operand").Width + 2)
    _labels("value2").Left = nextXposition
    nextXposition += (_labels("value2").Width + 2)
    _labels("equals").Left = nextXposition
    nextXposition += (_labels("equals").Width + 2)
    ' The answer is right-aligned to rightAlign rather than following the equals label, and the
    ' line fills the gap between them. E.g. leftAlign 0 with widths 12, 10, 8, 10 and 8 leaves
    ' nextXposition at 58; rightAlign 150 with an answer 10 wide puts the answer at 140 and the
    ' line from 58 to 150.
    _labels("answer").Left = rightAlign - _labels("answer").Width

    _line.X1 = nextXposition
    _line.X2 = rightAlign
    ' The dot sits 3 past the right edge, e.g. 153 in the case above.
    _connectionPoint.X = _right + 3
  End Sub
  Public Sub SetLocationTop(ByVal top As Integer)
    Me.Top = top
    For Each item As XLabel In _labels
      item.Top = top
    Next
    ' The line lies along the bottom of the answer label, so the labels must be measured before
    ' this runs.
    _line.Y1 = _labels("answer").Top + _labels("answer").Height
    _line.Y2 = _line.Y1
    ' Depends on _height from CalculateDimensions; integer division rounds the midpoint down.
    _connectionPoint.Y = _top + _height \ 2
  End Sub
  Public Sub RefreshKeyColor(ByVal keyColor As Color)
    For Each item As XLabel In _labels
      item.KeyColor = keyColor
    Next
  End Sub
  Public Sub ApplyFontColorChange(ByVal newColor As Color)
    _color = newColor
    For Each item As XLabel In _labels
      item.Color = newColor
    Next
    _line.Color = newColor
  End Sub
  Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    _left += leftAdjustment
    _right += leftAdjustment
    For Each item As XLabel In _labels
      item.Left += leftAdjustment
    Next
    _line.X1 += leftAdjustment
    _line.X2 += leftAdjustment
    _connectionPoint.X += leftAdjustment
  End Sub
  Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    _top += topAdjustment
    For Each item As XLabel In _labels
      item.Top += topAdjustment
    Next
    _line.Y1 += topAdjustment
    _line.Y2 += topAdjustment
    _connectionPoint.Y += topAdjustment
  End Sub
  Public Function Clone() As Object
    ' Labels, line and operation values are replaced by their own clones so the copy does not
    ' share them with the original; MemberwiseClone copies the Point and the integers by value.
    Dim operation As MatchQuestion = CType(MemberwiseClone(), MatchQuestion)
    operation._operationValues = CType(_operationValues.Clone(), OperationValues)
    operation._labels = CType(_labels.Clone(), Components.XLabelCollection)
    operation._line = CType(_line.Clone(), Components.XLine)
    Return operation
  End Function

#End Region
#Region " DRAWING "

  Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
    For Each item As XLabel In _labels
      If item.Key = "answer" Then
        ' VB And evaluates both sides. The answer is drawn only when a key is requested and the
        ' mode is not Lines, while every other label is drawn whatever the mode.
        If (drawKey And MatchingOptions <> MatchingEnumeration.Lines) Then
          item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If
      Else
        item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
      End If

    Next

    If _line.Visible Then
      _line.Draw(graphics, offsetLeft, offsetTop, zoom)
    End If
    DrawCircle(graphics, zoom, offsetLeft, offsetTop)
  End Sub
  Public Sub DrawCircle(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
    If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
    Dim drawBrush As SolidBrush
    drawBrush = New SolidBrush(_color)
    ' Same centring as in the answer entry: the 6-unit square is scaled by zoom and centred on the
    ' connection point before the offsets are subtracted.
    Dim rectX As Integer = CInt(((_connectionPoint.X - 3) * zoom)) - offsetLeft
    Dim rectY As Integer = CInt(((_connectionPoint.Y - 3) * zoom)) - offsetTop
    Dim rectW As Integer = CInt(6 * zoom)
    Dim rectH As Integer = CInt(6 * zoom)
    Dim rectangle As Rectangle = New Rectangle(rectX, rectY, rectW, rectH)
    graphics.FillEllipse(drawBrush, rectangle)
    drawBrush.Dispose()
  End Sub
#End Region

End Class
End Namespace
