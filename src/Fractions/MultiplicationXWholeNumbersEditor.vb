' A dialog for editing one fraction and a whole-number multiplier in three text boxes that accept
' only digits. Setup fills the boxes, and the key filter keeps out other characters. When the
' dialog closes with OK, FormClosing runs IsValidEdit and keeps the form open at the first bad
' box. After an OK close, the caller reads the fraction from the numerator and denominator boxes
' with AcquireFraction1, and reads a whole-number-only fraction from the third box with
' AcquireFraction2.
Namespace Fractions
Public Class MultiplicationXWholeNumbersEditor

    Public Sub New()

        InitializeComponent()

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        'Prepare the text box and focus.
        Me.txtNum.Focus()
        Me.txtNum.SelectionStart = 0
        Me.txtNum.SelectionLength = Me.txtNum.Text.Length

    End Sub

    Public Sub Setup(ByVal fraction As Fraction, ByVal wholeNumber As Integer)

        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        'Add numbers to controls.
        If fraction.CardinalNumber = 0 Then
            Me.txtWhl.Text = String.Empty
        Else
            Me.txtWhl.Text = fraction.CardinalNumber
        End If
        Me.txtNum.Text = fraction.Numerator
        Me.txtDen.Text = fraction.Denominator
        ' The whole-number box ends up holding the multiplier passed in, because this assignment
        ' runs last; AcquireFraction2 reads it back as the second factor.
        Me.txtWhl.Text = wholeNumber

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
                txtNum.KeyPress, txtDen.KeyPress, txtWhl.KeyPress

        'Disallow anything but numbers (0-9) in the text box.
        Select Case True
            ' Control characters such as backspace pass through so the user can still delete;
            ' anything that is neither a number nor a control character is swallowed.
            Case Char.IsNumber(e.KeyChar) = True : e.Handled = False
            Case Char.IsControl(e.KeyChar) = True : e.Handled = False
            Case Else : e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Checks the boxes in order and stops at the first failure. Every box must hold a whole number,
    ''' and numerator and denominator must not be 0.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        ' value is only a parse target. The numbers are parsed again later by AcquireFraction1 and
        ' AcquireFraction2, so TryParse here just rejects text that is too large for Integer, such
        ' as "99999999999".
        Dim value As Integer
        If Me.txtNum.Text.Trim = "" Or Me.txtNum.Text.Trim = CStr(0) OrElse Not Integer.TryParse(Me.txtNum.Text, value) Then
            InvalidMessage(Me.txtNum) : Return False
        ElseIf Me.txtDen.Text.Trim.TrimStart("0"c) = "" OrElse Not Integer.TryParse(Me.txtDen.Text, value) Then
            InvalidMessage(Me.txtDen) : Return False
        ElseIf Me.txtWhl.Text.Trim = "" OrElse Not Integer.TryParse(Me.txtWhl.Text, value) Then
            InvalidMessage(Me.txtWhl) : Return False
        End If

        Return True

    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)

        ' Shared because it works only on the box passed in; selecting the text and focusing the
        ' box lets the user retype the rejected value at once.
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub

    Public Function AcquireFraction1() As Fraction

        Dim fraction As Fraction = Nothing
        ' Empty boxes are written back as 0 so that CInt has text to convert. The whole part is
        ' left at 0 because the multiplier comes from AcquireFraction2.
        If Me.txtNum.Text.Trim = String.Empty Then Me.txtNum.Text = 0
        If Me.txtDen.Text.Trim = String.Empty Then Me.txtDen.Text = 0
        'Whole number is set later.
        fraction = New Fraction(CInt(Me.txtNum.Text.Trim), CInt(Me.txtDen.Text.Trim), 0)
        Return fraction

    End Function

    Public Function AcquireFraction2() As Fraction

        Dim fraction As Fraction = Nothing
        If Me.txtWhl.Text = String.Empty Then Me.txtWhl.Text = 0
        ' The value uses only the whole-number slot, so the multiplier is a fraction with
        ' numerator and denominator 0.
        fraction = New Fraction(0, 0, CInt(Me.txtWhl.Text.Trim))
        Return fraction

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only an OK close is checked, so Cancel always closes. Setting e.Cancel keeps the dialog
        ' open after the message has pointed at the bad box.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If

    End Sub

End Class
End Namespace
