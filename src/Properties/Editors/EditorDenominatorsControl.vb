Imports System.Windows.Forms.Design

Namespace Properties.Editors
''' <summary>
''' Drop-down grid of denominator check boxes, 3 to 27, for the Denominators properties of the
''' fraction sets. Denominators is a pipe list such as "3|4|5|6|8" in and out.
''' </summary>
Partial Public Class EditorDenominatorsControl

    Private arrChkBoxes() As CheckBox
    Friend Property EditorService As IWindowsFormsEditorService
    Friend Property Denominators As String = String.Empty

    ''' <summary>
    ''' Must run before the drop-down is shown, because Close reads arrChkBoxes.
    ''' </summary>
    Friend Sub Setup()
        ' Array order sets the order of values in the returned string, row by row across the grid.
        arrChkBoxes = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, _
                                      CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10, _
                                      CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15, _
                                      CheckBox16, CheckBox17, CheckBox18, CheckBox19, CheckBox20, _
                                      CheckBox21, CheckBox22, CheckBox23, CheckBox24, CheckBox25}

        If Denominators Is Nothing Then Denominators = String.Empty
        CheckBoxGridSupport.Tick(arrChkBoxes, Denominators)
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            Close()
        End If
    End Sub

    Private Sub Close()
        ' Nothing ticked falls back to the first box.
        Denominators = CheckBoxGridSupport.Ticked(arrChkBoxes, arrChkBoxes(0).Text)

        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
