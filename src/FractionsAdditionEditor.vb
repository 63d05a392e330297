''' <summary>
''' Dialog for editing the two mixed-number operands of one addition exercise, each split into
''' whole, numerator and denominator text boxes. Setup fills the boxes from a fraction group, and
''' key filtering limits input to digits and control keys. Closing with OK runs IsValidEdit and
''' cancels the close while any box is invalid. After an OK close the caller reads the values back
''' with AcquireEditedValues, which relies on that validation having passed.
''' </summary>
Public Class FractionsAdditionEditor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each time the dialog is activated, the whole text of the first box is selected so that
    ''' typing replaces it at once.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.txtWhl1.Focus()
        Me.txtWhl1.SelectionStart = 0
        Me.txtWhl1.SelectionLength = Me.txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' Expects at least two fractions in the group; a whole part of 0 is shown as an empty box,
    ''' while numerators and denominators are shown even when they are zero.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As Fractions.FractionGroup)
        If fractionValueGroup.Fractions(0).CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = fractionValueGroup.Fractions(0).CardinalNumber
        End If
        txtNum1.Text = fractionValueGroup.Fractions(0).Numerator
        txtDen1.Text = fractionValueGroup.Fractions(0).Denominator
        If fractionValueGroup.Fractions(1).CardinalNumber = 0 Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = fractionValueGroup.Fractions(1).CardinalNumber
        End If
        txtNum2.Text = fractionValueGroup.Fractions(1).Numerator
        txtDen2.Text = fractionValueGroup.Fractions(1).Denominator
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl1.KeyPress, txtDen2.KeyPress, txtNum2.KeyPress, txtWhl2.KeyPress, txtDen1.KeyPress, txtNum1.KeyPress
        Dim condition As Boolean = True
        ' Select Case True runs the first Case whose expression is True: digits and control keys
        ' such as Backspace get through, and every other key is swallowed.
        Select Case condition
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Checks stop at the first invalid box, so only one message shows and focus goes to that box.
    ''' Whole-number boxes may stay empty because empty means zero.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Integer
        ' Numerators and denominators must be non-empty, non-zero and parse as Integer; for
        ' example, "0" in a numerator box or an empty denominator box stops the checks here.
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) OrElse Not Integer.TryParse(txtNum1.Text, value) Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf txtDen1.Text = "" Or Val(txtDen1.Text) = 0 OrElse Not Integer.TryParse(txtDen1.Text, value) Then
            InvalidMessage(txtDen1)
            Return False
        ElseIf txtNum2.Text = "" Or txtNum2.Text = CStr(0) OrElse Not Integer.TryParse(txtNum2.Text, value) Then
            InvalidMessage(txtNum2)
            Return False
        ElseIf txtDen2.Text = "" Or Val(txtDen2.Text) = 0 OrElse Not Integer.TryParse(txtDen2.Text, value) Then
            InvalidMessage(txtDen2)
            Return False
        ElseIf txtWhl1.Text <> "" AndAlso Not Integer.TryParse(txtWhl1.Text, value) Then
            InvalidMessage(txtWhl1)
            Return False
        ElseIf txtWhl2.Text <> "" AndAlso Not Integer.TryParse(txtWhl2.Text, value) Then
            InvalidMessage(txtWhl2)
            Return False
        Else
            Return True
        End If
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        ' Selects from the start of the box and focuses it so the rejected entry can be retyped
        ' directly.
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fractions.FractionGroup
        Dim f As Fractions.Fraction
        Dim fg As New Fractions.FractionGroup
        ' Empty whole-number boxes are filled with 0 first so the CInt calls below have something
        ' to convert; the boxes show 0 afterwards.
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = 0
        End If
        If txtWhl2.Text = String.Empty Then
            txtWhl2.Text = 0
        End If

        ' Arguments go in numerator, denominator, whole order; for whole 2, numerator 1 and
        ' denominator 3 this yields Fraction(1, 3, 2).
        f = New Fractions.Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        fg.Fractions.Add(f)
        f = New Fractions.Fraction(CInt(txtNum2.Text), CInt(txtDen2.Text), CInt(txtWhl2.Text))
        fg.Fractions.Add(f)
        Return fg
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only an OK result is checked; cancelling the close keeps the dialog open on the box that
        ' InvalidMessage focused, while other results close without validation.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
