Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomTextSelector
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomTextSelector))
        Me.ImageListSmallIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListLargeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelExRibbon = New DevComponents.DotNetBar.PanelEx()
        Me.RibbonBar3 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar2 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemRandom = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSort = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemOpen = New DevComponents.DotNetBar.ButtonItem()
        Me.TextBoxXSelection = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ListViewExCollection = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PanelExRibbon.SuspendLayout()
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
        '
        'ImageListLargeIcons
        '
        Me.ImageListLargeIcons.ImageStream = CType(resources.GetObject("ImageListLargeIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLargeIcons.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageListLargeIcons.Images.SetKeyName(0, "Open.bmp")
        Me.ImageListLargeIcons.Images.SetKeyName(1, "Random-Selection.bmp")
        Me.ImageListLargeIcons.Images.SetKeyName(2, "Sort-Descending.bmp")
        Me.ImageListLargeIcons.Images.SetKeyName(3, "Quotation Editor.bmp")
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'PanelExRibbon
        '
        Me.PanelExRibbon.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExRibbon.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExRibbon.Controls.Add(Me.RibbonBar3)
        Me.PanelExRibbon.Controls.Add(Me.RibbonBar2)
        Me.PanelExRibbon.Controls.Add(Me.RibbonBar1)
        resources.ApplyResources(Me.PanelExRibbon, "PanelExRibbon")
        Me.PanelExRibbon.Name = "PanelExRibbon"
        Me.PanelExRibbon.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExRibbon.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExRibbon.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExRibbon.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExRibbon.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExRibbon.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.PanelExRibbon.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExRibbon.Style.GradientAngle = 90
        '
        'RibbonBar3
        '
        Me.RibbonBar3.AutoOverflowEnabled = True
        Me.RibbonBar3.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBar3, "RibbonBar3")
        Me.RibbonBar3.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Near
        Me.RibbonBar3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemEdit})
        Me.RibbonBar3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar3.Name = "RibbonBar3"
        Me.RibbonBar3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.TitleVisible = False
        '
        'ButtonItemEdit
        '
        Me.ButtonItemEdit.Image = My.Resources.Resources.dbTable_Edit32
        Me.ButtonItemEdit.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemEdit.Name = "ButtonItemEdit"
        Me.ButtonItemEdit.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemEdit, "ButtonItemEdit")
        '
        'RibbonBar2
        '
        Me.RibbonBar2.AutoOverflowEnabled = True
        Me.RibbonBar2.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBar2, "RibbonBar2")
        Me.RibbonBar2.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Near
        Me.RibbonBar2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemRandom, Me.ButtonItemSort})
        Me.RibbonBar2.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar2.Name = "RibbonBar2"
        Me.RibbonBar2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.TitleVisible = False
        '
        'ButtonItemRandom
        '
        Me.ButtonItemRandom.Image = My.Resources.Resources.Random
        Me.ButtonItemRandom.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemRandom.Name = "ButtonItemRandom"
        Me.ButtonItemRandom.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemRandom, "ButtonItemRandom")
        '
        'ButtonItemSort
        '
        Me.ButtonItemSort.Image = My.Resources.Resources.Sort_A_to_Z
        Me.ButtonItemSort.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSort.Name = "ButtonItemSort"
        Me.ButtonItemSort.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemSort, "ButtonItemSort")
        '
        'RibbonBar1
        '
        Me.RibbonBar1.AutoOverflowEnabled = True
        Me.RibbonBar1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBar1, "RibbonBar1")
        Me.RibbonBar1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Near
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemOpen})
        Me.RibbonBar1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleVisible = False
        '
        'ButtonItemOpen
        '
        Me.ButtonItemOpen.Image = My.Resources.Resources.Open
        Me.ButtonItemOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemOpen.Name = "ButtonItemOpen"
        Me.ButtonItemOpen.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemOpen, "ButtonItemOpen")
        '
        'TextBoxXSelection
        '
        '
        '
        '
        Me.TextBoxXSelection.Border.Class = "TextBoxBorder"
        Me.TextBoxXSelection.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.TextBoxXSelection, "TextBoxXSelection")
        Me.TextBoxXSelection.Name = "TextBoxXSelection"
        '
        'ListViewExCollection
        '
        '
        '
        '
        Me.ListViewExCollection.Border.Class = "ListViewBorder"
        Me.ListViewExCollection.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ListViewExCollection.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListViewExCollection.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        resources.ApplyResources(Me.ListViewExCollection, "ListViewExCollection")
        Me.ListViewExCollection.MultiSelect = False
        Me.ListViewExCollection.Name = "ListViewExCollection"
        Me.ListViewExCollection.ShowGroups = False
        Me.ListViewExCollection.UseCompatibleStateImageBehavior = False
        Me.ListViewExCollection.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'CustomTextSelector
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButtonCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ListViewExCollection)
        Me.Controls.Add(Me.TextBoxXSelection)
        Me.Controls.Add(Me.PanelExRibbon)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomTextSelector"
        Me.ShowInTaskbar = False
        Me.PanelExRibbon.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ImageListSmallIcons As System.Windows.Forms.ImageList
    Public WithEvents ImageListLargeIcons As System.Windows.Forms.ImageList
    Public WithEvents ButtonCancel As System.Windows.Forms.Button
    Public WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelExRibbon As DevComponents.DotNetBar.PanelEx
    Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RibbonBar3 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RibbonBar2 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemRandom As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSort As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents TextBoxXSelection As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ListViewExCollection As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

End Class
End Namespace
