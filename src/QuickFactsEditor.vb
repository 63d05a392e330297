''' <summary>
''' Dialog for editing two integer entries. Key presses in both boxes let through only number
''' characters and control keys. Closing with OK is refused until both trimmed texts parse as
''' Integer, and the dialog stays open with focus on the first box that fails.
''' </summary>
Public Class QuickFactsEditor

#Region "Constructor & Events"

    Public Sub New()

        ' This call is required by the Windows Forms designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Selects the whole first box so typing replaces its current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

#End Region


#Region "Validate Entry"

    ''' <summary>
    ''' Comparing True with Char.IsNumber simply tests it; control keys such as Backspace stay
    ''' allowed and everything else is swallowed. Pasted text does not pass through KeyPress, so
    ''' IsValidEdit still checks it.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
        TextBox1.KeyPress, TextBox2.KeyPress
        Dim validInput As Boolean = True
        If validInput = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf validInput = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Text that is blank or outside the Integer range also fails TryParse.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Integer
        If Not Integer.TryParse(TextBox1.Text.Trim(), value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        ElseIf Not Integer.TryParse(TextBox2.Text.Trim(), value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 0
            TextBox2.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; any other close proceeds without checks.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True
    End Sub

#End Region

End Class
