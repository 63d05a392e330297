Imports System.Windows.Forms

''' <summary>
''' Dialog for editing the given number of a before, after or between exercise; OK closes only
''' when the box holds a whole number of at least 1.
''' </summary>
Public Class BeforeAfterBetweenEditor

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
    ''' <summary>
    ''' Lets through digits and control keys such as Backspace. Pasted text can bypass this filter,
    ''' which is why IsValidEdit parses on close.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then e.Cancel = True
        End If
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' The number must be at least 1, so the number before it is never negative, and below the
    ''' largest Integer, so the number after it still fits.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Integer

        If Not Integer.TryParse(TextBox1.Text, value) OrElse value < 1 OrElse value = Integer.MaxValue Then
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
