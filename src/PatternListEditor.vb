''' <summary>
''' Form shared by the pattern editors of the Multiple Operations and equation sets: a list of
''' patterns with an Active box each, a box to add a pattern and a button to delete the selected
''' one. OK is refused until at least one pattern is active. Each set's editor derives from it and
''' turns the rows into its own pattern items.
''' </summary>
Public Class PatternListEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Adds one row at the end of the list.
    ''' </summary>
    Protected Sub AddPattern(ByVal value As String, ByVal active As Boolean)
        ListPatterns.Items.Add(value, active)
    End Sub

    ''' <summary>
    ''' The number of rows, in list order.
    ''' </summary>
    Protected ReadOnly Property PatternCount() As Integer
        Get
            Return ListPatterns.Items.Count
        End Get
    End Property

    Protected Function PatternValue(ByVal index As Integer) As String
        Return CStr(ListPatterns.Items(index))
    End Function

    Protected Function PatternActive(ByVal index As Integer) As Boolean
        Return ListPatterns.GetItemChecked(index)
    End Function

    ''' <summary>
    ''' A new pattern is added active. Blank text is ignored, and a pattern already listed is
    ''' selected instead of added again.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Dim value As String = TextBoxPattern.Text.Trim
        If value = String.Empty Then Exit Sub

        Dim index As Integer = ListPatterns.Items.IndexOf(value)
        If index < 0 Then index = ListPatterns.Items.Add(value, True)
        ListPatterns.SelectedIndex = index
        TextBoxPattern.Clear()
        TextBoxPattern.Focus()
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        Dim index As Integer = ListPatterns.SelectedIndex
        If index < 0 Then Exit Sub

        ListPatterns.Items.RemoveAt(index)
        If ListPatterns.Items.Count > 0 Then ListPatterns.SelectedIndex = Math.Min(index, ListPatterns.Items.Count - 1)
    End Sub

    Private Sub TextBoxPattern_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPattern.TextChanged
        ' While a pattern is being typed, Enter adds it instead of closing the dialog.
        If TextBoxPattern.Text.Trim = String.Empty Then
            AcceptButton = ButtonOk
        Else
            AcceptButton = ButtonAdd
        End If
    End Sub

    Private Sub PatternListEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is checked; Cancel closes without it.
        If DialogResult = System.Windows.Forms.DialogResult.OK AndAlso ListPatterns.CheckedItems.Count = 0 Then
            Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
            e.Cancel = True
        End If
    End Sub

End Class
