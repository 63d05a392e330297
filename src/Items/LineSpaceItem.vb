' Represents an empty block of space that is painted as a solid rectangle in its background colour
' over Left, Top, Width and Height. The constructor fixes the size, and the location methods only
' change Left and Top. Draw maps that box through the zoom and offsets before painting it.
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Items
    Public Class LineSpaceItem
        Inherits Item

#Region "Properties"
        Private _backgroundColor As Color = Color.White

        Public Property BackgroundColor() As Color
            Get
                Return _backgroundColor
            End Get
            Set(ByVal value As Color)
                _backgroundColor = value
            End Set
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' The parameters come height first, then width.
        ''' </summary>
        Public Sub New(ByVal height As Integer, ByVal width As Integer)
            MyBase.New()
            MyBase.Height = height
            MyBase.Width = width
        End Sub
#End Region

#Region "Methods"
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.Left = left
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.Left = MyBase.Left + leftAdjustment
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.Top = top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.Top = MyBase.Top + topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' All fields are value types, so MemberwiseClone yields an independent copy.
            Return MyBase.MemberwiseClone()
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim mySolidBrush As New SolidBrush(Me.BackgroundColor)
            ' With Left 40, Top 60, zoom 0.5, offsetLeft 10 and offsetTop 0, the rectangle starts
            ' at (10, 30), and its width and height are halved as well.
            Dim x As Single = (MyBase.Left * zoom) - offsetLeft
            Dim y As Single = (MyBase.Top * zoom) - offsetTop
            Dim rectWidth As Single = MyBase.Width * zoom
            Dim rectHeight As Single = MyBase.Height * zoom
            Dim myRectangle As New RectangleF(x, y, rectWidth, rectHeight)

            graphics.FillRectangle(mySolidBrush, myRectangle)
            ' A new brush is made on each Draw and disposed after the fill.
            mySolidBrush.Dispose()
        End Sub

        Public Overrides Function Edit() As Boolean

        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function
#End Region

    End Class
End Namespace
