' Shows the polygon list as checkboxes, each starting from its item's Active flag. The dialog will
' not close with OK until at least one box is checked.
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Geometry

Public Partial Class PolygonSelector

    Public Sub New(ByVal polygonItems As TCollection(Of PolygonItem))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each item As PolygonItem In polygonItems
            ' Items are added in collection order, so list index i matches polygonItems(i).
            CheckListValues.Items.Add(item.Name, item.Active)
        Next item

    End Sub

    ''' <summary>
    ''' Only an OK close is validated; a cancelled dialog closes without the check.
    ''' </summary>
    Private Sub PolygonSelector_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        If DialogResult <> System.Windows.Forms.DialogResult.OK Then Return

        Dim flag As Boolean

        For i As Integer = 0 To CheckListValues.Items.Count - 1
            If CheckListValues.GetItemCheckState(i) = CheckState.Checked Then
                flag = True
                Exit For
            End If
        Next i
        If flag = False Then
            Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
            e.Cancel = True
        End If

    End Sub

End Class
