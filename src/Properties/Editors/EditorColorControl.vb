Namespace Properties.Editors
''' <summary>
''' All content comes from InitializeComponent and its resources.
''' </summary>
Public Class EditorColorControl


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
End Namespace
