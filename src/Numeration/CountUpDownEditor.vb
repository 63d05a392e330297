' A form with two text boxes that accept only digits, control keys and minus signs while typing.
' Closing with OK runs IsValidEdit, which requires both trimmed texts to parse as Integer; on
' failure it shows a message, focuses the failing box and cancels the close.
Option Strict On
Imports System.Windows.Forms

Namespace Numeration
''' <summary>
''' Dialog for whole-number edits; TextBox1 and TextBox2 are parsed when OK closes it.
''' </summary>
Public Class CountUpDownEditor

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' On every activation the first box gets focus with its whole text selected, so typing
    ''' replaces the old value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' allowNegativeNumbers is True, so the chain lets a digit, a control key such as Backspace, or
    ''' '-' through and swallows anything else. '-' is accepted at any position, so text like "5-"
    ''' still reaches IsValidEdit and is rejected there.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim allowNegativeNumbers As Boolean = True

        If allowNegativeNumbers = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowNegativeNumbers = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allowNegativeNumbers = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        If Integer.TryParse(TextBox1.Text.Trim, i) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        ElseIf Integer.TryParse(TextBox2.Text.Trim, i) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 0
            TextBox2.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Only an OK close is validated; any other DialogResult closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
