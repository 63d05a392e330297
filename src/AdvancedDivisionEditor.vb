''' <summary>
''' Dialog for editing one division exercise: TextBox1 holds the dividend and TextBox2 the divisor.
''' Keystrokes are limited to digits, control keys, the decimal separator and the minus sign.
''' Closing with OK is cancelled until both boxes parse as decimals and the divisor is not zero.
''' </summary>
Public Class AdvancedDivisionEditor

   ''' <summary>
   ''' Lists the two boxes in dividend-then-divisor order, so IsValidEdit can check them in a loop.
   ''' </summary>
   Friend TextBoxArray As TextBox()

   Public Sub New()
      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      Me.TextBoxArray = New TextBox() {TextBox1, TextBox2}
   End Sub

#Region " Set Focus "
   Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
      TextBox1.Focus()
      TextBox1.SelectionStart = 0
      TextBox1.SelectionLength = TextBox1.Text.Length
   End Sub
#End Region

#Region "Key Press Handling / KeyPressHandler"
   Private Sub TextBox1_KeyPress(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.KeyPressEventArgs) _
         Handles TextBox2.KeyPress, TextBox1.KeyPress

      Dim accept As Boolean = True

      ' Because accept is True, each comparison reduces to its test. A keystroke passes if any
      ' test holds and is rejected only when all four fail.
      If accept = Char.IsNumber(e.KeyChar) Then
         e.Handled = False
      ElseIf accept = Char.IsControl(e.KeyChar) Then
         e.Handled = False
      ElseIf accept = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
         e.Handled = False
      ElseIf accept = (e.KeyChar = "-") Then
         e.Handled = False
      Else
         e.Handled = True
      End If
   End Sub
#End Region

   Private Function IsValidEdit() As Boolean
      Dim index As Integer
      Dim number As Decimal

      For index = 0 To Me.TextBoxArray.Length - 1
         ' The key filter still lets through text such as "1-2" or "--", so every box is parsed
         ' here. The first box that fails is selected and refocused.
         If Decimal.TryParse(Me.TextBoxArray(index).Text, number) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBoxArray(index).SelectionStart = 0
            Me.TextBoxArray(index).SelectionLength = 20
            Me.TextBoxArray(index).Focus()
            Return False
         End If
      Next

      ' Decimal.Parse cannot throw here because the loop has already confirmed that TextBox2
      ' parses.
      If Decimal.Parse(Me.TextBox2.Text) = 0D Then
         MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
         Me.TextBox2.SelectionStart = 0
         Me.TextBox2.SelectionLength = 20
         Me.TextBox2.Focus()
         Return False
      End If

      Return True
   End Function

   Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      ' Only an OK result is validated. Any other result closes the dialog without checking.
      If Me.DialogResult = Windows.Forms.DialogResult.OK Then
         If Not Me.IsValidEdit Then
            e.Cancel = True
         End If
      End If
   End Sub
End Class
