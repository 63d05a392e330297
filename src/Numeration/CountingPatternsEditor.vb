' Provides a modal dialog for editing where a counting pattern starts and what it counts by.
' Keystrokes in the two number boxes are limited to digits, control keys and the minus sign. When
' the dialog closes with OK, both boxes must parse as integers, otherwise the close is cancelled
' and the user is sent back to the bad box.
#Region " Imports "

Imports ZallaLor.MathResourceStudio5.Items

#End Region

Namespace Numeration
Public Class CountingPatternsEditor
    Inherits System.Windows.Forms.Form

#Region " Contructor "

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Selects all of the first box's text on every activation, so typing replaces the start value
    ''' instead of adding to it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Both number boxes share this filter. Because valid is True, each comparison simply tests
    ''' whether its condition holds. The minus sign is accepted at any position, so text such as
    ''' "3-4" can still be typed; IsValidEdit rejects it when OK is pressed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim valid As Boolean = True

        If valid = Char.IsNumber(e.KeyChar) Then
            ' Numbers: 0 - 9
            e.Handled = False
        ElseIf valid = Char.IsControl(e.KeyChar) Then
            ' Control keys (Delete, Backspace, Arrows, etc.).
            e.Handled = False
        ElseIf valid = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

#Region " Closing Event Handler "

    ''' <summary>
    ''' Checks the boxes in order and stops at the first one that fails, so only one message is
    ''' shown. That box gets focus with the caret at its start.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim outValueAsInteger As Integer

        If Integer.TryParse(Me.TextBox1.Text.Trim(), outValueAsInteger) Then
            ' Continue.
        Else
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If

        If Integer.TryParse(Me.TextBox2.Text.Trim(), outValueAsInteger) Then
            ' Continue.
        Else
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 0
            Me.TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Only an OK close is validated, so Cancel or the window's close button exit without checks.
    ''' Setting e.Cancel keeps the dialog open, and ShowDialog does not return until both boxes
    ''' parse or the user gives up.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If (Me.DialogResult = Windows.Forms.DialogResult.OK) Then

            If IsValidEdit() Then
                ' Continue.
            Else
                ' Validation failed. Let user try again.
                e.Cancel = True
            End If

        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
