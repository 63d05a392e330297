' Describes a mathematical symbol in unzoomed units and draws it at a zoom and scroll offset. Draw
' chooses the drawing routine from Symbol, and only addition has one, so other symbols draw
' nothing. Placement is set directly or through the SetLocation and Adjust methods, and the
' constructor sets the kind and size.
Namespace Components
  Public Class XSymbol
    Implements ICloneable

#Region "Properties"
    Private _symbol As Enumerations.SymbolsEnumeration
    Public Property Symbol() As Enumerations.SymbolsEnumeration
      Get
        Return _symbol
      End Get
      Set(ByVal value As Enumerations.SymbolsEnumeration)
        _symbol = value
      End Set
    End Property

    Private _index As Integer
    Public Property Index() As Integer
      Get
        Return _index
      End Get
      Set(ByVal value As Integer)
        _index = value
      End Set
    End Property

    Private _key As String = String.Empty
    Public Property Key() As String
      Get
        Return _key
      End Get
      Set(ByVal value As String)
        _key = value
      End Set
    End Property

    Private _visible As Boolean = True
    Public Property Visible() As Boolean
      Get
        Return _visible
      End Get
      Set(ByVal value As Boolean)
        _visible = value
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
    Public Property Left() As Integer
      Get
        Return _left
      End Get
      Set(ByVal value As Integer)
        _left = value
      End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
      Get
        Return _top
      End Get
      Set(ByVal value As Integer)
        _top = value
      End Set
    End Property

    Private _myColor As Color
    Public Property MyColor() As Color
      Get
        Return _myColor
      End Get
      Set(ByVal value As Color)
        _myColor = value
      End Set
    End Property

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the kind and size; the position stays at 0,0 until it is set.
    ''' </summary>
    Public Sub New(ByVal symbol As Enumerations.SymbolsEnumeration, ByVal width As Integer, ByVal height As Integer)
      Me.Symbol = symbol
      Me.Width = width
      Me.Height = height
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
      Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
      Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      Me.Left += leftAdjustment
    End Sub

    ''' <summary>
    ''' Invisible symbols are skipped here; DrawAddition does not check Visible itself.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      If Visible = False Then
        Exit Sub
      End If

      Select Case Symbol
        Case Enumerations.SymbolsEnumeration.Addition
          DrawAddition(graphics, offsetLeft, offsetTop, zoom)
      End Select
    End Sub

    ''' <summary>
    ''' Draws a vertical stroke through the horizontal centre and a horizontal stroke through the
    ''' vertical centre, with both centres found by integer division. For example, Left 10, Width 9,
    ''' Top 0, Height 9, zoom 2 and offsets 0 give a vertical stroke at x 28 from y 0 to 18, and a
    ''' horizontal stroke at y 8 from x 20 to 38.
    ''' </summary>
    Public Sub DrawAddition(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      Dim left As Integer
      Dim right As Integer
      Dim top As Integer
      Dim bottom As Integer
      ' The thickness stays at 2 pixels at every zoom, unlike the zoom-scaled pens of XLine and
      ' XRectangle.
      Dim thickness As Single = 2.0F  'hard-coded for now
      ' Turns anti-aliasing off on the caller's Graphics and leaves it off for any drawing that
      ' follows.
      graphics.SmoothingMode = Drawing2D.SmoothingMode.None
      Dim pen As New Pen(MyColor, thickness)
      Dim x1 As Integer = CInt((Me.Left + Me.Width \ 2) * zoom - offsetLeft)
      Dim x2 As Integer = CInt((Me.Left + Me.Width \ 2) * zoom - offsetLeft)
      Dim y1 As Integer = CInt(Me.Top * zoom - offsetTop)
      Dim y2 As Integer = CInt((Me.Top + Me.Height) * zoom - offsetTop)
      graphics.DrawLine(pen, x1, y1, x2, y2)
      left = CInt(Me.Left * zoom - offsetLeft)
      right = CInt((Me.Left + Me.Width) * zoom - offsetLeft)
      top = CInt((Me.Top + Me.Height \ 2) * zoom - offsetTop)
      bottom = CInt((Me.Top + Me.Height \ 2) * zoom - offsetTop)
      graphics.DrawLine(pen, left, top, right, bottom)
      pen.Dispose()
    End Sub

    ''' <summary>
    ''' Every field is a value type, so this shallow copy is fully independent.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone()
    End Function


  End Class
End Namespace
