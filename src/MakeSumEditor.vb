''' <summary>
''' Dialog for editing an exercise's two numbers in TextBox1 and TextBox2. Typing is limited to
''' digit and control characters. Closing with OK is cancelled while either box fails Decimal
''' parsing, and the failing box gets focus with its text selected.
''' </summary>
Public Class MakeSumEditor
    Friend TextBoxArray() As TextBox
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Validation checks the boxes in this array order, TextBox1 first.
        Me.TextBoxArray = New TextBox() {TextBox1, TextBox2}

    End Sub

    ''' <summary>
    ''' Selecting all the text means the first keystroke replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length

    End Sub

    ''' <summary>
    ''' Blocks minus signs and decimal points along with every other character that is neither a
    ''' digit nor a control key.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress

        Dim testBoolean As Boolean = True
        If testBoolean = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf testBoolean = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Function IsValidEdit() As Boolean

        Dim i As Integer
        Dim d As Decimal

        For i = 0 To Me.TextBoxArray.Length - 1
            ' Empty text fails, and only the first failing box is reported.
            If Not Decimal.TryParse(Me.TextBoxArray(i).Text, d) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(i).SelectionStart = 0
                Me.TextBoxArray(i).SelectionLength = 20
                Me.TextBoxArray(i).Focus()
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Only a close with OK is validated; any other result closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (Me.DialogResult = Windows.Forms.DialogResult.OK) Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
