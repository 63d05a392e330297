''' <summary>
''' Dialog for entering a time as an hour in TextBox1 and minutes in TextBox2. Key filtering lets
''' only digits and control keys reach either box. When the dialog closes with OK, IsValidEdit
''' checks both values and cancels the close on any failure, leaving the dialog open with the bad
''' box selected.
''' </summary>
Public Class TellingTimeEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Selects the whole hour text on activation so typing replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Comparing True with Char.IsNumber lets digits through, and control keys such as Backspace
    ''' pass too. Every other character is discarded by setting Handled.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim allowExpressoin As Boolean = True
        If allowExpressoin = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        If allowExpressoin = Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If

        e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim allowExpressoin As Boolean = True
        If allowExpressoin = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        If allowExpressoin = Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' The hour is accepted from 0 to 23 whatever the clock type, and minutes from 0 to 59. On
    ''' failure, the offending box's text is selected for retyping and False keeps the dialog open.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim HourCheck As Integer
        Dim MinutesCheck As Integer
        If Int32.TryParse(TextBox1.Text, MinutesCheck) = False Or _
            Int32.TryParse(TextBox2.Text, MinutesCheck) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        End If

        HourCheck = CInt(TextBox1.Text)
        Select Case HourCheck
            Case Is < 0, Is > 23
                MsgBox("Hour must be between 0 and 23.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
                Me.TextBox1.SelectionStart = 0
                Me.TextBox1.SelectionLength = 20
                Me.TextBox1.Focus()
                Return False
        End Select

        MinutesCheck = CInt(TextBox2.Text)
        Select Case MinutesCheck
            Case Is < 0, Is > 59
                MsgBox("Minutes must be between 0 and 59.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
                Me.TextBox2.SelectionStart = 0
                Me.TextBox2.SelectionLength = 20
                Me.TextBox2.Focus()
                Return False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Only an OK close is validated; any other close skips the checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub

End Class
