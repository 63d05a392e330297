' Drop-down editor control that edits a pipe-delimited list of check box captions. The caller sets
' Values and EditorService, then calls Setup, which builds the check box array and ticks each box
' whose Text matches an entry in Values. The other buttons tick or untick ranges of that array.
' OK, by click or Enter, runs Close, which rebuilds Values from the ticked boxes and closes the
' drop-down through EditorService.
Imports System.Windows.Forms

Namespace Properties.Editors
Public Class EditorQuickFactsControl

    ''' <summary>
    ''' Holds CheckBox0 through CheckBox20 in index order, so index n is CheckBoxn; it stays Nothing
    ''' until Setup runs, so every button handler needs Setup called first.
    ''' </summary>
    Private arrChkBoxes() As CheckBox

    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    ''' <summary>
    ''' Captions joined by "|", e.g. "A|C"; Setup reads it and Close rewrites it.
    ''' </summary>
    Friend Property Values As String = String.Empty
    Sub New()
        InitializeComponent()
    End Sub


    Friend Sub Setup()
        Dim chkBoxes() As CheckBox = {CheckBox0, _
         CheckBox1, _
        CheckBox2, _
        CheckBox3, _
        CheckBox4, _
        CheckBox5, _
        CheckBox6, _
        CheckBox7, _
        CheckBox8, _
        CheckBox9, _
        CheckBox10, _
        CheckBox11, _
        CheckBox12, _
        CheckBox13, _
        CheckBox14, _
        CheckBox15, _
        CheckBox16, _
        CheckBox17, _
        CheckBox18, _
        CheckBox19, _
        CheckBox20}
        arrChkBoxes = chkBoxes

        'Load up the array of what the intended check marks are
        Dim arrToCheck() As String = Values.Split("|"c)

        'reset all checkboxes
        For i = 0 To arrChkBoxes.Length - 1
            ' Clearing first means boxes ticked by an earlier Setup call do not stay ticked.
            arrChkBoxes(i).Checked = False
        Next

        Dim strCk As String = String.Empty 'string to find 
        ' An empty Values splits into one empty entry, which ticks only a box whose Text is empty.
        For i = 0 To arrToCheck.Length - 1
            strCk = arrToCheck(i)
            For j = 0 To arrChkBoxes.Length - 1
                If arrChkBoxes(j).Text = strCk Then
                    'this is a hit!
                    arrChkBoxes(j).Checked = True
                    ' Only the first box with matching Text is ticked; a caption repeated in
                    ' Values just ticks the same box again.
                    Exit For
                End If
            Next
        Next
    End Sub
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Close()
        End If
    End Sub

    Private Sub ButtonClear_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonClear.Click
        ' Starts at index 1, so CheckBox0 keeps its state.
        For i = 1 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub

    Private Sub ButtonClear_KeyUp(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles ButtonClear.KeyUp
        If e.KeyCode = Keys.Enter Then
            For i = 1 To arrChkBoxes.Length - 1
                arrChkBoxes(i).Checked = False
            Next
        End If
    End Sub
    Private Sub Button1to10_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button1to10.Click
        ' Indices 1 to 10 are CheckBox1 to CheckBox10; boxes already ticked outside this range
        ' stay ticked.
        For i = 1 To 10
            arrChkBoxes(i).Checked = True
        Next
    End Sub
    Private Sub Button1to10_KeyUp(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles Button1to10.KeyUp
        If e.KeyCode = Keys.Enter Then
            For i = 1 To 10
                arrChkBoxes(i).Checked = True
            Next
        End If
    End Sub
    Private Sub Button11to20_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button11to20.Click
        For i = 11 To 20
            arrChkBoxes(i).Checked = True
        Next
    End Sub
    Private Sub Button11to20_KeyUp(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles Button11to20.KeyUp
        If e.KeyCode = Keys.Enter Then
            For i = 11 To 20
                arrChkBoxes(i).Checked = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds Values in array order, not the order of the incoming string: with boxes "A", "B", "C"
    ''' and C then A ticked, the loop gives "A|C|" and the trim below gives "A|C".
    ''' </summary>
    Private Sub Close()

        Dim i As Integer = 0

        Values = String.Empty
        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked = True Then
                Values = Values & arrChkBoxes(i).Text & "|"
            End If
        Next
        If Values <> String.Empty Then
            Values = Values.Substring(0, Values.Length - 1)
        Else
            ' With nothing ticked, the Integer 0 converts to the string "0".
            Values = 0
        End If
        ' EditorService must be set by the caller before this runs.
        EditorService.CloseDropDown()
    End Sub
    Private Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox10.CheckedChanged, CheckBox11.CheckedChanged, CheckBox12.CheckedChanged, CheckBox13.CheckedChanged, CheckBox14.CheckedChanged, CheckBox15.CheckedChanged, CheckBox16.CheckedChanged, CheckBox17.CheckedChanged, CheckBox18.CheckedChanged, CheckBox19.CheckedChanged, CheckBox2.CheckedChanged, CheckBox20.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged, CheckBox9.CheckedChanged, CheckBox0.CheckedChanged

        'here is where we could grab the value if we wanted

    End Sub

End Class
End Namespace
