Namespace Properties.Editors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormColorDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelPalette = New System.Windows.Forms.FlowLayoutPanel()
        Me.LabelPreview = New System.Windows.Forms.Label()
        Me.PanelPreview = New System.Windows.Forms.Panel()
        Me.ButtonMoreColors = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.SuspendLayout()
        '
        'PanelPalette
        '
        Me.PanelPalette.Location = New System.Drawing.Point(12, 12)
        Me.PanelPalette.Name = "PanelPalette"
        Me.PanelPalette.Size = New System.Drawing.Size(210, 132)
        Me.PanelPalette.TabIndex = 0
        '
        'LabelPreview
        '
        Me.LabelPreview.AutoSize = True
        Me.LabelPreview.Location = New System.Drawing.Point(12, 157)
        Me.LabelPreview.Name = "LabelPreview"
        Me.LabelPreview.Size = New System.Drawing.Size(40, 13)
        Me.LabelPreview.TabIndex = 1
        Me.LabelPreview.Text = "Color:"
        '
        'PanelPreview
        '
        Me.PanelPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelPreview.Location = New System.Drawing.Point(58, 152)
        Me.PanelPreview.Name = "PanelPreview"
        Me.PanelPreview.Size = New System.Drawing.Size(48, 23)
        Me.PanelPreview.TabIndex = 2
        '
        'ButtonMoreColors
        '
        Me.ButtonMoreColors.Location = New System.Drawing.Point(122, 152)
        Me.ButtonMoreColors.Name = "ButtonMoreColors"
        Me.ButtonMoreColors.Size = New System.Drawing.Size(100, 23)
        Me.ButtonMoreColors.TabIndex = 3
        Me.ButtonMoreColors.Text = "More Colors..."
        Me.ButtonMoreColors.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(66, 187)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 4
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(147, 187)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ColorDialog1
        '
        Me.ColorDialog1.FullOpen = True
        '
        'FormColorDialog
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(234, 222)
        Me.Controls.Add(Me.PanelPalette)
        Me.Controls.Add(Me.LabelPreview)
        Me.Controls.Add(Me.PanelPreview)
        Me.Controls.Add(Me.ButtonMoreColors)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormColorDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Color"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelPalette As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LabelPreview As System.Windows.Forms.Label
    Friend WithEvents PanelPreview As System.Windows.Forms.Panel
    Friend WithEvents ButtonMoreColors As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
End Class
End Namespace
