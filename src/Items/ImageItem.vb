Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Items
    ''' <summary>
    ''' A picture in a frame Width wide and Height tall. In Normal mode the picture keeps its aspect
    ''' ratio, as large as the frame allows, and is aligned across the frame; in Stretch mode it
    ''' fills the frame. The image belongs to the image element and is not disposed here.
    ''' </summary>
    Public Class ImageItem
        Inherits Item

        Private ReadOnly _image As Image
        Private ReadOnly _stretch As Boolean
        Private ReadOnly _alignment As StringAlignment

        ''' <summary>
        ''' Only Normal is named elsewhere in the code, so the stretch mode is matched by member
        ''' name.
        ''' </summary>
        Public Sub New(ByVal image As Image, ByVal width As Integer, ByVal height As Integer, ByVal sizeMode As PictureSizeModeEnumeration, ByVal align As AlignmentEnumeration)
            MyBase.New()
            Me.ItemType = ItemTypeEnumeration.Image
            _image = image
            Me.Width = width
            Me.Height = height
            _stretch = sizeMode.ToString().StartsWith("Stretch", StringComparison.OrdinalIgnoreCase)
            _alignment = TextLineItem.ToStringAlignment(align)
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
            ' The copy shares the image, which the element owns.
            Return MemberwiseClone()
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If _image Is Nothing OrElse _image.Width = 0 OrElse _image.Height = 0 Then Exit Sub

            Dim drawWidth As Single = Me.Width
            Dim drawHeight As Single = Me.Height
            Dim drawLeft As Single = Me.Left
            If Not _stretch Then
                Dim scale As Single = Math.Min(CSng(Me.Width / _image.Width), CSng(Me.Height / _image.Height))
                drawWidth = _image.Width * scale
                drawHeight = _image.Height * scale
                Select Case _alignment
                    Case StringAlignment.Center
                        drawLeft += (Me.Width - drawWidth) / 2
                    Case StringAlignment.Far
                        drawLeft += Me.Width - drawWidth
                End Select
            End If
            graphics.DrawImage(_image, drawLeft * zoom - offsetLeft, Me.Top * zoom - offsetTop, drawWidth * zoom, drawHeight * zoom)
        End Sub

        Public Overrides Function Edit() As Boolean
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function

    End Class
End Namespace
