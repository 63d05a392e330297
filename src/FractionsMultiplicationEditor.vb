Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio5.Utility.Extensions

''' <summary>
''' Dialog for editing the two mixed fractions of one multiplication exercise. The Whl, Num and Den
''' boxes hold the whole number, numerator and denominator of each factor.
''' </summary>
Public Class FractionsMultiplicationEditor


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This runs every time the form is activated. It selects the whole first whole number box, so
    ''' typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' Fractions(0) and Fractions(1) must both exist. A zero whole number shows as an empty box,
    ''' while numerators and denominators show as they are.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As Fractions.FractionGroup)
        'Load the dialog with the fractionValueGroup's values.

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

    ''' <summary>
    ''' Digits and control characters such as Backspace pass. Everything else is dropped, so no sign
    ''' or decimal point can be typed.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl1.KeyPress, txtNum1.KeyPress, txtDen1.KeyPress, txtDen2.KeyPress, txtNum2.KeyPress, txtWhl2.KeyPress
        'If the key pressed is a number, let it pass.

        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
            'If the key pressed is a control character, let it pass.
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
            'If the key pressed is anything else, disallow it.
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The boxes are checked in box order, stopping at the first one that is not a whole number or,
    ''' for numerators and denominators, is empty or 0. Whole numbers may be left empty.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        'To prevent divide by zero errors check that denominator won't be zero.

        Dim value As Integer
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) OrElse Not Integer.TryParse(txtNum1.Text, value) Then
            InvalidMessage(txtNum1)
            Return False

        ElseIf txtDen1.Text.TrimStart("0"c) = "" OrElse Not Integer.TryParse(txtDen1.Text, value) Then
            InvalidMessage(txtDen1)
            Return False

        ElseIf txtNum2.Text = "" Or txtNum2.Text = CStr(0) OrElse Not Integer.TryParse(txtNum2.Text, value) Then
            InvalidMessage(txtNum2)
            Return False
        ElseIf txtDen2.Text.TrimStart("0"c) = "" OrElse Not Integer.TryParse(txtDen2.Text, value) Then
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
        txtBox.SelectionStart = 0
        ' The text is selected so the user can retype it straight away.
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub


    ''' <summary>
    ''' Builds a new group with factor 1 first and factor 2 second. The caller's group is not
    ''' changed.
    ''' </summary>
    Public Function AcquireEditedValues() As Fractions.FractionGroup
        'Set fractionValueGroup to the edited values.
        Dim fractionGroup As New Fractions.FractionGroup
        Dim fraction As Fractions.Fraction

        ' An empty whole number box becomes 0, and the box text changes too, so each Fraction gets
        ' a whole number value.
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = 0
        End If

        If txtWhl2.Text = String.Empty Then
            txtWhl2.Text = 0
        End If


        fraction = New Fractions.Fraction(txtNum1.Text, txtDen1.Text, txtWhl1.Text)

        fractionGroup.Fractions.Add(fraction)
        fraction = New Fractions.Fraction(txtNum2.Text, txtDen2.Text, txtWhl2.Text)
        fractionGroup.Fractions.Add(fraction)

        Return fractionGroup
    End Function


    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only an OK close is validated. Cancel and the close box always close the dialog, and an
        ' invalid OK keeps it open.
        If Me.DialogResult = DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
                Return

            End If

        End If

    End Sub


    
End Class
