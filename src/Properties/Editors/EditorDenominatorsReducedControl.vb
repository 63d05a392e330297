Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorDenominatorsReducedControl

    Private arrChkBoxes() As CheckBox

    Friend Property EditorService() As IWindowsFormsEditorService

    Friend Property Denominators() As String = String.Empty

    ''' <summary>
    ''' Must run before Close, which reads the array built here.
    ''' </summary>
    Friend Sub Setup()
        'Setup the array of checkboxes
        Me.arrChkBoxes = _
                    New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10, CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15}

        'Set the default checked value for the items in the list
        Dim sep As Char = "|"c

        Dim arrDenominatorsReduced() As String = Me.Denominators.Split(sep)
        Dim i, j As Integer

        'Reset all checkboxes to unchecked 
        For i = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next

        'Check item if it is in the Denominators string in the
        'data property
        Dim x As String = String.Empty
        For j = 0 To arrDenominatorsReduced.Length - 1
            x = arrDenominatorsReduced(j)
            For i = 0 To arrChkBoxes.Length - 1
                ' Matching is by the checkbox caption, so stored entries must equal the captions
                ' exactly; entries matching no box are ignored.
                If arrChkBoxes(i).Text = x Then
                    'Item is checked in the object
                    arrChkBoxes(i).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Close()
        End If
    End Sub

    Private Sub Close()        'Close the dropdown
        Dim I As Integer = 0

        'Store the checked results in the Denominators prop
        Denominators = String.Empty
        For I = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(I).Checked Then
                ' Output follows checkbox order, not the order read in Setup; ticking boxes
                ' captioned 3 and 5 gives "3|5|".
                Denominators = Denominators & arrChkBoxes(I).Text & "|"
            End If
        Next

        'Don't leave a separator character at the end 
        If Denominators <> String.Empty Then
            ' Drops the trailing bar, so "3|5|" becomes "3|5".
            Denominators = Denominators.Substring(0, Denominators.Length - 1)
        Else
            ' Nothing ticked stores "2", since an empty list is not kept; the integer becomes the
            ' string "2".
            Denominators = 2
        End If

        ' EditorService must be set before the drop-down closes.
        EditorService.CloseDropDown()
    End Sub

    Private Sub CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox10.CheckedChanged, CheckBox11.CheckedChanged, CheckBox12.CheckedChanged, CheckBox13.CheckedChanged, CheckBox14.CheckedChanged, CheckBox15.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged, CheckBox9.CheckedChanged
    End Sub
End Class
End Namespace
