''' <summary>
''' Dialog for editing the two fractions of one division exercise, as a whole number, numerator and
''' denominator box for each fraction. Setup loads a fraction group into the boxes before the dialog
''' is shown, and key filtering lets only digits and control keys through. FormClosing validates the
''' boxes only when the result is OK, and cancels the close at the first bad entry. The caller then
''' reads the boxes back through AcquireEditedValues, which builds a new group in the same order:
''' first fraction, then second.
''' </summary>
Public Class FractionsDivisionEditor


#Region "Constructor"
    Public Sub New()

        ' This call is required by Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent call.

    End Sub
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Selecting the whole-number text means the first keystroke replaces it rather than appending
    ''' to it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' Fractions(0) fills the first row of boxes and Fractions(1) the second, and
    ''' AcquireEditedValues rebuilds the group in that same order.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As Fractions.FractionGroup)
        'Add this next piece to read values set in the fraction class.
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

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress, txtNum2.KeyPress, txtDen2.KeyPress, txtWhl1.KeyPress, txtWhl2.KeyPress
        Dim bAllowNumbers As Boolean = True
        ' bAllowNumbers is always True, so digits and control keys such as Backspace pass through
        ' while every other key is swallowed; minus signs and decimal points can't be typed.
        If bAllowNumbers = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf bAllowNumbers = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks run box by box, and the first failure reports and focuses that box and stops. Whole
    ''' numbers may be left empty, and TrimStart rejects denominators like "000" as well as "0".
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Integer
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) OrElse Not Integer.TryParse(txtNum1.Text, value) Then
            InvalidMessage(txtNum1)
            Return False
        End If
        If txtDen1.Text = "" Or txtDen1.Text.TrimStart("0"c) = "" OrElse Not Integer.TryParse(txtDen1.Text, value) Then
            InvalidMessage(txtDen1)
            Return False
        End If
        If txtNum2.Text = "" Or txtNum2.Text.TrimStart("0"c) = "" OrElse Not Integer.TryParse(txtNum2.Text, value) Then
            InvalidMessage(txtNum2)
            Return False
        End If
        If txtDen2.Text = "" Or txtDen2.Text.TrimStart("0"c) = "" OrElse Not Integer.TryParse(txtDen2.Text, value) Then
            InvalidMessage(txtDen2)
            Return False
        End If
        If txtWhl1.Text <> "" AndAlso Not Integer.TryParse(txtWhl1.Text, value) Then
            InvalidMessage(txtWhl1)
            Return False
        End If
        If txtWhl2.Text <> "" AndAlso Not Integer.TryParse(txtWhl2.Text, value) Then
            InvalidMessage(txtWhl2)
            Return False
        End If
        Return True
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, System.Windows.Forms.Application.ProductName)
        txtBox.SelectionStart = 0
        ' 20 covers any value that can parse as an Integer, so the whole entry is selected.
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fractions.FractionGroup
        'This routine gets called from OK button click event because occurs before Form_Closed.
        'Sets the fraction values based on what was changed in the editor window.
        Dim aFractionGroup As New Fractions.FractionGroup
        Dim aFraction As Fractions.Fraction
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = 0
        End If
        If txtWhl2.Text = String.Empty Then
            txtWhl2.Text = 0
        End If
        ' The box strings are converted implicitly by the Fraction constructor, which relies on
        ' IsValidEdit having already passed them as integers.
        aFraction = New Fractions.Fraction(txtNum1.Text, txtDen1.Text, txtWhl1.Text)
        aFractionGroup.Fractions.Add(aFraction)
        aFraction = New Fractions.Fraction(txtNum2.Text, txtDen2.Text, txtWhl2.Text)
        aFractionGroup.Fractions.Add(aFraction)
        Return aFractionGroup
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Only validate the entries when the dialog was confirmed.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Cancelling the close keeps the dialog open so the user can correct the flagged box.
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

End Class
