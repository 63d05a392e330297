''' <summary>
''' Dialog for entering a base in TextBox1 and an exponent in TextBox2. Typing is limited to digits,
''' control keys and the minus sign, and all text is selected when the dialog activates. Closing
''' with OK runs a range check that cancels the close on failure: TextBox1 must hold an integer from
''' -999 to 999 and TextBox2 one from -9 to 9.
''' </summary>
Public Class ExponentsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Text Box Validation "

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        'Only numbers allowed in the textbox
        Const boolValidEntries As Boolean = True

        ' The comparisons with the True constant just test each condition. A minus is accepted
        ' anywhere, so text such as 5-3 can be typed; IsValidEdit's parse rejects it later.
        If boolValidEntries = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf boolValidEntries = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf boolValidEntries = (e.KeyChar = "-"c) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        'Make sure base and value entries are valid
        Dim tempValue As Integer

        ' Or evaluates both parses. The CInt range checks run only when both parses succeed, so
        ' they cannot fail on bad text, and focus returns to the box that failed.
        If Integer.TryParse(Me.TextBox1.Text, tempValue) = False Or Integer.TryParse(Me.TextBox2.Text, tempValue) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        ElseIf CInt(Me.TextBox1.Text.Trim()) > 999 Or CInt(Me.TextBox1.Text.Trim()) < -999 Then
            Utilities.ShowInfoMessage(My.Resources.MessageBaseMustBeBetween)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        ElseIf CInt(Me.TextBox2.Text.Trim()) > 9 Or CInt(Me.TextBox2.Text.Trim()) < -9 Then
            Utilities.ShowInfoMessage(My.Resources.MessageExponentMustBeBetween)
            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 20
            Me.TextBox2.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Only an OK close is checked: a failed check sets Cancel so the dialog stays open for
    ''' correction, while any other result closes it unchecked.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Make sure entries are valid
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub

#End Region

End Class
