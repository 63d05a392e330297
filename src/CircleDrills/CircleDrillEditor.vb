' A modal form with one text box for entering a single number. Typing is filtered to digits,
' control keys, the current culture's decimal separator and the minus sign. When the form is
' closed with OK, the text must parse as a Decimal no greater than 9999, or the close is cancelled
' so the user can correct it.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Properties
Namespace CircleDrills
Public Class CircleDrillEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' On every activation the text box gets focus and all its text is selected, so typing replaces
    ''' the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim decimalSeparator As Char = MyMath.Utilities.GetCurrentDecimalSeparator
        Dim flag As Boolean = True

        ' Because flag is True, each test just checks its predicate. A key passes if it is a
        ' digit, a control key such as Backspace, the decimal separator or "-"; any other key is
        ' swallowed.
        If flag = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf flag = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf flag = (e.KeyChar = decimalSeparator) Then
            e.Handled = False
        ElseIf flag = (e.KeyChar = "-"c) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The key filter still allows text like "1-2" or two separators, so the value is parsed again
    ''' here. For example, "12345" parses but fails the 9999 cap.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim X As Decimal
        If Decimal.TryParse(TextBox1.Text, X) = False Then
            Utilities.ShowWarningMessage(My.Resources.MessageNotValidNumber)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        If X > 9999 Then
            Utilities.ShowWarningMessage(My.Resources.MessageNumberCannotBeGreaterThan & " " & 9999)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only OK closes are validated. Setting e.Cancel keeps the dialog open with the rejected text.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub


End Class
End Namespace
