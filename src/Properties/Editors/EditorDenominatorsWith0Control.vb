' Lets the user pick denominators from 25 check boxes in a drop-down editor and turns the choice
' back into one pipe-separated string. Setup loads the boxes into an array, clears them, and
' checks each box whose caption matches a piece of Denominators. Confirming with the OK button, by
' click or Enter, calls Close, which rebuilds Denominators from the checked captions and closes
' the drop-down through EditorService.
Namespace Properties.Editors
Public Class EditorDenominatorsWith0Control
    ''' <summary>
    ''' Holds the 25 check boxes in a fixed order; Setup fills it and Close reads it, so Setup must
    ''' run before Close.
    ''' </summary>
    Dim arrChkBoxes() As CheckBox

    Friend Sub Setup()
        ReDim arrChkBoxes(0 To 24)
        arrChkBoxes(0) = CheckBox1
        arrChkBoxes(1) = CheckBox2
        arrChkBoxes(2) = CheckBox3
        arrChkBoxes(3) = CheckBox4
        arrChkBoxes(4) = CheckBox5
        arrChkBoxes(5) = CheckBox6
        arrChkBoxes(6) = CheckBox7
        arrChkBoxes(7) = CheckBox8
        arrChkBoxes(8) = CheckBox9
        arrChkBoxes(9) = CheckBox10
        arrChkBoxes(10) = CheckBox11
        arrChkBoxes(11) = CheckBox12
        arrChkBoxes(12) = CheckBox13
        arrChkBoxes(13) = CheckBox14
        arrChkBoxes(14) = CheckBox15
        arrChkBoxes(15) = CheckBox16
        arrChkBoxes(16) = CheckBox17
        arrChkBoxes(17) = CheckBox18
        arrChkBoxes(18) = CheckBox19
        arrChkBoxes(19) = CheckBox20
        arrChkBoxes(20) = CheckBox21
        arrChkBoxes(21) = CheckBox22
        arrChkBoxes(22) = CheckBox23
        arrChkBoxes(23) = CheckBox24
        arrChkBoxes(24) = CheckBox25
        Dim cSplitChar As Char = "|"c
        ' Each piece is matched against box captions; for example "2|5" checks the boxes captioned
        ' 2 and 5, and a piece with no matching caption is dropped.
        Dim arrVals As String() = Denominators.Split(cSplitChar)

        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
        Dim strVal As String = String.Empty
        For i As Integer = 0 To arrVals.Length - 1
            strVal = arrVals(i)
            For n As Integer = 0 To arrChkBoxes.Length - 1
                ' Exit For stops at the first box with that caption, so a repeated piece only
                ' re-checks the same box.
                If arrChkBoxes(n).Text = strVal Then arrChkBoxes(n).Checked = True : Exit For
            Next
        Next
    End Sub
    ''' <summary>
    ''' Must be set before Close runs, since Close calls CloseDropDown on it.
    ''' </summary>
    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    Friend Property Denominators As String = String.Empty
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Close()
        End If
    End Sub

    Private Sub Close()
        Dim i As Integer = 0
        ' Rebuilt in check-box order, not the order of the original string, so "5|2" comes back as
        ' "2|5" when the box captioned 2 comes before the one captioned 5.
        Denominators = String.Empty
        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked Then
                Denominators &= arrChkBoxes(i).Text & "|"
            End If
        Next
        ' Trims the trailing pipe; with nothing checked the value falls back to "2", so it is
        ' never left empty.
        If Denominators <> String.Empty Then
            Denominators = Denominators.Substring(0, Denominators.Length - 1)
        Else
            Denominators = CStr(2)
        End If
        EditorService.CloseDropDown()
    End Sub

    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged, CheckBox9.CheckedChanged, CheckBox10.CheckedChanged, CheckBox11.CheckedChanged, CheckBox12.CheckedChanged, CheckBox13.CheckedChanged, CheckBox14.CheckedChanged, CheckBox15.CheckedChanged, CheckBox16.CheckedChanged, CheckBox17.CheckedChanged, CheckBox18.CheckedChanged, CheckBox19.CheckedChanged, CheckBox20.CheckedChanged, CheckBox21.CheckedChanged, CheckBox22.CheckedChanged, CheckBox23.CheckedChanged, CheckBox24.CheckedChanged, CheckBox25.CheckedChanged
    End Sub
End Class
End Namespace
