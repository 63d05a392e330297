' Lists each problem as a grid row with an editable active checkbox beside its read-only value. On
' OK, the checkbox states are written back by row position into the collection given to the
' constructor. A select-all checkbox sets every row at once.
Namespace Algebra
Public Class ProblemSelector
    Private _problems As MyCollections.TCollection(Of NumberProblem)
    Public ReadOnly Property Problems() As MyCollections.TCollection(Of NumberProblem)
        Get
            Return _problems
        End Get
    End Property
    Public Sub New(ByVal problems As MyCollections.TCollection(Of NumberProblem))
        InitializeComponent()
        _problems = problems

        'Add list of pattern items
        Dim i As Integer
        ' Row i mirrors problems(i); ButtonOk_Click relies on this order to map rows back.
        For i = 0 To problems.Count - 1
            DataGridView.Rows.Add()
            DataGridView.Rows(i).Cells(0).Value = problems(i).Active
            DataGridView.Rows(i).Cells(1).Value = problems(i).Value
        Next

        'Define cell readonly status
        DataGridView.Columns(1).ReadOnly = True
        DataGridView.Columns(0).ReadOnly = False
    End Sub
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        'Retrieve information from grid and store in pattern
        Dim Row As DataGridViewRow, i As Integer
        For Each Row In DataGridView.Rows
            Try
                ' Continue For skips the i increment, so the new-row placeholder never shifts the
                ' row-to-problem mapping.
                If Row.IsNewRow Then Continue For
                ' An empty cell leaves that problem's flag unchanged.
                If Not Row.Cells(0).Value Is Nothing Then
                    Problems(i).Active = CBool(Row.Cells(0).Value)
                End If
            Catch ex As NullReferenceException
                'Do nothing
            End Try
            i += 1
        Next
    End Sub

    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        ' These changes reach the problems only when OK is clicked.
        Dim i As Boolean = CheckBoxSelect.Checked
        Dim Row As DataGridViewRow
        For Each Row In DataGridView.Rows
            Row.Cells(0).Value = i
        Next
    End Sub
End Class
End Namespace
