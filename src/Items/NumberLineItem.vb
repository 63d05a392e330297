Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Items
    ''' <summary>
    ''' A horizontal number line Width wide with an arrow at each end and Units equal steps. Each
    ''' step has a tick, and with ShowUnitNumbers the numbers StartPoint, StartPoint + Increment and
    ''' so on are written under the ticks. Height is known only after Setup. All positions are
    ''' worked out from Left and Top when drawing.
    ''' </summary>
    Public Class NumberLineItem
        Inherits Item

        Private Const TickHalf As Integer = 8
        ' Room at each end for the arrowhead and half a number.
        Private Const EndSpace As Integer = 20
        Private Const ArrowSize As Integer = 6
        Private Const NumberGap As Integer = 3

        Private ReadOnly _numberColor As Color
        Private ReadOnly _lineColor As Color
        Private ReadOnly _lineWidth As Integer
        Private _units As Integer = 1
        Private _startPoint As Integer
        Private _increment As Integer = 1
        Private _showUnitNumbers As Boolean
        Private _font As Font
        Private _numberHeight As Integer

        ''' <summary>
        ''' Smaller ticks dividing each unit; 1 means none.
        ''' </summary>
        Protected Property Subdivisions As Integer = 1

        Public Sub New(ByVal numberColor As Color, ByVal lineColor As Color, ByVal width As Integer, ByVal lineWidth As Integer)
            MyBase.New()
            Me.ItemType = ItemTypeEnumeration.Line
            _numberColor = numberColor
            _lineColor = lineColor
            Me.Width = width
            _lineWidth = lineWidth
        End Sub

        ''' <summary>
        ''' Places the line and sets what it shows. The font belongs to the element.
        ''' </summary>
        Public Overridable Sub Setup(ByVal left As Integer, ByVal top As Integer, ByVal units As Integer, ByVal startPoint As Integer, ByVal increment As Integer, ByVal showUnitNumbers As Boolean, ByVal font As Font)
            Me.Left = left
            Me.Top = top
            _units = Math.Max(units, 1)
            _startPoint = startPoint
            _increment = increment
            _showUnitNumbers = showUnitNumbers AndAlso font IsNot Nothing
            _font = font
            Me.Height = TickHalf * 2
            If _showUnitNumbers Then
                _numberHeight = FontUtilities.GetFontHeight(font)
                Me.Height += NumberGap + _numberHeight
            End If
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' Value fields only, apart from the element's font, which the copy shares.
            Return MemberwiseClone()
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim lineY As Single = (Me.Top + TickHalf) * zoom - offsetTop
            Dim leftEnd As Single = Me.Left * zoom - offsetLeft
            Dim rightEnd As Single = (Me.Left + Me.Width) * zoom - offsetLeft
            Dim firstTick As Single = (Me.Left + EndSpace) * zoom - offsetLeft
            Dim lastTick As Single = (Me.Left + Me.Width - EndSpace) * zoom - offsetLeft
            Dim arrow As Single = ArrowSize * zoom

            Using pen As New Pen(_lineColor, _lineWidth * zoom)
                graphics.DrawLine(pen, leftEnd, lineY, rightEnd, lineY)
                graphics.DrawLine(pen, leftEnd, lineY, leftEnd + arrow, lineY - arrow)
                graphics.DrawLine(pen, leftEnd, lineY, leftEnd + arrow, lineY + arrow)
                graphics.DrawLine(pen, rightEnd, lineY, rightEnd - arrow, lineY - arrow)
                graphics.DrawLine(pen, rightEnd, lineY, rightEnd - arrow, lineY + arrow)

                ' Unit ticks are full height, the ticks between them half height.
                Dim steps As Integer = _units * Math.Max(Subdivisions, 1)
                For tickIndex As Integer = 0 To steps
                    Dim x As Single = firstTick + (lastTick - firstTick) * tickIndex / steps
                    Dim half As Single = If(tickIndex Mod Math.Max(Subdivisions, 1) = 0, TickHalf, TickHalf / 2.0F) * zoom
                    graphics.DrawLine(pen, x, lineY - half, x, lineY + half)
                Next
            End Using

            If _showUnitNumbers Then
                Dim numberTop As Single = (Me.Top + TickHalf * 2 + NumberGap) * zoom - offsetTop
                Dim cellWidth As Single = 100 * zoom
                Using numberFont As New Font(_font.Name, _font.Size * zoom, _font.Style),
                      brush As New SolidBrush(_numberColor),
                      centred As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
                    centred.Alignment = StringAlignment.Center
                    For unitIndex As Integer = 0 To _units
                        Dim x As Single = firstTick + (lastTick - firstTick) * unitIndex / _units
                        Dim cell As New RectangleF(x - cellWidth / 2, numberTop, cellWidth, _numberHeight * zoom)
                        graphics.DrawString(CStr(_startPoint + unitIndex * _increment), numberFont, brush, cell, centred)
                    Next
                End Using
            End If
        End Sub

        Public Overrides Function Edit() As Boolean
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function

    End Class
End Namespace
