Public Class PercentAdvancedEditor

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  ''' <summary>
  ''' Selecting the whole value on activation lets the first keystroke replace it.
  ''' </summary>
  Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    ' Select contents of first textbox:
    TextBox1.Focus()
    TextBox1.SelectionStart = 0
    TextBox1.SelectionLength = TextBox1.Text.Length

  End Sub

  ''' <summary>
  ''' Select Case True runs the first Case whose test equals status (True), so a key passes only if
  ''' it is a digit, the decimal separator or a control key such as Backspace; anything else,
  ''' including a minus sign, is swallowed.
  ''' </summary>
  Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress

    Dim status As Boolean = True

    Select Case True
      Case status = Char.IsNumber(e.KeyChar) : e.Handled = False '  Do not filter digits, allow edit.
      Case status = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) : e.Handled = False ' Do not filter decimal separator.
      Case status = Char.IsControl(e.KeyChar) : e.Handled = False ' Allow control characters.
      Case Else : e.Handled = True ' Filter everything other character.
    End Select

  End Sub

  Private Function IsValidEdit() As Boolean

    Dim b As Decimal

    If Not Decimal.TryParse(TextBox1.Text, b) Then
      MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
      TextBox1.SelectionStart = 0
      TextBox1.SelectionLength = 20
      TextBox1.Focus()
      Return False
    End If

    If Not Decimal.TryParse(TextBox2.Text, b) Then
      MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
      TextBox2.SelectionStart = 0
      TextBox2.SelectionLength = 20
      TextBox2.Focus()
      Return False
    End If

    Return True

  End Function

  ''' <summary>
  ''' Only OK is validated, and cancelling the close keeps the dialog open so Edit never receives
  ''' text that fails to parse.
  ''' </summary>
  Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    If DialogResult = Windows.Forms.DialogResult.OK Then
      If Not IsValidEdit() Then
        e.Cancel = True
      End If
    End If

  End Sub

End Class
