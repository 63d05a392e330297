' Wraps an XLabel as an Item. The label gets the text, font and colour, and the item takes its
' size from the label. Every move is applied to both the item and the label so their Left and Top
' stay equal, and drawing is passed to the label.
Imports ZallaLor.MathResourceStudio5.Components

Namespace Items

Public Class TextItem
    Inherits Item

    Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color)

        Me.ItemType = Enumerations.ItemTypeEnumeration.Text
        Me.TextLabel.Text = text
        Me.TextLabel.Font = font
        Me.TextLabel.Color = color
        ' Size is measured once here; later changes to TextLabel do not update Width or Height in
        ' this class.
        Me.Width = Me.TextLabel.CalculateWidth
        Me.Height = Me.TextLabel.CalculateHeight

    End Sub

#Region "Properties"

    Property TextLabel As New XLabel

#End Region

#Region "Methods"

    Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Me.Left = left
        Me.TextLabel.Left = Me.Left
    End Sub

    Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me.TextLabel.Left += leftAdjustment
    End Sub

    Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Me.TextLabel.Top = Me.Top
    End Sub

    Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Me.TextLabel.Top += topAdjustment
    End Sub

    Overrides Function Clone() As Object

        Dim item As TextItem = DirectCast(MemberwiseClone(), TextItem)
        ' MemberwiseClone copies the label reference, so the copy gets its own label clone and
        ' moving it leaves the original untouched.
        item.TextLabel = DirectCast(Me.TextLabel.Clone, XLabel)
        Return item

    End Function


    Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        Me.TextLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
    End Sub


    ''' <summary>
    ''' With no Return statement, Edit returns the Boolean default, False.
    ''' </summary>
    Overrides Function Edit() As Boolean
    End Function


    Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return writer
    End Function

#End Region

End Class

End Namespace
