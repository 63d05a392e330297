''' <summary>
''' Dialog for editing the two fractions of one subtraction exercise, each entered as whole number,
''' numerator and denominator text boxes. Setup fills the boxes from a group, and key presses are
''' limited to digits and control keys. Closing with OK is blocked until IsValidEdit accepts every
''' box, and AcquireEditedValues then builds a new group from the text.
''' </summary>
Public Class FractionsSubtractionEditor
    Inherits System.Windows.Forms.Form


    Public Sub New()

        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Each activation puts the cursor in the first whole-number box with its text selected, so
    ''' typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub
    ''' <summary>
    ''' Expects at least two fractions: index 0 fills the first row and index 1 the second. A whole
    ''' number equal to Nothing, which for a numeric value is zero, is shown as an empty box.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As Fractions.FractionGroup)
        'populate the values
        If fractionValueGroup.Fractions(0).CardinalNumber = Nothing Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fractionValueGroup.Fractions(0).CardinalNumber)
        End If

        txtNum1.Text = CStr(fractionValueGroup.Fractions(0).Numerator)
        txtDen1.Text = CStr(fractionValueGroup.Fractions(0).Denominator)


        If fractionValueGroup.Fractions(1).CardinalNumber = Nothing Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = CStr(fractionValueGroup.Fractions(1).CardinalNumber)
        End If
        txtNum2.Text = CStr(fractionValueGroup.Fractions(1).Numerator)
        txtDen2.Text = CStr(fractionValueGroup.Fractions(1).Denominator)

    End Sub
    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtNum1.KeyPress, txtDen1.KeyPress, txtWhl1.KeyPress, _
        txtNum2.KeyPress, txtDen2.KeyPress, txtWhl2.KeyPress

        ' Digits and control keys such as Backspace pass through; every other key is discarded.
        ' Char.IsNumber also accepts numerals outside 0 to 9, and IsValidEdit then checks these
        ' with Integer.TryParse.
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Checks the numerator and denominator of each fraction, then the whole numbers, and stops at
    ''' the first bad box. Numerators and denominators must be non-empty, not "0" and parse as
    ''' integers; a denominator that parses to zero, such as "00", is also rejected. Empty
    ''' whole-number boxes are allowed.
    ''' </summary>
    Private Function IsValidEdit() As Boolean


        Dim value As Integer
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) OrElse Not Integer.TryParse(txtNum1.Text, value) Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf txtDen1.Text = "" Or txtDen1.Text = CStr(0) OrElse Not Integer.TryParse(txtDen1.Text, value) OrElse value = 0 Then
            InvalidMessage(txtDen1)
            Return False
        ElseIf txtNum2.Text = "" Or txtNum2.Text = CStr(0) OrElse Not Integer.TryParse(txtNum2.Text, value) Then
            InvalidMessage(txtNum2)
            Return False
        ElseIf txtDen2.Text = "" Or txtDen2.Text = CStr(0) OrElse Not Integer.TryParse(txtDen2.Text, value) OrElse value = 0 Then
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
    ''' <summary>
    ''' Shows the warning, then selects the box's text and focuses the box so the user can type a
    ''' new value.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As System.Windows.Forms.TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Empty whole-number boxes are set to 0 before parsing, so both fractions get explicit whole
    ''' parts. CInt needs valid integer text, which IsValidEdit checks when the dialog closes with
    ''' OK.
    ''' </summary>
    Public Function AcquireEditedValues() As Fractions.FractionGroup
        Dim group As New Fractions.FractionGroup
        Dim fraction As Fractions.Fraction
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)
        If txtWhl2.Text = String.Empty Then txtWhl2.Text = CStr(0)
        fraction = New Fractions.Fraction(CInt(txtNum1.Text), _
                                          CInt(txtDen1.Text), _
                                          CInt(txtWhl1.Text))
        group.Fractions.Add(fraction)
        fraction = New Fractions.Fraction(CInt(txtNum2.Text), _
                                          CInt(txtDen2.Text), _
                                          CInt(txtWhl2.Text))
        group.Fractions.Add(fraction)
        Return group
    End Function

    ''' <summary>
    ''' Only an OK close is validated. An invalid edit cancels the close and keeps the dialog open,
    ''' while any other result closes it without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True
    End Sub

End Class
