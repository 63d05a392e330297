' A drop-down property editor that lets the user pick allowed denominators from 25 checkboxes.
' Setup reads the pipe-delimited Denominators string and checks each box whose text equals one of
' its entries. Pressing OK, by click or Enter, rebuilds Denominators from the checked boxes and
' closes the drop-down through EditorService. Setup must run before Close, because Close reads the
' checkbox array that Setup builds.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Partial Public Class EditorOperationsDenominatorsControl

    ''' <summary>
    ''' Filled in Setup; its order sets the order of values that Close writes back.
    ''' </summary>
    Private arrChkBoxes() As CheckBox
    Friend Property EditorService As IWindowsFormsEditorService
    Friend Property Denominators As String = String.Empty

    Friend Sub Setup()
        arrChkBoxes = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, _
                                      CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10, _
                                      CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15, _
                                      CheckBox16, CheckBox17, CheckBox18, CheckBox19, CheckBox20, _
                                      CheckBox21, CheckBox22, CheckBox23, CheckBox24, CheckBox25}

        Dim chDelimiter As Char = "|"
        ' An empty Denominators splits into one empty entry, so it checks a box only if that box's
        ' text is empty.
        Dim arrDenominatorValues As String() = Denominators.Split(chDelimiter)

        'initialize the system value list
        For idx As Integer = 0 To arrChkBoxes.Length - 1
            ' Clears any earlier checks so that only the current Denominators value shows.
            arrChkBoxes(idx).Checked = False
        Next

        'check the valid denominator values
        Dim value As String = String.Empty
        For allowdenoms As Integer = 0 To arrDenominatorValues.Length - 1
            value = arrDenominatorValues(allowdenoms)
            For idx As Integer = 0 To arrChkBoxes.Length - 1
                If arrChkBoxes(idx).Text = value Then
                    arrChkBoxes(idx).Checked = True
                    ' Only the first box whose text matches is checked for each value.
                    Exit For
                End If
            Next
        Next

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
        'create pipe delimited return string
        Dim i As Integer = 0
        Denominators = String.Empty
        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked Then
                ' With boxes "2" and "4" checked, this builds "2|4|", and the trim below turns it
                ' into "2|4".
                Denominators += arrChkBoxes(i).Text & "|"
            End If
        Next

        If Denominators <> String.Empty Then
            'trim the extra pipe from the end
            Denominators = Denominators.Substring(0, Denominators.Length - 1)
        Else
            ' When no box is checked, the result falls back to "2" rather than staying empty.
            Denominators = CStr(2)
        End If

        EditorService.CloseDropDown()
    End Sub

    Private Sub CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged, CheckBox9.CheckedChanged, CheckBox10.CheckedChanged, CheckBox11.CheckedChanged, CheckBox12.CheckedChanged, CheckBox13.CheckedChanged, CheckBox14.CheckedChanged, CheckBox15.CheckedChanged, CheckBox16.CheckedChanged, CheckBox17.CheckedChanged, CheckBox18.CheckedChanged, CheckBox19.CheckedChanged, CheckBox20.CheckedChanged, CheckBox21.CheckedChanged, CheckBox23.CheckedChanged, CheckBox22.CheckedChanged, CheckBox24.CheckedChanged, CheckBox25.CheckedChanged
    End Sub

End Class
End Namespace
