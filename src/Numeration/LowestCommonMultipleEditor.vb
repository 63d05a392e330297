' Dialog for editing one exercise's two numbers. On activation TextBox1 gets focus with its text
' selected, and keystrokes in it are limited to digits and control keys such as Backspace. On
' closing with OK, both text boxes must parse as Int32, or a message is shown, the failing box is
' focused and the close is cancelled.
Namespace Numeration
Public Class LowestCommonMultipleEditor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Focus on first textbox
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Setting Handled to True stops the key from reaching the text box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'Allow only numbers and control characters

        'Declarations
        Const allowControl As Boolean = True

        If Char.IsNumber(e.KeyChar) = allowControl Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = allowControl Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks the boxes in order and stops at the first failure; empty text or a value too large
    ''' for Int32, such as 3000000000, fails.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        'Make sure all inputs are valid

        'Declarations
        Dim tempValue As Int32

        If Int32.TryParse(TextBox1.Text, tempValue) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        If Int32.TryParse(TextBox2.Text, tempValue) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Only an OK result is validated, so Cancel closes even with invalid text.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
