Public Class AdvancedDivisionRemaindersEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = New TextBox() {Me.TextBox1, Me.TextBox2}
    End Sub

    ''' <summary>
    ''' Selects all text in the first box so typing replaces it. This runs on every activation, not
    ''' just the first.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Lets through digits, control keys and the minus sign. Char.IsNumber also passes other
    ''' Unicode digits, and pasted text skips this filter, so IsValidEdit still parses each box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress

        'Accepts numbers as input
        If True = Char.IsNumber(e.KeyChar) Then
            'is it a number?
            e.Handled = False
        ElseIf True = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf True = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
            'not a control, number, nor minus sign
        End If
    End Sub


    ''' <summary>
    ''' Stops at the first box that does not parse as a Decimal and selects its text. The zero check
    ''' on the divisor box runs only after both boxes parse.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        'Test each element of the array, but return specific errors

        Dim index As Int32
        Dim result As Decimal

        For index = 0 To TextBoxArray.Length - 1
            If Not Decimal.TryParse(TextBoxArray(index).Text, result) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(index).SelectionStart = 0
                TextBoxArray(index).SelectionLength = 20
                TextBoxArray(index).Focus()
                Return False
            End If
        Next index

        'Here we check for the division by zeros
        If Decimal.Parse(TextBox2.Text) = 0 Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 20
            Me.TextBox2.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Only an OK close is validated; Cancel or the close box always closes the form.
    ''' </summary>
    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Cancel the closure of the form... something is not right on a practical or mathematical standpoint.  Prevents results from being calculated.

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub



End Class
