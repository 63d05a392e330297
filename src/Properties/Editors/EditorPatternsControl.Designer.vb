Namespace Properties.Editors
Partial Class EditorPatternsControl
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents chklstPatterns As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorPatternsControl))
        Me.chklstPatterns = New System.Windows.Forms.CheckedListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chklstPatterns
        '
        Me.chklstPatterns.BackColor = System.Drawing.Color.White
        Me.chklstPatterns.CheckOnClick = True
        resources.ApplyResources(Me.chklstPatterns, "chklstPatterns")
        Me.chklstPatterns.FormattingEnabled = True
        Me.chklstPatterns.Name = "chklstPatterns"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'EditorPatternsControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chklstPatterns)
        Me.Controls.Add(Me.btnOk)
        Me.Name = "EditorPatternsControl"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
