' Edits a pair of mixed-number fractions in a dialog. Setup fills six text boxes from the first
' two fractions of a FractionGroup, and a key filter lets only digits and control keys through.
' When the dialog closes with OK, IsValidEdit checks every box and cancels the close at the first
' bad one, so the caller's AcquireEditedValues call sees only text that parses. A whole part of 0
' is shown as an empty box, and an empty box is read back as 0, so the two round-trip.
Imports System.Windows.Forms

Namespace Fractions
Public Class ComparingFractionsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Selecting all of the first whole-number box means the first keystroke replaces its contents.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.txtWhl1.Focus()
        Me.txtWhl1.SelectionStart = 0
        Me.txtWhl1.SelectionLength = Me.txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' Expects at least two fractions in the group. A whole part of zero is left blank, so 0 and
    ''' 3/4 shows as blank, 3 and 4.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As FractionGroup)

        'first fraction
        If fractionValueGroup.Fractions(0).CardinalNumber = 0 Then
            Me.txtWhl1.Text = String.Empty
        Else
            Me.txtWhl1.Text = fractionValueGroup.Fractions(0).CardinalNumber
        End If
        Me.txtNum1.Text = fractionValueGroup.Fractions(0).Numerator
        Me.txtDen1.Text = fractionValueGroup.Fractions(0).Denominator

        'second fraction
        If fractionValueGroup.Fractions(1).CardinalNumber = 0 Then
            Me.txtWhl2.Text = String.Empty
        Else
            Me.txtWhl2.Text = fractionValueGroup.Fractions(1).CardinalNumber
        End If
        Me.txtNum2.Text = fractionValueGroup.Fractions(1).Numerator
        Me.txtDen2.Text = fractionValueGroup.Fractions(1).Denominator

    End Sub

    ''' <summary>
    ''' Only digits and control characters such as Backspace pass. A minus sign or decimal point is
    ''' swallowed. Pasted text does not go through KeyPress, so IsValidEdit checks the boxes again
    ''' on close.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum2.KeyPress, txtNum1.KeyPress, txtWhl2.KeyPress, txtWhl1.KeyPress, txtDen2.KeyPress, txtDen1.KeyPress
        Select Case True
            Case e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c
                e.Handled = False
            Case Char.IsControl(e.KeyChar) = True
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Numerators and denominators must be whole numbers greater than zero, but whole-number boxes may be
    ''' empty. Boxes are checked in this order, and the first bad one gets the message and the
    ''' focus.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Select Case True
            Case Not IsPositiveNumber(Me.txtNum1.Text)
                InvalidMessage(Me.txtNum1)
                Return False
            Case Not IsPositiveNumber(Me.txtDen1.Text)
                InvalidMessage(Me.txtDen1)
                Return False
            Case Not IsPositiveNumber(Me.txtNum2.Text)
                InvalidMessage(Me.txtNum2)
                Return False
            Case Not IsPositiveNumber(Me.txtDen2.Text)
                InvalidMessage(Me.txtDen2)
                Return False
            Case Not IsWholeNumberOrEmpty(Me.txtWhl1.Text)
                InvalidMessage(Me.txtWhl1)
                Return False
            Case Not IsWholeNumberOrEmpty(Me.txtWhl2.Text)
                InvalidMessage(Me.txtWhl2)
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' NumberStyles.None with the invariant culture accepts only plain digits, with no sign, spaces
    ''' or separators. So "007" passes as 7, while "0", "" and anything above Integer.MaxValue fail.
    ''' </summary>
    Private Shared Function IsPositiveNumber(ByVal text As String) As Boolean
        Dim value As Integer
        Return Integer.TryParse(text, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, value) AndAlso value > 0
    End Function

    Private Shared Function IsWholeNumberOrEmpty(ByVal text As String) As Boolean
        Dim value As Integer
        ' Unlike IsPositiveNumber, this also accepts 0.
        Return text = String.Empty OrElse Integer.TryParse(text, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, value)
    End Function

    ''' <summary>
    ''' After the message, the box's text is selected and the box gets focus, so the user can retype
    ''' at once.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Call only after an OK close has passed validation, because CInt throws on empty or
    ''' non-numeric text. Empty whole-number boxes are written back as "0" first. For example, a
    ''' blank whole box with 1 and 2 becomes New Fraction(1, 2, 0).
    ''' </summary>
    Public Function AcquireEditedValues() As FractionGroup
        Dim fractionValueGroup As New FractionGroup
        Dim fractionValue As Fraction

        'first fraction
        If Me.txtWhl1.Text = String.Empty Then
            Me.txtWhl1.Text = CStr(0)
        End If
        If Me.txtWhl2.Text = String.Empty Then
            Me.txtWhl2.Text = CStr(0)
        End If
        fractionValue = New Fraction(CInt(Me.txtNum1.Text), CInt(Me.txtDen1.Text), CInt(Me.txtWhl1.Text))
        fractionValueGroup.Fractions.Add(fractionValue)

        'second fraction
        fractionValue = New Fraction(CInt(Me.txtNum2.Text), CInt(Me.txtDen2.Text), CInt(Me.txtWhl2.Text))
        fractionValueGroup.Fractions.Add(fractionValue)

        Return fractionValueGroup
    End Function

    ''' <summary>
    ''' Only an OK close is validated, so Cancel always closes. Setting e.Cancel keeps the dialog
    ''' open, so ShowDialog cannot return OK while any box is invalid.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Me.IsValidEdit = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
