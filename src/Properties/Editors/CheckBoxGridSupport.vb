Namespace Properties.Editors
''' <summary>
''' Shared work of the drop-down grids of check boxes (EditorDenominatorsControl,
''' EditorVariableLettersControl), whose value is a pipe list of the ticked boxes' labels, such as
''' "3|4|5".
''' </summary>
Friend NotInheritable Class CheckBoxGridSupport

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Ticks the boxes whose labels the pipe list names and clears the others. Values that match no
    ''' box label are ignored.
    ''' </summary>
    Public Shared Sub Tick(ByVal boxes As CheckBox(), ByVal pipeList As String)
        Dim values As String() = pipeList.Split("|"c)

        For idx As Integer = 0 To boxes.Length - 1
            boxes(idx).Checked = False
        Next

        For Each value As String In values
            For idx As Integer = 0 To boxes.Length - 1
                If boxes(idx).Text = value.Trim Then
                    boxes(idx).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The pipe list of the ticked boxes' labels, in box order. Nothing ticked gives the fallback, so
    ''' the setting is never left empty.
    ''' </summary>
    Public Shared Function Ticked(ByVal boxes As CheckBox(), ByVal fallback As String) As String
        Dim labels As New List(Of String)
        For i As Integer = 0 To boxes.Length - 1
            If boxes(i).Checked Then labels.Add(boxes(i).Text)
        Next

        If labels.Count = 0 Then labels.Add(fallback)
        Return String.Join("|", labels.ToArray())
    End Function

End Class
End Namespace
