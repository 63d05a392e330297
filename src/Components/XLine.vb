' Holds a line segment in unzoomed coordinates with its pen settings, and draws it, optionally
' with a curved arm for long division. The two Adjust methods move the coordinates, and scaling
' happens only at draw time, so moving a line never needs the zoom. The pen is created and
' disposed inside each Draw call, and Dispose has nothing to release.
Imports System.Drawing.Drawing2D

Namespace Components
  Public Class XLine
    Implements ICloneable
    Implements IDisposable

#Region "Properties"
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

    Private _active As Boolean = True
    Public Property Active() As Boolean
      Get
        Return _active
      End Get
      Set(ByVal value As Boolean)
        _active = value
      End Set
    End Property


    Private _x1 As Integer
    Public Property X1() As Integer
      Get
        Return _x1
      End Get
      Set(ByVal value As Integer)
        _x1 = value
      End Set
    End Property

    Private _x2 As Integer
    Public Property X2() As Integer
      Get
        Return _x2
      End Get
      Set(ByVal value As Integer)
        _x2 = value
      End Set
    End Property

    Private _y1 As Integer
    Public Property Y1() As Integer
      Get
        Return _y1
      End Get
      Set(ByVal value As Integer)
        _y1 = value
      End Set
    End Property

    Private _y2 As Integer
    Public Property Y2() As Integer
      Get
        Return _y2
      End Get
      Set(ByVal value As Integer)
        _y2 = value
      End Set
    End Property

    Private _color As Color = Color.Black
    Public Property Color() As Color
      Get
        Return _color
      End Get
      Set(ByVal value As Color)
        _color = value
      End Set
    End Property

    Private _keyColor As Color = Color.Red
    Public Property KeyColor() As Color
      Get
        Return _keyColor
      End Get
      Set(ByVal value As Color)
        _keyColor = value
      End Set
    End Property


    ''' <summary>
    ''' Unzoomed pen width. Draw multiplies it by zoom, so a width of 1 at zoom 2 draws 2 pixels
    ''' wide.
    ''' </summary>
    Private _width As Integer = 1
    Public Property Width() As Integer
      Get
        Return _width
      End Get
      Set(ByVal value As Integer)
        _width = value
      End Set
    End Property

    ''' <summary>
    ''' Only the value "division" changes drawing; any other value draws a plain line.
    ''' </summary>
    Private _style As String = "normal"
    Public Property Style() As String
      Get
        Return _style
      End Get
      Set(ByVal value As String)
        _style = value
      End Set
    End Property

    ''' <summary>
    ''' Unzoomed vertical length of the division arm; 0 or less draws no arm.
    ''' </summary>
    Private _armHeight As Integer
    Public Property ArmHeight() As Integer
      Get
        Return _armHeight
      End Get
      Set(ByVal value As Integer)
        _armHeight = value
      End Set
    End Property

    ''' <summary>
    ''' Unzoomed distance the arm bows to the right of the line's first endpoint.
    ''' </summary>
    Private _armDepth As Integer
    Public Property ArmDepth() As Integer
      Get
        Return _armDepth
      End Get
      Set(ByVal value As Integer)
        _armDepth = value
      End Set
    End Property
    Private _dashstyle As DashStyle = DashStyle.Solid
    Public Property DashStyle() As DashStyle
      Get
        Return _dashstyle
      End Get
      Set(ByVal value As DashStyle)
        _dashstyle = value
      End Set
    End Property

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the colour; the rest keep their defaults of width 1, a solid dash and style
    ''' "normal".
    ''' </summary>
    Public Sub New(ByVal color As Color)
      _color = color
    End Sub

    ''' <summary>
    ''' Draws the line in Color, Width and DashStyle, scaled by zoom and shifted by the offsets,
    ''' as the other components draw. A line that is not Visible is not drawn. Style "division"
    ''' adds the long-division bracket: an arm that curves from the left end of the line down
    ''' ArmHeight, bowing ArmDepth to the right.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      If Not Me.Visible Then Exit Sub

      Dim x1 As Single = Me.X1 * zoom - offsetLeft
      Dim y1 As Single = Me.Y1 * zoom - offsetTop
      Dim x2 As Single = Me.X2 * zoom - offsetLeft
      Dim y2 As Single = Me.Y2 * zoom - offsetTop

      ' Using disposes the pen even if drawing throws. The arm reuses the same pen, so it shares
      ' the line's width and dash style.
      Using pen As New Pen(Me.Color, Me.Width * zoom)
        pen.DashStyle = Me.DashStyle
        graphics.DrawLine(pen, x1, y1, x2, y2)

        If Me.Style = "division" AndAlso Me.ArmHeight > 0 Then
          ' Both control points sit bow units to the right, at one third and two thirds of the arm
          ' height. For example, x1 10, y1 0, ArmHeight 30, ArmDepth 6 and zoom 1 give control
          ' points (16,10) and (16,20) and an end at (10,30).
          Dim armBottom As Single = y1 + Me.ArmHeight * zoom
          Dim bow As Single = Me.ArmDepth * zoom
          Dim third As Single = Me.ArmHeight * zoom / 3
          graphics.DrawBezier(pen, x1, y1, x1 + bow, y1 + third, x1 + bow, armBottom - third, x1, armBottom)
        End If
      End Using
    End Sub

    ''' <summary>
    ''' Moves both ends by the same amount, so the line keeps its length and slope.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      X1 += leftAdjustment
      X2 += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      Y1 += topAdjustment
      Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' Shallow copy; every field is a value type or a string, so the clone and the original change
    ''' independently.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone()
    End Function

#Region "IDisposable Implementation"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Holds nothing to release and only marks the line as disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
        End If
      End If
      Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region
  End Class
End Namespace
