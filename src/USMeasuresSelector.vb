' Fills a checkbox tree with each measure category and its units from the given collection. When
' the dialog closes with OK, it checks the tree's own check states and keeps the form open until
' some checked category holds a checked unit.
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio5.MyCollections
Public Class USMeasuresSelector
    Sub New(ByVal measures As TCollection(Of MeasuresCategory))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TreeView1.BackColor = System.Drawing.Color.White
        ' Layout stays suspended while every category and unit node is added, and resumes after
        ' the loop.
        Me.TreeView1.SuspendLayout()

        For Each category As MeasuresCategory In measures
            Dim catNode As New TreeNode(category.Name)
            catNode.Checked = category.Checked
            If category.IsExpanded Then catNode.Expand()
            TreeView1.Nodes.Add(catNode)
            For Each measure As MeasuresUnit In category.Units
                Dim newNode As New TreeNode(measure.Name)
                newNode.Checked = measure.Checked
                catNode.Nodes.Add(newNode)
            Next
        Next
        TreeView1.ResumeLayout()
        TreeView1.Refresh()

    End Sub

    Private Sub MeasuresSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim foundChecked As Boolean
            For parentIndex As Integer = 0 To TreeView1.Nodes.Count - 1
                Dim parent As TreeNode = TreeView1.Nodes(parentIndex)
                ' A checked unit counts only under a checked category: an unchecked category whose
                ' units are all checked still fails the check.
                If parent.Checked Then
                    For childIndex As Integer = 0 To parent.Nodes.Count - 1
                        Dim child As TreeNode = parent.Nodes(childIndex)
                        If child.Checked Then
                            foundChecked = True
                            Exit For
                        End If
                    Next
                End If
                ' The inner Exit For leaves only the child loop, so this stops the search over
                ' categories.
                If foundChecked Then
                    Exit For
                End If
            Next

            'Display warning message

            If foundChecked = False Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                ' Cancelling the close keeps the dialog open so the selection can be corrected.
                e.Cancel = True
            End If
        End If
    End Sub

End Class
