''' <summary>
''' A modal dialog with two text boxes for editing one division exercise, where TextBox2 holds the
''' divisor. Keystrokes are filtered as they are typed, and validation runs only when the dialog
''' closes with OK. A failed check cancels the close and puts focus on the offending box.
''' </summary>
Public Class AdvancedDivisionNoRemaindersEditor
  Friend TextBoxArray As TextBox()

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.
    Me.TextBoxArray = New TextBox() {TextBox1, TextBox2}
  End Sub

  Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    Me.TextBox1.Focus()
    Me.TextBox1.SelectionStart = 0
    Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
  End Sub

  ''' <summary>
  ''' Comparing against the constant True is the same as testing each condition directly. Digits,
  ''' control keys such as Backspace, and the minus sign pass; any other key is swallowed.
  ''' </summary>
  Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
    Const valid As Boolean = True
    If valid = Char.IsNumber(e.KeyChar) Then
      e.Handled = False
    ElseIf valid = Char.IsControl(e.KeyChar) Then
      e.Handled = False
    ElseIf valid = (e.KeyChar = "-"c) Then
      e.Handled = False
    Else
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' Each box must parse as a Decimal in the current culture, checked in array order so the first
  ''' bad box gets focus. After that the divisor must not be zero.
  ''' </summary>
  Private Function IsValidEdit() As Boolean
    Dim i As Integer
    Dim integerOut As Decimal
    For i = 0 To Me.TextBoxArray.Length - 1
      If Decimal.TryParse(Me.TextBoxArray(i).Text, integerOut) = False Then
        MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
        Me.TextBoxArray(i).SelectionStart = 0
        Me.TextBoxArray(i).SelectionLength = 20
        Me.TextBoxArray(i).Focus()
        Return False
      End If
    Next
    ' Parse is safe to call here because the loop above has already confirmed that TextBox2
    ' parses.
    If Decimal.Parse(Me.TextBox2.Text) = 0 Then
      MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
      Me.TextBox2.SelectionStart = 0
      Me.TextBox2.SelectionLength = 20
      Me.TextBox2.Focus()
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Closing by any result other than OK skips validation, so cancelling always closes the dialog.
  ''' </summary>
  Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
      If Me.IsValidEdit() = False Then e.Cancel = True
    End If
  End Sub
End Class
