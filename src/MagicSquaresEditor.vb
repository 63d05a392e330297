''' <summary>
''' OK and Cancel close the dialog with their DialogResult, also on Enter and Esc.
''' </summary>
Public Class MagicSquaresEditor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
