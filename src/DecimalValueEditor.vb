Imports System.Windows.Forms

''' <summary>
''' One-number editor for exercises whose value may have decimals or a sign (Rounding Numbers,
''' Place Value). Closing with OK is refused until the text parses as a Decimal in the current
''' culture.
''' </summary>
Public Class DecimalValueEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Events "

    ''' <summary>
    ''' Selects the whole value so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' An invalid OK keeps the dialog open, so callers only ever see OK with a valid number.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then e.Cancel = True
        End If
    End Sub

#End Region

#Region " Methods "

    Private Function IsValidEdit() As Boolean
        Dim value As Decimal

        If Not Decimal.TryParse(TextBox1.Text.Trim, value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = TextBox1.Text.Length
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

#End Region

End Class
