' Shows pattern items as a checked list in a property-grid drop-down and copies the check states
' back to the items when OK is clicked. Items and EditorService must be set before Setup runs.
' Setup fills the list in Items order, so list index i matches Items(i) when OK is clicked.
Namespace Properties.Editors
Public Class EditorPatternsControl
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private _editorService As Windows.Forms.Design.IWindowsFormsEditorService
    Friend Property EditorService() As Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal Value As Windows.Forms.Design.IWindowsFormsEditorService)
            _editorService = Value
        End Set
    End Property
    Private _items As MyCollections.TCollection(Of PatternItem)
    Friend Property Items() As MyCollections.TCollection(Of PatternItem)
        Get
            Return _items
        End Get
        Set(ByVal Value As MyCollections.TCollection(Of PatternItem))
            _items = Value
        End Set
    End Property

    Public Sub Setup()
        chklstPatterns.Items.Clear()

        ' Each item's Value becomes the list text and Active sets its initial check state.
        For Each item As PatternItem In Me.Items
            chklstPatterns.Items.Add(item.Value, item.Active)
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' An Indeterminate check state leaves the item's Active flag unchanged.
        For i As Integer = 0 To chklstPatterns.Items.Count - 1
            If chklstPatterns.GetItemCheckState(i) = CheckState.Checked Then
                Items(i).Active = True
            ElseIf chklstPatterns.GetItemCheckState(i) = CheckState.Unchecked Then
                Items(i).Active = False
            End If
        Next i
        EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
