<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImageSelector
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
        Me.Bar1 = New DevComponents.DotNetBar.Bar
        Me.ButtonItemNew = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemOpen = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSave = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSaveAs = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemAddImages = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemDeleteImage = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemCheckAll = New DevComponents.DotNetBar.ButtonItem
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.ButtonOk = New DevComponents.DotNetBar.ButtonX
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNew, Me.ButtonItemOpen, Me.ButtonItemSave, Me.ButtonItemSaveAs, Me.ButtonItemAddImages, Me.ButtonItemDeleteImage, Me.ButtonItemCheckAll})
        Me.Bar1.ItemSpacing = 10
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.MinimumSize = New System.Drawing.Size(0, 60)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.PaddingBottom = 6
        Me.Bar1.PaddingTop = 4
        Me.Bar1.RoundCorners = False
        Me.Bar1.SingleLineColor = System.Drawing.SystemColors.Control
        Me.Bar1.Size = New System.Drawing.Size(575, 62)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Bar1.TabIndex = 59
        Me.Bar1.TabNavigation = True
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'ButtonItemNew
        '
        Me.ButtonItemNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemNew.Image = My.Resources._New
        Me.ButtonItemNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNew.Name = "ButtonItemNew"
        Me.ButtonItemNew.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlN)
        Me.ButtonItemNew.Text = "New" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ButtonItemNew.Tooltip = "New"
        '
        'ButtonItemOpen
        '
        Me.ButtonItemOpen.Image = My.Resources.Open
        Me.ButtonItemOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemOpen.Name = "ButtonItemOpen"
        Me.ButtonItemOpen.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlO)
        Me.ButtonItemOpen.Text = "Open"
        Me.ButtonItemOpen.Tooltip = "Open"
        '
        'ButtonItemSave
        '
        Me.ButtonItemSave.BeginGroup = True
        Me.ButtonItemSave.Enabled = False
        Me.ButtonItemSave.Image = My.Resources.Save
        Me.ButtonItemSave.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSave.Name = "ButtonItemSave"
        Me.ButtonItemSave.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.ButtonItemSave.Text = "Save"
        Me.ButtonItemSave.Tooltip = "Save"
        '
        'ButtonItemSaveAs
        '
        Me.ButtonItemSaveAs.Image = My.Resources.Save_As
        Me.ButtonItemSaveAs.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSaveAs.Name = "ButtonItemSaveAs"
        Me.ButtonItemSaveAs.RibbonWordWrap = False
        Me.ButtonItemSaveAs.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.ButtonItemSaveAs.Text = "Save As"
        Me.ButtonItemSaveAs.Tooltip = "Save As"
        '
        'ButtonItemAddImages
        '
        Me.ButtonItemAddImages.BeginGroup = True
        Me.ButtonItemAddImages.Image = My.Resources.Image_Add
        Me.ButtonItemAddImages.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemAddImages.Name = "ButtonItemAddImages"
        Me.ButtonItemAddImages.Text = "Add"
        Me.ButtonItemAddImages.Tooltip = "Add Image(s). Optimum results with square images sized 64 x 64 or larger."
        '
        'ButtonItemDeleteImage
        '
        Me.ButtonItemDeleteImage.Image = My.Resources.Image_Delete
        Me.ButtonItemDeleteImage.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemDeleteImage.Name = "ButtonItemDeleteImage"
        Me.ButtonItemDeleteImage.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlDel)
        Me.ButtonItemDeleteImage.Text = "Delete"
        Me.ButtonItemDeleteImage.Tooltip = "Delete Image(s)"
        '
        'ButtonItemCheckAll
        '
        Me.ButtonItemCheckAll.BeginGroup = True
        Me.ButtonItemCheckAll.Image = My.Resources.Control_Check_Box
        Me.ButtonItemCheckAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCheckAll.Name = "ButtonItemCheckAll"
        Me.ButtonItemCheckAll.Text = "Check All"
        '
        'ListView1
        '
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.Location = New System.Drawing.Point(1, 1)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(549, 306)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'PanelEx1
        '
        Me.PanelEx1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.ListView1)
        Me.PanelEx1.Location = New System.Drawing.Point(12, 75)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelEx1.Size = New System.Drawing.Size(551, 308)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        Me.PanelEx1.Text = "PanelEx1"
        '
        'ButtonOk
        '
        Me.ButtonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(406, 403)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "&OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(487, 403)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "&Cancel"
        '
        'FormImageSelector
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(575, 438)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.Bar1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImageSelector"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Image Collection"
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonItemNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSaveAs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemAddImages As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDeleteImage As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCheckAll As DevComponents.DotNetBar.ButtonItem

End Class
