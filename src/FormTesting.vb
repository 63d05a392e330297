''' <summary>
''' Restricts the form's five count text boxes to digit entry and resets any box left empty or at
''' "0" to 1 when it loses focus. The KeyPress handler blocks keys, and the LostFocus handler
''' corrects whatever text remains. On load, the delay combo box starts at its first entry.
''' </summary>
Public Class FormTesting

    Private Sub FormTesting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBoxSetDelay.SelectedIndex = 0
    End Sub

    Private Sub TextBoxDesignElements_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
    TextBoxDesignElements.KeyDown
    End Sub

    Private Sub TextBoxDesignElements_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
    TextBoxGenerateAll.KeyPress, TextBoxDocuments.KeyPress, TextBoxSections.KeyPress, TextBoxDesignElements.KeyPress, TextBoxExerciseSets.KeyPress
        Dim KeyIsValid = True
        'check for valid key and set e.Handled True if invalid.
        If KeyIsValid = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf KeyIsValid = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxDesignElements_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
         TextBoxGenerateAll.LostFocus, TextBoxDocuments.LostFocus, TextBoxSections.LostFocus, TextBoxDesignElements.LostFocus, TextBoxExerciseSets.LostFocus
        Dim t As TextBox = CType(sender, TextBox)
        ' The sender is one of the five boxes; for example, a blank box or "0" becomes "1".
        If t.Text = String.Empty Or t.Text = CStr(0) Then
            t.Text = 1
        End If
    End Sub

End Class
