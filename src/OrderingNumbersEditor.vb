' Dialog in which the user edits up to six numbers for an ordering exercise. The six text boxes
' are gathered into TextBoxArray so that both the calling exercise and the validation loops can
' reach them by index. Keystrokes are filtered to digits, control keys, the decimal separator and
' the minus sign. When the dialog is closed with OK, every enabled box is checked, and closing is
' cancelled at the first box that fails.
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class OrderingNumbersEditor
    ''' <summary>
    ''' Index order matches the number order: the caller fills and enables boxes 0 onward for each
    ''' existing number and reads them back in the same order.
    ''' </summary>
    Friend TextBoxArray() As TextBox
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = New TextBox() {TextBox1, _
                                        TextBox2, _
                                        TextBox3, _
                                        TextBox4, _
                                        TextBox5, _
                                        TextBox6}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles Me.Activated
        ' Selecting the whole text of the first box lets the user overwrite its value by typing,
        ' without clearing it first.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress, _
                                                                                                                    TextBox5.KeyPress, _
                                                                                                                    TextBox4.KeyPress, _
                                                                                                                    TextBox3.KeyPress, _
                                                                                                                    TextBox1.KeyPress, _
                                                                                                                    TextBox2.KeyPress
        Const IsTrue As Boolean = True

        ' The filter only limits which characters can be typed, so text such as "--5" or "1.2.3"
        ' still gets through and is left to IsValidEdit. Control characters are allowed so that
        ' Backspace and clipboard shortcuts keep working.
        If IsTrue = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf IsTrue = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf IsTrue = Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf IsTrue = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Runs three separate passes (parse, upper bound, lower bound) over enabled boxes only, and
    ''' stops at the first failing box in array order. Disabled boxes are never checked.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim Counter As Integer
        Dim CounterMax As Integer
        Dim Number As Decimal

        'Ensure that the objects are valid numbers.
        CounterMax = TextBoxArray.Length - 1
        For Counter = 0 To CounterMax
            If TextBoxArray(Counter).Enabled Then
                If Not Decimal.TryParse(TextBoxArray(Counter).Text, Number) Then
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                    ' Puts the caret at the start with no selection and focuses the offending box,
                    ' so the user lands on the value to correct.
                    TextBoxArray(Counter).SelectionStart = 0
                    TextBoxArray(Counter).SelectionLength = 0
                    TextBoxArray(Counter).Focus()
                    Return False
                End If
            End If
        Next Counter

        'Ensure that the numbers are not too large.
        CounterMax = TextBoxArray.Length - 1
        For Counter = 0 To CounterMax
            If TextBoxArray(Counter).Enabled Then
                ' The implicit String-to-Decimal conversion can't fail here, because the first
                ' pass already confirmed that each enabled box parses.
                Number = TextBoxArray(Counter).Text
                If Number > 9999999 Then
                    MsgBox("Number is too large. Maximum value is 9999999.", _
                        MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(Counter).SelectionStart = 0
                    TextBoxArray(Counter).SelectionLength = 0
                    TextBoxArray(Counter).Focus()
                    Return False
                End If
            End If
        Next Counter

        'Ensure that the numbers are not too small.
        CounterMax = TextBoxArray.Length - 1
        For Counter = 0 To CounterMax
            If TextBoxArray(Counter).Enabled Then
                Number = TextBoxArray(Counter).Text
                If Number < -9999999 Then
                    MsgBox("Number is too small. Minimum value is -9999999.", _
                        MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(Counter).SelectionStart = 0
                    TextBoxArray(Counter).SelectionLength = 0
                    TextBoxArray(Counter).Focus()
                    Return False
                End If
            End If
        Next Counter

        'All checks pass, return true.
        Return True
    End Function

    ''' <summary>
    ''' Validation runs only for OK. Cancel or any other result closes the dialog without checks.
    ''' Setting e.Cancel keeps the dialog open after a failed check.
    ''' </summary>
    Private Sub OrderingNumbersEditor_FormClosing(ByVal sender As Object, _
                                                   ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                                   Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
