' Provides the dialog that MeasuringLinesExercise.Edit uses to change one line's raw length. On
' activation the text is preselected, key presses are limited to digits and control keys, and
' closing with OK is cancelled until the text parses as an integer from 25 to 1300.
Namespace Geometry
Public Class MeasuringLinesEditor
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        ' Selecting all of the text lets the first typed digit replace the old length.
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Char.IsNumber also accepts Unicode numeric characters such as superscripts, which
    ''' IsValidEdit later rejects. Pasted text does not pass through this handler.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Const accepted As Boolean = True
        If accepted = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf accepted = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim numericValue As Integer = -1
        If Integer.TryParse(Me.TextBox1.Text, numericValue) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            ' A length of 20 covers any entry that can pass the checks below, so the whole bad
            ' value is selected for retyping.
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        End If

        Dim value As Integer = CType(Me.TextBox1.Text, Integer)
        Select Case value
            ' These bounds match the 25 to 1300 range on the grid's length validators.
            Case Is > 1300
                MsgBox("Value cannot be greater than 1300.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBox1.SelectionStart = 0
                Me.TextBox1.SelectionLength = 20
                Me.TextBox1.Focus()
                Return False
            Case Is < 25
                MsgBox("Value cannot be less than 25.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBox1.SelectionStart = 0
                Me.TextBox1.SelectionLength = 20
                Me.TextBox1.Focus()
                Return False
            Case Else
                Return True
        End Select

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close keeps the dialog open with the bad entry selected. Closing any
        ' other way skips validation.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Me.IsValidEdit = False Then e.Cancel = True
    End Sub
End Class
End Namespace
