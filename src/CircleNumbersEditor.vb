' A modal dialog for editing up to six numbers, one per text box, which callers reach through
' TextBoxArray. Keystrokes are filtered as they are typed, so only digits, control keys, decimal
' separators and hyphens get into a box. When the dialog closes with an OK result, each enabled
' box must hold a parseable decimal between -9999999 and 9999999. If a box fails, a message is
' shown, that box gets the focus and the close is cancelled, so the caller sees OK only once every
' enabled box passes.
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class CircleNumbersEditor

    ''' <summary>
    ''' Holds the six boxes in order so callers and validation can address them by index 0 to 5; it
    ''' is filled in the constructor after InitializeComponent has created the controls.
    ''' </summary>
    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = _
            New System.Windows.Forms.TextBox() _
            {Me.TextBox1, Me.TextBox2, Me.TextBox3, _
             Me.TextBox4, Me.TextBox5, Me.TextBox6}

    End Sub 'New

    ''' <summary>
    ''' Each time the form becomes active the first box gets focus with its whole text selected, so
    ''' typing replaces the value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub 'MyEditor_Activated

    ''' <summary>
    ''' Shared by all six boxes; setting Handled to True drops the character. A hyphen is accepted
    ''' at any position, so text such as 1-2 can be typed and is then rejected by the parse check in
    ''' IsValidEdit.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress, TextBox2.KeyPress, TextBox1.KeyPress

        ' disallow anything but numerals, control keys, decimal separators and minus signs

        ' allow digits
        If Char.IsNumber(e.KeyChar) Then
            e.Handled = False
            ' allow control keys
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
            ' allow decimal separators
        ElseIf Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
            ' allow hyphens
        ElseIf e.KeyChar = "-" Then
            e.Handled = False
        Else
            ' eat it
            e.Handled = True
        End If

    End Sub 'TextBox1_KeyPress

    ''' <summary>
    ''' Runs three separate passes over enabled boxes only: parse first, then the upper bound, then
    ''' the lower bound. CDec in the later passes therefore only sees text that already parsed, and
    ''' the first failing box stops the check with its caret at the start.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim i As Integer
        Dim number As Decimal

        ' make sure all the edits are really numbers
        For i = 0 To TextBoxArray.Length - 1

            If TextBoxArray(i).Enabled Then

                If Not Decimal.TryParse(TextBoxArray(i).Text, number) Then

                    MsgBox("Not a valid number.", _
                        MsgBoxStyle.Exclamation, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    TextBoxArray(i).SelectionLength = 0
                    TextBoxArray(i).Focus()
                    Return False

                End If

            End If
        Next

        ' make sure numbers are within bounds
        For i = 0 To TextBoxArray.Length - 1

            If TextBoxArray(i).Enabled Then

                number = CDec(TextBoxArray(i).Text)

                If number > 9999999 Then

                    MsgBox("Number is too large. Maximum value is 9999999.", _
                        MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    TextBoxArray(i).SelectionLength = 0
                    TextBoxArray(i).Focus()
                    Return False

                End If

            End If
        Next

        ' make sure numbers are within bounds
        For i = 0 To TextBoxArray.Length - 1

            If TextBoxArray(i).Enabled Then

                number = CDec(TextBoxArray(i).Text)

                If number < -9999999 Then

                    MsgBox("Number is too small. Minimum value is -9999999.", _
                        MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    TextBoxArray(i).SelectionLength = 0
                    TextBoxArray(i).Focus()
                    Return False

                End If

            End If
        Next

        Return True

    End Function 'IsValidEdit

    Private Sub CircleNumbersEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' make sure all the edits are really numbers
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then
            e.Cancel = True
        End If

    End Sub 'CircleNumbersEditor_FormClosing


End Class
