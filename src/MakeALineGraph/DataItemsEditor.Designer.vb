Namespace MakeALineGraph
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataItemsEditor
    Inherits System.Windows.Forms.Form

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataItemsEditor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.DataGridViewX1 = New DevComponents.DotNetBar.Controls.DataGridViewX
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Bar1 = New DevComponents.DotNetBar.Bar
        Me.ButtonItemNew = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemOpen = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSave = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSaveAs = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemDeleteRow = New DevComponents.DotNetBar.ButtonItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        CType(Me.DataGridViewX1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'DataGridViewX1
        '
        Me.DataGridViewX1.AllowUserToResizeColumns = False
        Me.DataGridViewX1.AllowUserToResizeRows = False
        Me.DataGridViewX1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewX1.BackgroundColor = System.Drawing.Color.LightGray
        Me.DataGridViewX1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridViewX1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewX1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewX1.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.DataGridViewX1, "DataGridViewX1")
        Me.DataGridViewX1.GridColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.DataGridViewX1.Name = "DataGridViewX1"
        Me.DataGridViewX1.SelectAllSignVisible = False
        Me.DataGridViewX1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.Column1, "Column1")
        Me.Column1.Name = "Column1"
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        resources.ApplyResources(Me.Bar1, "Bar1")
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNew, Me.ButtonItemOpen, Me.ButtonItemSave, Me.ButtonItemSaveAs, Me.ButtonItemDeleteRow})
        Me.Bar1.ItemSpacing = 6
        Me.Bar1.Name = "Bar1"
        Me.Bar1.PaddingBottom = 6
        Me.Bar1.PaddingTop = 4
        Me.Bar1.RoundCorners = False
        Me.Bar1.SingleLineColor = System.Drawing.SystemColors.Control
        Me.Bar1.Stretch = True
        Me.Bar1.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Bar1.TabNavigation = True
        Me.Bar1.TabStop = False
        '
        'ButtonItemNew
        '
        Me.ButtonItemNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemNew.Image = My.Resources._New
        Me.ButtonItemNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNew.Name = "ButtonItemNew"
        Me.ButtonItemNew.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlN)
        resources.ApplyResources(Me.ButtonItemNew, "ButtonItemNew")
        '
        'ButtonItemOpen
        '
        Me.ButtonItemOpen.Image = My.Resources.Open
        Me.ButtonItemOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemOpen.Name = "ButtonItemOpen"
        Me.ButtonItemOpen.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlO)
        resources.ApplyResources(Me.ButtonItemOpen, "ButtonItemOpen")
        '
        'ButtonItemSave
        '
        Me.ButtonItemSave.Enabled = False
        Me.ButtonItemSave.Image = My.Resources.Save
        Me.ButtonItemSave.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSave.Name = "ButtonItemSave"
        Me.ButtonItemSave.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        resources.ApplyResources(Me.ButtonItemSave, "ButtonItemSave")
        '
        'ButtonItemSaveAs
        '
        Me.ButtonItemSaveAs.Image = My.Resources.Save_As
        Me.ButtonItemSaveAs.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSaveAs.Name = "ButtonItemSaveAs"
        Me.ButtonItemSaveAs.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        resources.ApplyResources(Me.ButtonItemSaveAs, "ButtonItemSaveAs")
        '
        'ButtonItemDeleteRow
        '
        Me.ButtonItemDeleteRow.Image = My.Resources.Table_Delete_Row
        Me.ButtonItemDeleteRow.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemDeleteRow.Name = "ButtonItemDeleteRow"
        Me.ButtonItemDeleteRow.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        resources.ApplyResources(Me.ButtonItemDeleteRow, "ButtonItemDeleteRow")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOk)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelEx1.Controls.Add(Me.DataGridViewX1)
        resources.ApplyResources(Me.PanelEx1, "PanelEx1")
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        '
        'DataItemsEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.Bar1)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataItemsEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.DataGridViewX1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ShopperName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShopperGender As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewX1 As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItemNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSaveAs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDeleteRow As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
End Class
End Namespace
