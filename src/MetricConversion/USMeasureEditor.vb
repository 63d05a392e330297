' Dialog for entering one non-negative decimal in TextBox1. A key filter lets through only digits,
' control keys and the locale's decimal separator. When the dialog is closed with OK, the text is
' parsed, and the close is cancelled until it holds a valid non-negative number, so ShowDialog
' returns OK only with parseable text.
Namespace MetricConversion
Public Class USMeasureEditor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Selecting all the text on activation means the first keystroke replaces the old value.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' acceptSeparator is always True, so each comparison below just tests whether the
        ' character matches.
        Dim acceptSeparator As Boolean = True

        'Accept numbers and control keys
        If acceptSeparator = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        ElseIf acceptSeparator = Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If

        'DETERMINE WHICH DECIMAL SEPARATOR NUMBER IS ACCEPTABLE TO HANDLE LOCALIZATION
        If acceptSeparator = ZallaLor.MathResourceStudio5.MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If

        'Reject all others
        e.Handled = True
        Exit Sub
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim val As Decimal

        If Decimal.TryParse(TextBox1.Text.Trim, val) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        ElseIf val < 0 Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Only an OK close is validated; any other close result lets the dialog shut without
            ' checking the text.
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
