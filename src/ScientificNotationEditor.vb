Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio5.MyMath

''' <summary>
''' Dialog for editing the number of a scientific notation exercise; OK closes only when the box
''' holds a number above zero.
''' </summary>
Public Class ScientificNotationEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Events "

    ''' <summary>
    ''' Selects the whole value so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    ''' <summary>
    ''' Lets through digits, the decimal separator and control keys such as Backspace. Pasted text
    ''' can bypass this filter, which is why IsValidEdit parses on close.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then e.Cancel = True
        End If
    End Sub

#End Region

#Region " Methods "

    Private Function IsValidEdit() As Boolean
        Dim value As Decimal

        If Not Decimal.TryParse(TextBox1.Text, Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture, value) OrElse value <= 0 Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = TextBox1.Text.Length
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If

    End Function

#End Region

End Class
