' Lets the user tick which shopping problems are active in a dialog grid, then writes the ticks
' back to the collection it was given. Row i of the grid mirrors item i of the collection: column
' 0 holds Active and is editable, and column 1 shows Value read-only. The OK button copies the
' checked states back by row position. Closing with an OK result is cancelled while no row is
' ticked.
Namespace Money
Public Class ProblemSelector
    Private _problems As MyCollections.TCollection(Of ShoppingProblem)

#Region "PROPERTIES"

    Public ReadOnly Property Problems() As MyCollections.TCollection(Of ShoppingProblem)
        Get
            Return _problems
        End Get

    End Property

#End Region

    Public Sub New(ByVal problems As MyCollections.TCollection(Of ShoppingProblem))
        InitializeComponent()
        Me._problems = problems
        ' Rows are added in collection order, which the OK handler relies on to map row i back to
        ' Problems(i).
        For i As Integer = 0 To problems.Count - 1
            Me.DataGridView.Rows.Add()
            Me.DataGridView.Rows(i).Cells(0).Value = problems(i).Active
            Me.DataGridView.Rows(i).Cells(1).Value = problems(i).Value
        Next i
        Me.DataGridView.Columns(1).ReadOnly = True
        Me.DataGridView.Columns(0).ReadOnly = False
    End Sub

#Region "EVENT HANDLERS"

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Nothing is written back while no row is ticked.
        If Not Me.IsAtLeastOneActive() Then Return
        Dim i As Integer
        ' i counts rows in grid order so it stays aligned with the collection; the new-row
        ' placeholder is skipped before the count advances.
        For Each row As DataGridViewRow In Me.DataGridView.Rows
            Try
                If row.IsNewRow Then Continue For
                If row.Cells(0).Value Is Nothing = False Then
                    ' A row whose check cell is empty keeps the problem's current Active value.
                    Problems(i).Active = CBool(row.Cells(0).Value)
                End If
            Catch ex As NullReferenceException
            End Try
            i = i + 1
        Next row
    End Sub

    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim state As Boolean = Me.CheckBoxSelect.Checked
        For Each row As DataGridViewRow In Me.DataGridView.Rows
            ' Ticks or clears every row at once.
            row.Cells(0).Value = state
        Next row
    End Sub

    Private Sub ProblemSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsAtLeastOneActive() Then
                Utilities.ShowWarningMessage("At least one problem must be active.")
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

#Region "METHODS"

    ''' <summary>
    ''' Stops at the first ticked row. on_ keeps the last value read, so it is True only when that
    ''' early exit happened, and an empty grid gives False.
    ''' </summary>
    Private Function IsAtLeastOneActive() As Boolean
        Dim on_ As Boolean
        For Each row As DataGridViewRow In Me.DataGridView.Rows
            Try
                on_ = CBool(row.Cells(0).Value)
                If on_ Then Exit For
            Catch ex As NullReferenceException
            End Try
        Next row
        Return on_
    End Function

#End Region

End Class
End Namespace
