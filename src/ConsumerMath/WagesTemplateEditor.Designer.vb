Namespace ConsumerMath
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WagesTemplateEditor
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WagesTemplateEditor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ImageListSmallIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Bar1 = New DevComponents.DotNetBar.Bar
        Me.ButtonItemNew = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemOpen = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSave = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSaveAs = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemDeleteRow = New DevComponents.DotNetBar.ButtonItem
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.DataGridViewX1 = New DevComponents.DotNetBar.Controls.DataGridViewX
        Me.ColumnPreview = New System.Windows.Forms.DataGridViewImageColumn
        Me.ColumnActive = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.ColumnSolveFor = New DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn
        Me.ColumnTemplate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TextBoxProblem = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.ButtonAdd = New DevComponents.DotNetBar.ButtonX
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX
        Me.ButtonOk = New DevComponents.DotNetBar.ButtonX
        Me.ComboBoxExSolveFor = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.ComboItem1 = New DevComponents.Editors.ComboItem
        Me.ComboItem2 = New DevComponents.Editors.ComboItem
        Me.ComboItem3 = New DevComponents.Editors.ComboItem
        Me.ComboItem4 = New DevComponents.Editors.ComboItem
        Me.ComboItem5 = New DevComponents.Editors.ComboItem
        Me.ComboItem6 = New DevComponents.Editors.ComboItem
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX
        Me.CheckBoxActivate = New System.Windows.Forms.CheckBox
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEx1.SuspendLayout()
        CType(Me.DataGridViewX1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageListSmallIcons
        '
        Me.ImageListSmallIcons.ImageStream = CType(resources.GetObject("ImageListSmallIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmallIcons.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageListSmallIcons.Images.SetKeyName(0, "")
        Me.ImageListSmallIcons.Images.SetKeyName(1, "")
        Me.ImageListSmallIcons.Images.SetKeyName(2, "")
        Me.ImageListSmallIcons.Images.SetKeyName(3, "")
        Me.ImageListSmallIcons.Images.SetKeyName(4, "")
        Me.ImageListSmallIcons.Images.SetKeyName(5, "")
        Me.ImageListSmallIcons.Images.SetKeyName(6, "")
        Me.ImageListSmallIcons.Images.SetKeyName(7, "")
        Me.ImageListSmallIcons.Images.SetKeyName(8, "Save.bmp")
        Me.ImageListSmallIcons.Images.SetKeyName(9, "Save As.bmp")
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        resources.ApplyResources(Me.Bar1, "Bar1")
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNew, Me.ButtonItemOpen, Me.ButtonItemSave, Me.ButtonItemSaveAs, Me.ButtonItemDeleteRow})
        Me.Bar1.ItemSpacing = 10
        Me.Bar1.Name = "Bar1"
        Me.Bar1.PaddingBottom = 6
        Me.Bar1.PaddingTop = 4
        Me.Bar1.RoundCorners = False
        Me.Bar1.SingleLineColor = System.Drawing.SystemColors.Control
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar1.TabNavigation = True
        Me.Bar1.TabStop = False
        '
        'ButtonItemNew
        '
        Me.ButtonItemNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemNew.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources._New
        Me.ButtonItemNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNew.Name = "ButtonItemNew"
        Me.ButtonItemNew.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlN)
        resources.ApplyResources(Me.ButtonItemNew, "ButtonItemNew")
        '
        'ButtonItemOpen
        '
        Me.ButtonItemOpen.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Open
        Me.ButtonItemOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemOpen.Name = "ButtonItemOpen"
        Me.ButtonItemOpen.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlO)
        resources.ApplyResources(Me.ButtonItemOpen, "ButtonItemOpen")
        '
        'ButtonItemSave
        '
        Me.ButtonItemSave.BeginGroup = True
        Me.ButtonItemSave.Enabled = False
        Me.ButtonItemSave.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Save
        Me.ButtonItemSave.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSave.Name = "ButtonItemSave"
        Me.ButtonItemSave.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        resources.ApplyResources(Me.ButtonItemSave, "ButtonItemSave")
        '
        'ButtonItemSaveAs
        '
        Me.ButtonItemSaveAs.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Save_As
        Me.ButtonItemSaveAs.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSaveAs.Name = "ButtonItemSaveAs"
        Me.ButtonItemSaveAs.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        resources.ApplyResources(Me.ButtonItemSaveAs, "ButtonItemSaveAs")
        '
        'ButtonItemDeleteRow
        '
        Me.ButtonItemDeleteRow.BeginGroup = True
        Me.ButtonItemDeleteRow.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Table_Delete_Row
        Me.ButtonItemDeleteRow.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemDeleteRow.Name = "ButtonItemDeleteRow"
        Me.ButtonItemDeleteRow.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlDel)
        resources.ApplyResources(Me.ButtonItemDeleteRow, "ButtonItemDeleteRow")
        '
        'PanelEx1
        '
        resources.ApplyResources(Me.PanelEx1, "PanelEx1")
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.DataGridViewX1)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        '
        'DataGridViewX1
        '
        Me.DataGridViewX1.AllowUserToAddRows = False
        Me.DataGridViewX1.AllowUserToResizeColumns = False
        Me.DataGridViewX1.AllowUserToResizeRows = False
        Me.DataGridViewX1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridViewX1.BackgroundColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.DataGridViewX1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridViewX1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewX1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnPreview, Me.ColumnActive, Me.ColumnSolveFor, Me.ColumnTemplate})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewX1.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.DataGridViewX1, "DataGridViewX1")
        Me.DataGridViewX1.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewX1.Name = "DataGridViewX1"
        '
        'ColumnPreview
        '
        Me.ColumnPreview.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnPreview, "ColumnPreview")
        Me.ColumnPreview.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.View
        Me.ColumnPreview.Name = "ColumnPreview"
        Me.ColumnPreview.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'ColumnActive
        '
        Me.ColumnActive.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnActive, "ColumnActive")
        Me.ColumnActive.Name = "ColumnActive"
        Me.ColumnActive.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnActive.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ColumnSolveFor
        '
        Me.ColumnSolveFor.DropDownHeight = 106
        Me.ColumnSolveFor.DropDownWidth = 121
        Me.ColumnSolveFor.FillWeight = 10.0!
        Me.ColumnSolveFor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.ColumnSolveFor, "ColumnSolveFor")
        Me.ColumnSolveFor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ColumnSolveFor.IntegralHeight = False
        Me.ColumnSolveFor.ItemHeight = 15
        Me.ColumnSolveFor.Name = "ColumnSolveFor"
        Me.ColumnSolveFor.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnSolveFor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ColumnSolveFor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnTemplate
        '
        Me.ColumnTemplate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnTemplate.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Me.ColumnTemplate, "ColumnTemplate")
        Me.ColumnTemplate.Name = "ColumnTemplate"
        '
        'TextBoxProblem
        '
        Me.TextBoxProblem.Border.Class = "TextBoxBorder"
        Me.TextBoxProblem.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.TextBoxProblem, "TextBoxProblem")
        Me.TextBoxProblem.Name = "TextBoxProblem"
        '
        'ButtonAdd
        '
        Me.ButtonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        resources.ApplyResources(Me.ButtonAdd, "ButtonAdd")
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'LabelX1
        '
        resources.ApplyResources(Me.LabelX1, "LabelX1")
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Name = "LabelX1"
        '
        'LabelX2
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX2, "LabelX2")
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.LabelX2.WordWrap = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'ButtonOk
        '
        Me.ButtonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'ComboBoxExSolveFor
        '
        Me.ComboBoxExSolveFor.DisplayMember = "Text"
        Me.ComboBoxExSolveFor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExSolveFor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExSolveFor.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxExSolveFor, "ComboBoxExSolveFor")
        Me.ComboBoxExSolveFor.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5, Me.ComboItem6})
        Me.ComboBoxExSolveFor.Name = "ComboBoxExSolveFor"
        Me.ComboBoxExSolveFor.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'ComboItem1
        '
        resources.ApplyResources(Me.ComboItem1, "ComboItem1")
        '
        'ComboItem2
        '
        resources.ApplyResources(Me.ComboItem2, "ComboItem2")
        '
        'ComboItem3
        '
        resources.ApplyResources(Me.ComboItem3, "ComboItem3")
        '
        'ComboItem4
        '
        resources.ApplyResources(Me.ComboItem4, "ComboItem4")
        '
        'ComboItem5
        '
        resources.ApplyResources(Me.ComboItem5, "ComboItem5")
        '
        'ComboItem6
        '
        resources.ApplyResources(Me.ComboItem6, "ComboItem6")
        '
        'LabelX3
        '
        resources.ApplyResources(Me.LabelX3, "LabelX3")
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Name = "LabelX3"
        '
        'CheckBoxActivate
        '
        resources.ApplyResources(Me.CheckBoxActivate, "CheckBoxActivate")
        Me.CheckBoxActivate.Name = "CheckBoxActivate"
        Me.CheckBoxActivate.UseVisualStyleBackColor = True
        '
        'WagesTemplateEditor
        '
        Me.AcceptButton = Me.ButtonOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.CheckBoxActivate)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.ComboBoxExSolveFor)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.TextBoxProblem)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.Bar1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WagesTemplateEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEx1.ResumeLayout(False)
        CType(Me.DataGridViewX1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageListSmallIcons As System.Windows.Forms.ImageList
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItemNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSaveAs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDeleteRow As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents TextBoxProblem As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ButtonAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents DataGridViewX1 As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ComboBoxExSolveFor As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ColumnPreview As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents ColumnActive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnSolveFor As DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn
    Friend WithEvents ColumnTemplate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBoxActivate As System.Windows.Forms.CheckBox
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
End Class
End Namespace
