Namespace Properties.Editors
''' <summary>
''' Modal colour picker for EditorColor: a palette of 40 colours, a "More Colors" button for the
''' standard colour dialog and a preview. MyColor is the colour in and out; it changes only when
''' the dialog is closed with OK, so Cancel leaves the colour as it was.
''' </summary>
Public Class FormColorDialog

    ''' <summary>
    ''' Eight columns by five rows, darkest row first.
    ''' </summary>
    Private Shared ReadOnly PaletteColors() As Integer = { _
        &H0, &H993300, &H333300, &H3300, &H3366, &H80, &H333399, &H333333, _
        &H800000, &HFF6600, &H808000, &H8000, &H8080, &HFF, &H666699, &H808080, _
        &HFF0000, &HFF9900, &H99CC00, &H339966, &H33CCCC, &H3366FF, &H800080, &H999999, _
        &HFF00FF, &HFFCC00, &HFFFF00, &HFF00, &HFFFF, &HCCFF, &H993366, &HC0C0C0, _
        &HFF99CC, &HFFCC99, &HFFFF99, &HCCFFCC, &HCCFFFF, &H99CCFF, &HCC99FF, &HFFFFFF}

    Private _myColor As Color = Color.Black
    Private _selectedColor As Color = Color.Black

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        For Each rgb As Integer In PaletteColors
            Dim swatch As New Button
            swatch.FlatStyle = FlatStyle.Flat
            swatch.FlatAppearance.BorderColor = SystemColors.ControlDark
            swatch.Size = New Size(22, 22)
            swatch.Margin = New Padding(2)
            swatch.BackColor = Color.FromArgb(255, Color.FromArgb(rgb))
            swatch.TabStop = False
            AddHandler swatch.Click, AddressOf Swatch_Click
            PanelPalette.Controls.Add(swatch)
        Next

    End Sub

    ''' <summary>
    ''' Setting the colour also shows it as the current choice.
    ''' </summary>
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
            SelectColor(value)
        End Set
    End Property

    Private Sub SelectColor(ByVal value As Color)
        _selectedColor = value
        PanelPreview.BackColor = value
    End Sub

    Private Sub Swatch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SelectColor(CType(sender, Button).BackColor)
    End Sub

    Private Sub ButtonMoreColors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonMoreColors.Click
        ColorDialog1.Color = _selectedColor
        If ColorDialog1.ShowDialog(Me) = DialogResult.OK Then
            SelectColor(ColorDialog1.Color)
        End If
    End Sub

    Private Sub FormColorDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK takes the choice; Cancel, Escape and the title-bar close keep MyColor.
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            _myColor = _selectedColor
        End If
    End Sub

End Class
End Namespace
