''' <summary>
''' Dialog that lists pattern item values in a checked list, each checked by its Active flag, and
''' that will not close with OK until at least one item is checked.
''' </summary>
Public Class RoundToSelector

    Public Sub New(ByVal items As MyCollections.TCollection(Of PatternItem))
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each item As PatternItem In items
            Me.checkList.Items.Add(item.Value, item.Active)
        Next
    End Sub

    Private Sub PolygonSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim hasActiveitem As Boolean
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To Me.checkList.Items.Count - 1
                If Me.checkList.GetItemCheckState(i) = CheckState.Checked Then
                    hasActiveitem = True
                    Exit For
                End If
            Next
            ' With OK and nothing checked, a warning is shown and closing is cancelled. Other
            ' dialog results close without this check.
            If hasActiveitem = False Then
                Utilities.ShowWarningMessage(My.Resources.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub

End Class
