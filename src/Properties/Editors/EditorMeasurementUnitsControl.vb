' Lets the user pick unit names for a pipe-delimited Units string using eight check boxes in a
' drop-down editor. Callers set Units and EditorService, then call Setup, which clears every box
' and ticks each one whose text appears in Units. Clicking OK, or pressing Enter on it, rebuilds
' Units from the ticked boxes and closes the drop-down.
Namespace Properties.Editors
Public Class EditorMeasurementUnitsControl

    Dim arrChkBoxes() As CheckBox
    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    Friend Property Units As String = String.Empty

    Friend Sub Setup()
        arrChkBoxes = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, _
                                      CheckBox5, CheckBox6, CheckBox7, CheckBox8}
        ' An empty Units splits into one empty entry, which ticks nothing unless a box's text is
        ' empty.
        Dim arrStr() As String = Units.Split("|"c)
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
        Dim strCheckMe As String = String.Empty
        For j As Integer = 0 To arrStr.Length - 1
            strCheckMe = arrStr(j)
            For k As Integer = 0 To arrChkBoxes.Length - 1
                If arrChkBoxes(k).Text = strCheckMe Then
                    arrChkBoxes(k).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Close()
    End Sub


    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Close()
        End If
    End Sub

    Private Sub Close()

        Dim i As Integer = 0
        Units = String.Empty
        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked = True Then
                Units &= arrChkBoxes(i).Text & "|"
            End If
        Next

        If Units <> String.Empty Then
            ' Strips the trailing separator. For example, ticking "m" then "cm" builds "m|cm|",
            ' which is stored as "m|cm".
            Units = Units.Substring(0, Units.Length - 1)
        Else
            Units = ""
        End If

        Me.EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
