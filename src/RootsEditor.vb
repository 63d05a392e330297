''' <summary>
''' Dialog with two number boxes: keystrokes limit TextBox1 to the digits 2 to 6 and TextBox2 to any
''' digit, and both boxes also allow control keys such as Backspace. On activation the first box
''' gets focus with its text selected. Closing with an OK result requires both boxes to parse as
''' whole numbers; otherwise it shows a message, reselects the first box and cancels the close.
''' </summary>
Public Class RootsEditor

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Form Locations"

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

#End Region

#Region "TextBox KeyPress Events"

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim inputChar As String = String.Empty
        Dim checkValue As Boolean = True

        ' Char.IsNumber also admits characters such as superscripts and fractions; here only the
        ' five listed digits pass, while TextBox2 lets such characters through and IsValidEdit
        ' then rejects them.
        If checkValue = Char.IsNumber(e.KeyChar) Then
            inputChar = e.KeyChar

            Select Case inputChar
                Case "2", "3", "4", "5", "6"
                    e.Handled = False
                Case Else
                    e.Handled = True
            End Select
        Else
            If checkValue = Char.IsControl(e.KeyChar) Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim checkValue As Boolean = True

        If checkValue = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        Else
            If checkValue = Char.IsControl(e.KeyChar) Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub

#End Region

#Region "Form Validation"

    Private Function IsValidEdit() As Boolean
        Dim num As Integer

        ' Or evaluates both parses, and either failing keeps the dialog open.
        If Int32.TryParse(TextBox1.Text, num) = False Or Int32.TryParse(TextBox2.Text, num) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Return True
    End Function

#End Region

#Region "Form Closing"

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

End Class
