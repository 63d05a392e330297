' Draws a straight line item whose endpoints X1, Y1, X2 and Y2 are derived from the base Left, Top
' and Width. Placing the item with SetLocationLeft and SetLocationTop makes the line horizontal,
' running from Left to Left + Width at height Top. The Adjust methods move both endpoints by the
' same delta, so they stay tied to the position. Draw scales the endpoints and the pen width by
' the zoom and nudges the line down by half its thickness.
Namespace Items
    Public Class LineItem
        Inherits Item

#Region "Properties"
        Private _x1 As Integer
        Private _x2 As Integer
        Private _y1 As Integer
        Private _y2 As Integer
        ''' <summary>
        ''' These defaults give a solid black line one unit thick when the parameterless constructor
        ''' is used.
        ''' </summary>
        Private _color As Color = Color.Black
        Private _lineWidth As Integer = 1
        Private _dashstyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid

        Public Property X1() As Integer
            Get
                Return _x1
            End Get
            Set(ByVal value As Integer)
                _x1 = value
            End Set
        End Property

        Public Property X2() As Integer
            Get
                Return _x2
            End Get
            Set(ByVal value As Integer)
                _x2 = value
            End Set
        End Property

        Public Property Y1() As Integer
            Get
                Return _y1
            End Get
            Set(ByVal value As Integer)
                _y1 = value
            End Set
        End Property

        Public Property Y2() As Integer
            Get
                Return _y2
            End Get
            Set(ByVal value As Integer)
                _y2 = value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Public Property LineWidth() As Integer
            Get
                Return _lineWidth
            End Get
            Set(ByVal value As Integer)
                _lineWidth = value
            End Set
        End Property

        Public Property DashStyle() As System.Drawing.Drawing2D.DashStyle
            Get
                Return _dashstyle
            End Get
            Set(ByVal value As System.Drawing.Drawing2D.DashStyle)
                _dashstyle = value
            End Set
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Width stays 0 here, so SetLocationLeft would give X1 equal to X2 until Width is set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.ItemType = Enumerations.ItemTypeEnumeration.Line
        End Sub

        Public Sub New(ByVal color As Color, ByVal width As Integer, ByVal lineWidth As Integer)
            MyBase.New()
            Me.ItemType = Enumerations.ItemTypeEnumeration.Line
            Me.Color = color
            Me.Width = width
            Me.LineWidth = lineWidth
            ' Height equals the stroke thickness, so layout reserves exactly the vertical space
            ' the line occupies. Width is the line's length.
            Me.Height = lineWidth
        End Sub
#End Region

#Region "Methods"
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            ' The endpoints are copied from Width at this moment, so changing Width afterwards
            ' leaves X2 unchanged until SetLocationLeft runs again.
            Me.X1 = Me.Left
            Me.X2 = Me.Left + Me.Width
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment
            Me.X1 = Me.X1 + leftAdjustment
            Me.X2 = Me.X2 + leftAdjustment
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            Me.Y1 = Me.Top
            ' Both Y values take Top, which overwrites any slope set directly through Y1 or Y2.
            Me.Y2 = Me.Top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            Me.Y1 = Me.Y1 + topAdjustment
            Me.Y2 = Me.Y2 + topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' Every field here and in the base is a value type (Integer, Boolean, Color or an
            ' enumeration), so the shallow copy is independent of the original.
            Return MyBase.MemberwiseClone()
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim myPen As Pen
            Dim myWidth As Single = Me.LineWidth * zoom
            ' This is half the line width, rounded by CInt to the nearest even integer: LineWidth
            ' 3 gives 2, LineWidth 5 gives 2 and LineWidth 1 gives 0. GDI+ centres a stroke on its
            ' path, so this shift keeps the stroke roughly within Top to Top + LineWidth.
            Dim MyOffset As Integer = CInt(Me.LineWidth / 2)
            Dim startX As Single = (Me.X1 * zoom) - offsetLeft
            Dim endX As Single = (Me.X2 * zoom) - offsetLeft
            Dim startY As Single = ((Me.Y1 + MyOffset) * zoom) - offsetTop
            ' With Top 10, LineWidth 4, zoom 2 and offsetTop 5, both Y values become (10 + 2) * 2
            ' - 5 = 19.
            Dim endY As Single = ((Me.Y2 + MyOffset) * zoom) - offsetTop

            myPen = New Pen(Me.Color, myWidth)
            myPen.DashStyle = Me.DashStyle
            graphics.DrawLine(myPen, startX, startY, endX, endY)
            ' A new pen is created on each call and released here, because GDI+ pens hold native
            ' handles.
            myPen.Dispose()
        End Sub

        Public Overrides Function Edit() As Boolean

        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function
#End Region

    End Class
End Namespace
