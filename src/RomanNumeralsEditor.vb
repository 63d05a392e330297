' Dialog that lets the user type a new whole number for an exercise. Typing is limited to numeric
' and control keys, and closing with OK is refused until the text parses as an Integer.
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class RomanNumeralsEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Events "

    ''' <summary>
    ''' Selects all existing text whenever the form activates, so typing replaces the old value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim OK As Boolean = True

        ' Numeric characters and control characters such as backspace pass through; every other
        ' key is discarded.
        If OK = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf OK = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Only an OK close is checked; cancelling closes the dialog without validation.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then e.Cancel = True
        End If
    End Sub

#End Region

#Region " Methods "

    Private Function IsValidEdit() As Boolean
        Dim tempInt As Integer

        'Check Number
        If Not Integer.TryParse(TextBox1.Text, tempInt) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If

    End Function

#End Region

End Class
