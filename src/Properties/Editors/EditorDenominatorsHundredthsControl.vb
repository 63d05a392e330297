' Lets the user pick denominators by mapping a pipe-separated string onto eight check boxes and
' back again. The host sets EditorService and Denominators and then calls Setup, which ticks each
' box whose text equals one of the string's parts. Clicking OK, or pressing Return on it, rebuilds
' Denominators from the ticked boxes in array order and closes the drop-down. Setup must run
' before Close, because Close reads the array that Setup fills.
Namespace Properties.Editors
Public Class EditorDenominatorsHundredthsControl

    Private arrChkBoxes() As CheckBox
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    Private _denominators As String = String.Empty

    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    Friend Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    Friend Sub Setup()

        ' ReDim with an upper bound of 7 gives eight slots, 0 to 7, one per box, and this order
        ' sets the order of the parts that Close writes.
        ReDim arrChkBoxes(7)
        arrChkBoxes(0) = CheckBox1
        arrChkBoxes(1) = CheckBox2
        arrChkBoxes(2) = CheckBox3
        arrChkBoxes(3) = CheckBox4
        arrChkBoxes(4) = CheckBox5
        arrChkBoxes(5) = CheckBox6
        arrChkBoxes(6) = CheckBox7
        arrChkBoxes(7) = CheckBox8

        Dim ch As Char = "|"c
        Dim arrFeatures() As String = Denominators.Split(ch)

        'reset to false
        Dim i As Integer
        For i = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next

        'check boxes appropriately
        Dim strCurrentValue As String = String.Empty
        Dim k As Integer
        For k = 0 To arrFeatures.Length - 1
            strCurrentValue = arrFeatures(k)
            Dim n As Integer
            For n = 0 To arrChkBoxes.Length - 1
                ' The match is an exact, case-sensitive text comparison, so parts that match no
                ' box are ignored and repeated parts just tick the same box again.
                If arrChkBoxes(n).Text = strCurrentValue Then
                    arrChkBoxes(n).Checked = True
                    Exit For
                End If
            Next
        Next

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Return Then
            Close()
        End If
    End Sub
    Private Sub Close()

        'Build the Denominators string by checking checked items
        Dim i As Integer = 0

        Denominators = String.Empty

        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked Then
                Denominators &= arrChkBoxes(i).Text & "|"
            End If
        Next
        ' This strips the trailing pipe: with boxes "2" and "4" ticked, "2|4|" becomes "2|4".
        If Denominators <> String.Empty Then
            Denominators = Denominators.Substring(0, Denominators.Length - 1)
        Else
            ' With nothing ticked the value falls back to "2", so Denominators is never empty
            ' after OK.
            Denominators = CType(2, String)
        End If


        ' EditorService must already have been set by the host, or this call fails.
        EditorService.CloseDropDown()
    End Sub

    Private Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged
    End Sub
End Class
End Namespace
