' Dialog with two numeric text boxes for editing an exercise: keystrokes are limited to digits,
' decimal separators and control keys, and closing with OK is blocked until both boxes parse as
' Decimal.
Namespace Algebra
Public Class PreAlgebraEquations1SideEditor

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region


#Region "Event Handlers"

    ''' <summary>
    ''' Selects all of TextBox1's text each time the form is activated, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.Activated

        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    ''' <summary>
    ''' Control keys pass through so that Backspace and clipboard shortcuts still work; pasted text
    ''' is not filtered here and is checked by IsValidEdit instead.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles TextBox2.KeyPress, TextBox1.KeyPress

        If Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Function IsValidEdit() As Boolean

        Dim result As Decimal

        'Test TextBox1
        If Decimal.TryParse(TextBox1.Text, result) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        'Test Textbox2
        If Decimal.TryParse(TextBox2.Text, result) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing

        ' Cancel and other results close the form without validation; an invalid entry on OK keeps
        ' the form open with the bad box selected.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then e.Cancel = True
        End If

    End Sub

#End Region


End Class
End Namespace
