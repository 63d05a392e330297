' Provides the dialog that edits a factors number. Typing is limited to digits and control keys,
' and an OK close is cancelled unless the text parses as an Integer.
Imports ZallaLor.MathResourceStudio5.MyMath
Public Class FactorsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Selects the whole text on activation so typing replaces the current number.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub
    ''' <summary>
    ''' Control characters such as backspace pass through; any other non-numeric key is dropped.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case Char.IsNumber(e.KeyChar)
            Case True
                e.Handled = False
            Case False
                Select Case Char.IsControl(e.KeyChar)
                    Case True
                        e.Handled = False
                    Case False
                        e.Handled = True
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Catches what key filtering cannot, such as empty text or a digit run too large for Integer,
    ''' like 99999999999.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim editValue As Integer
        If Not Integer.TryParse(Me.TextBox1.Text, editValue) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Only an OK close is validated; cancelling closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
