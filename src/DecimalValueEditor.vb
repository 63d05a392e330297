Imports System.Windows.Forms

''' <summary>
''' One-number editor for exercises. Closing with OK is refused until IsValid accepts the text;
''' by default that is any Decimal in the current culture.
''' </summary>
Public Class DecimalValueEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Properties "

    ''' <summary>
    ''' The rule the text must meet for OK to close the dialog; the caller sets it before ShowDialog.
    ''' </summary>
    Public Property IsValid As Func(Of String, Boolean) = Function(text) Decimal.TryParse(text.Trim, New Decimal)
    ''' <summary>
    ''' The typed characters let through; Nothing lets every one through. Pasted text can bypass
    ''' this filter, which is why IsValid is checked on close.
    ''' </summary>
    Public Property KeyAllowed As Func(Of Char, Boolean)

#End Region

#Region " Events "

    ''' <summary>
    ''' Selects the whole value so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If KeyAllowed IsNot Nothing Then e.Handled = Not KeyAllowed(e.KeyChar)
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
        If Not IsValid(TextBox1.Text) Then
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
