' Lays out and draws one answer entry of a matching exercise: an optional letter label, an equals
' label and the solution, followed by a small filled dot at a connection point. Callers build the
' three keyed labels with CreateStructure, fill their text, font and color with
' RefreshStructureFormat, size the entry with CalculateDimensions, then position it with
' SetLocationLeft and SetLocationTop before Draw. The Adjust methods shift the stored position,
' the labels and the dot together. The matching mode decides whether the letter and equals labels
' are placed and drawn.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace BasicNumberOperations
Public Class MatchAnswer

  Private _labels As New Components.XLabelCollection
  Private _operationValues As New OperationValues
  Private _left As Integer
  Private _top As Integer
  ''' <summary>
  ''' Fill color of the dot, kept in step with the label color by RefreshStructureFormat and
  ''' ApplyFontColorChange.
  ''' </summary>
  Private _color As Drawing.Color = Drawing.Color.Black
  Private _width, _height As Integer
  ''' <summary>
  ''' Centre of the dot drawn by DrawCircle; set by the SetLocation methods and moved by the Adjust
  ''' methods.
  ''' </summary>
  Private _connectionPoint As New Point
  Private _matchingOptions As MatchingEnumeration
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
  ''' Clearing first lets the structure be rebuilt without duplicate keys; every later lookup and
  ''' Select Case relies on the keys given here.
  ''' </summary>
  Public Sub CreateStructure()
    _labels.Clear()
    Dim label As New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "answerLetter")
    label = New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "equals")
    label = New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "answer")
  End Sub
  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color)
    _color = color
    For Each item As XLabel In _labels
      Select Case item.Key
        Case "answerLetter"
          item.Text = _operationValues.MatchLetter
        Case "equals"
          item.Text = My.Resources.SymbolEquivalent
        Case "answer"
          item.Text = Utilities.NumberToCurrentCultureFormat(_operationValues.Solution)
      End Select
      item.Font = font
      item.Color = color
      item.CalculateDimensions()
    Next
  End Sub
  Public Sub CalculateDimensions()
    CalculateInnerWidthHorizontal()
    CalculateInnerHeightHorizontal()
  End Sub
  Private Sub CalculateInnerWidthHorizontal()
    Dim width As Integer
    For Each item As XLabel In _labels
      width += item.Width
    Next
    ' The extra 12 matches the offset SetLocationLeft leaves before the first label; e.g. label
    ' widths 10, 8 and 20 give 50. Letter and equals widths still count in Lines mode, where those
    ' labels are not drawn.
    _width = width + 12
  End Sub
  Private Sub CalculateInnerHeightHorizontal()
    ' Height follows the answer label alone, so RefreshStructureFormat must have measured the
    ' labels before this runs.
    _height = _labels("answer").Height
  End Sub
#End Region

#Region " ALIGNMENT "

  Public Sub SetLocationLeft(ByVal leftAlign As Integer)
    _left = leftAlign
    ' Labels start 12 past the left edge, leaving room for the dot at left+3; e.g. leftAlign 100
    ' with a letter 10 wide and an equals 8 wide puts them at 112 and 122 and the answer at 130.
    ' In Lines mode the answer moves to 112 and the other two keep their previous Left.
    Dim nextXposition As Integer = leftAlign + 12
    If MatchingOptions = MatchingEnumeration.Letters _
        Or MatchingOptions = MatchingEnumeration.LettersAndLines Then
      _labels("answerLetter").Left = nextXposition
      nextXposition += _labels("answerLetter").Width
      _labels("equals").Left = nextXposition
      nextXposition += _labels("equals").Width
    End If
    _labels("answer").Left = nextXposition

    _connectionPoint.X = _left + 3
  End Sub
  Public Sub SetLocationTop(ByVal top As Integer)
    _top = top
    For Each item As XLabel In _labels
      item.Top = top
    Next

    ' Uses _height from CalculateDimensions, so that must run first or the dot sits on the top
    ' edge; with integer division, top 50 and height 15 give 57.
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
  End Sub
  Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    _left += leftAdjustment
    For Each item As XLabel In _labels
      item.Left += leftAdjustment
    Next
    _connectionPoint.X += leftAdjustment
  End Sub
  Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    _top += topAdjustment
    For Each item As XLabel In _labels
      item.Top += topAdjustment
    Next
    _connectionPoint.Y += topAdjustment
  End Sub
  Public Function Clone() As Object
    ' MemberwiseClone copies the integers and the Point by value but would share the label
    ' collection and operation values, so both are replaced by their own clones.
    Dim operation As MatchAnswer = CType(MemberwiseClone(), MatchAnswer)
    operation._operationValues = CType(_operationValues.Clone(), OperationValues)
    operation._labels = CType(_labels.Clone(), Components.XLabelCollection)
    Return operation
  End Function

#End Region
#Region " DRAWING "

  Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
    For Each item As XLabel In _labels
      ' The letter and equals labels are skipped only when the mode is Lines, matching the layout
      ' in SetLocationLeft.
      If item.Key = "answerLetter" Or item.Key = "equals" Then
        If MatchingOptions <> MatchingEnumeration.Lines Then
          item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False)
        End If
      Else
        item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False)
      End If
    Next
    DrawCircle(graphics, zoom, offsetLeft, offsetTop)
  End Sub
  Public Sub DrawCircle(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
    If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
    Dim drawBrush As SolidBrush
    drawBrush = New SolidBrush(_color)
    ' Subtracting 3 before scaling centres the 6-unit square on the connection point; e.g. point
    ' (103, 57) at zoom 2 with zero offsets gives a 12 by 12 circle at (200, 108).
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
