' Edits a pipe-delimited string of percent values using 25 check boxes in a drop-down. Setup
' splits Percents and checks each box whose Text equals one of the parts. Close rebuilds Percents
' from the checked boxes in box order, not input order, and then closes the drop-down. Setup must
' run before Close, because Close reads the box array that Setup fills.
Namespace Properties.Editors
Public Class EditorPercentControl

    Private arrChkBoxes() As CheckBox
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal Value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            _editorService = Value
        End Set
    End Property
    Private _percents As String = String.Empty
    Friend Property Percents() As String
        Get
            Return _percents
        End Get
        Set(ByVal Value As String)
            _percents = Value
        End Set
    End Property

    Friend Sub Setup()
        Dim arrNumbers As String()
        Dim cDelimiter As Char = "|"

        ' ReDim with an upper bound of 24 gives 25 slots, indices 0 to 24, one per box.
        ReDim arrChkBoxes(24)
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

        ' For example, "10|25" splits into "10" and "25". An empty Percents gives one empty part,
        ' which matches only a box with empty text.
        arrNumbers = Percents.Split(cDelimiter)

        ' first uncheck all the boxes on the form
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next

        Dim strResult As String = String.Empty
        For i = 0 To arrNumbers.Length - 1
            strResult = arrNumbers(i)
            ' The match is exact text. Parts with no matching box are ignored, and duplicate parts
            ' check the same box again.
            For c = 0 To arrChkBoxes.Length - 1
                If arrChkBoxes(c).Text = strResult Then
                    arrChkBoxes(c).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        ' Pressing Enter on OK commits the same way as clicking it.
        If e.KeyCode = Keys.Enter Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checking boxes "10" and "50" builds "10|50|", and the trailing delimiter is then trimmed to
    ''' give "10|50".
    ''' </summary>
    Private Sub Close()
        Dim iter As Integer = 0
        Percents = String.Empty ' Reset all numbers
        For iter = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(iter).Checked = True Then
                Percents += arrChkBoxes(iter).Text + "|" ' This is the delimiter
            End If
        Next
        If Percents <> String.Empty Then
            Percents = Percents.Substring(0, Percents.Length - 1) ' Get rid of the last delimiter
        Else
            ' When no box is checked, the result falls back to "10" rather than an empty string.
            Percents = "10" ' return at least one value.
        End If
        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
