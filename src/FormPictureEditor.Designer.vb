<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPictureEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPictureEditor))
        Me.MyContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuItemCut = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuItemCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuItemPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ContextMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageListSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonItem1 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem3 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem16 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemOpen = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemRefresh = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemCut = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemCopy = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemPaste = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemDelete = New DevComponents.DotNetBar.ButtonItem
        Me.LabelItemProgress = New DevComponents.DotNetBar.LabelItem
        Me.ProgressBarClipartLoad = New DevComponents.DotNetBar.ProgressBarItem
        Me.PanelExBase = New DevComponents.DotNetBar.PanelEx
        Me.PictureBoxPreview = New System.Windows.Forms.PictureBox
        Me.ExpandableSplitter1 = New DevComponents.DotNetBar.ExpandableSplitter
        Me.PanelExClipart = New DevComponents.DotNetBar.PanelEx
        Me.ListViewClipart = New System.Windows.Forms.ListView
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.LabelImageSize = New System.Windows.Forms.Label
        Me.PanelExRibbon = New DevComponents.DotNetBar.PanelEx
        Me.RibbonBar4 = New DevComponents.DotNetBar.RibbonBar
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItemHelp = New DevComponents.DotNetBar.ButtonItem
        Me.RibbonBar3 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemEditSize = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer5 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItemIncreaseSize = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemDecreaseSize = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemDefaultSize = New DevComponents.DotNetBar.ButtonItem
        Me.RibbonBar2 = New DevComponents.DotNetBar.RibbonBar
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer
        Me.ItemContainer4 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem2 = New DevComponents.DotNetBar.ButtonItem
        Me.MySuperTooltip1 = New MySuperTooltip
        Me.MyContextMenuStrip.SuspendLayout()
        Me.PanelExBase.SuspendLayout()
        CType(Me.PictureBoxPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelExClipart.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelExRibbon.SuspendLayout()
        Me.SuspendLayout()
        '
        'MyContextMenuStrip
        '
        Me.MyContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuItemCut, Me.ContextMenuItemCopy, Me.ContextMenuItemPaste, Me.ToolStripSeparator3, Me.ContextMenuItemDelete})
        Me.MyContextMenuStrip.Name = "ContextMenuStrip"
        resources.ApplyResources(Me.MyContextMenuStrip, "MyContextMenuStrip")
        '
        'ContextMenuItemCut
        '
        Me.ContextMenuItemCut.Image = My.Resources.Resources.Cut16
        resources.ApplyResources(Me.ContextMenuItemCut, "ContextMenuItemCut")
        Me.ContextMenuItemCut.Name = "ContextMenuItemCut"
        '
        'ContextMenuItemCopy
        '
        Me.ContextMenuItemCopy.Image = My.Resources.Resources.Copy16
        resources.ApplyResources(Me.ContextMenuItemCopy, "ContextMenuItemCopy")
        Me.ContextMenuItemCopy.Name = "ContextMenuItemCopy"
        '
        'ContextMenuItemPaste
        '
        Me.ContextMenuItemPaste.Image = My.Resources.Resources.Paste16
        resources.ApplyResources(Me.ContextMenuItemPaste, "ContextMenuItemPaste")
        Me.ContextMenuItemPaste.Name = "ContextMenuItemPaste"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'ContextMenuItemDelete
        '
        Me.ContextMenuItemDelete.Image = My.Resources.Resources.Delete16
        resources.ApplyResources(Me.ContextMenuItemDelete, "ContextMenuItemDelete")
        Me.ContextMenuItemDelete.Name = "ContextMenuItemDelete"
        '
        'ImageListSmall
        '
        Me.ImageListSmall.ImageStream = CType(resources.GetObject("ImageListSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmall.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListSmall.Images.SetKeyName(0, "Image.bmp")
        Me.ImageListSmall.Images.SetKeyName(1, "Open.bmp")
        Me.ImageListSmall.Images.SetKeyName(2, "Image_Resize_Up.bmp")
        Me.ImageListSmall.Images.SetKeyName(3, "Image_Resize_Down.bmp")
        Me.ImageListSmall.Images.SetKeyName(4, "Cut.bmp")
        Me.ImageListSmall.Images.SetKeyName(5, "Copy.bmp")
        Me.ImageListSmall.Images.SetKeyName(6, "Paste.bmp")
        Me.ImageListSmall.Images.SetKeyName(7, "Delete.bmp")
        '
        'Timer1
        '
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonItem1
        '
        Me.ButtonItem1.KeyTips = "B"
        Me.ButtonItem1.Name = "ButtonItem1"
        Me.ButtonItem1.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItem1, "ButtonItem1")
        '
        'ButtonItem3
        '
        Me.ButtonItem3.KeyTips = "B"
        Me.ButtonItem3.Name = "ButtonItem3"
        Me.ButtonItem3.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItem3, "ButtonItem3")
        '
        'ButtonItem16
        '
        Me.ButtonItem16.Image = My.Resources.Resources.About1
        Me.ButtonItem16.KeyTips = "B"
        Me.ButtonItem16.Name = "ButtonItem16"
        Me.ButtonItem16.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItem16, "ButtonItem16")
        '
        'ButtonItemOpen
        '
        Me.ButtonItemOpen.Image = My.Resources.Resources.Open
        Me.ButtonItemOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemOpen.Name = "ButtonItemOpen"
        Me.ButtonItemOpen.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlO)
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemOpen, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemOpen.SuperTooltip"), resources.GetString("ButtonItemOpen.SuperTooltip1"), resources.GetString("ButtonItemOpen.SuperTooltip2"), CType(resources.GetObject("ButtonItemOpen.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemOpen.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemOpen.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemOpen.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemOpen.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemOpen.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemOpen, "ButtonItemOpen")
        '
        'ButtonItemRefresh
        '
        Me.ButtonItemRefresh.Image = My.Resources.Resources.Refresh32
        Me.ButtonItemRefresh.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemRefresh.Name = "ButtonItemRefresh"
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemRefresh, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemRefresh.SuperTooltip"), resources.GetString("ButtonItemRefresh.SuperTooltip1"), resources.GetString("ButtonItemRefresh.SuperTooltip2"), CType(resources.GetObject("ButtonItemRefresh.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemRefresh.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemRefresh.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemRefresh.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemRefresh.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemRefresh.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemRefresh, "ButtonItemRefresh")
        '
        'ButtonItemCut
        '
        Me.ButtonItemCut.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemCut.Image = My.Resources.Resources.Cut16
        Me.ButtonItemCut.Name = "ButtonItemCut"
        Me.ButtonItemCut.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemCut, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemCut.SuperTooltip"), resources.GetString("ButtonItemCut.SuperTooltip1"), resources.GetString("ButtonItemCut.SuperTooltip2"), CType(resources.GetObject("ButtonItemCut.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemCut.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemCut.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemCut.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemCut.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemCut.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemCut, "ButtonItemCut")
        '
        'ButtonItemCopy
        '
        Me.ButtonItemCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemCopy.Image = My.Resources.Resources.Copy16
        Me.ButtonItemCopy.Name = "ButtonItemCopy"
        Me.ButtonItemCopy.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemCopy, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemCopy.SuperTooltip"), resources.GetString("ButtonItemCopy.SuperTooltip1"), resources.GetString("ButtonItemCopy.SuperTooltip2"), CType(resources.GetObject("ButtonItemCopy.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemCopy.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemCopy.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemCopy.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemCopy.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemCopy.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemCopy, "ButtonItemCopy")
        '
        'ButtonItemPaste
        '
        Me.ButtonItemPaste.Image = My.Resources.Resources.Paste
        Me.ButtonItemPaste.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemPaste.Name = "ButtonItemPaste"
        Me.ButtonItemPaste.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemPaste, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemPaste.SuperTooltip"), resources.GetString("ButtonItemPaste.SuperTooltip1"), resources.GetString("ButtonItemPaste.SuperTooltip2"), CType(resources.GetObject("ButtonItemPaste.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemPaste.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemPaste.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemPaste.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemPaste.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemPaste.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemPaste, "ButtonItemPaste")
        '
        'ButtonItemDelete
        '
        Me.ButtonItemDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemDelete.Image = My.Resources.Resources.Delete16
        Me.ButtonItemDelete.Name = "ButtonItemDelete"
        Me.ButtonItemDelete.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemDelete, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemDelete.SuperTooltip"), resources.GetString("ButtonItemDelete.SuperTooltip1"), resources.GetString("ButtonItemDelete.SuperTooltip2"), CType(resources.GetObject("ButtonItemDelete.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemDelete.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemDelete.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemDelete.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemDelete.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemDelete.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemDelete, "ButtonItemDelete")
        '
        'LabelItemProgress
        '
        Me.LabelItemProgress.Name = "LabelItemProgress"
        Me.LabelItemProgress.PaddingBottom = 2
        Me.LabelItemProgress.PaddingLeft = 4
        Me.LabelItemProgress.PaddingRight = 4
        Me.LabelItemProgress.PaddingTop = 2
        resources.ApplyResources(Me.LabelItemProgress, "LabelItemProgress")
        '
        'ProgressBarClipartLoad
        '
        Me.ProgressBarClipartLoad.BackStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarClipartLoad.ChunkGradientAngle = CType(0, Single)
        Me.ProgressBarClipartLoad.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ProgressBarClipartLoad.Name = "ProgressBarClipartLoad"
        Me.ProgressBarClipartLoad.RecentlyUsed = False
        Me.MySuperTooltip1.SetSuperTooltip(Me.ProgressBarClipartLoad, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ProgressBarClipartLoad.SuperTooltip"), resources.GetString("ProgressBarClipartLoad.SuperTooltip1"), resources.GetString("ProgressBarClipartLoad.SuperTooltip2"), CType(resources.GetObject("ProgressBarClipartLoad.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ProgressBarClipartLoad.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ProgressBarClipartLoad.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ProgressBarClipartLoad.SuperTooltip6"), Boolean), CType(resources.GetObject("ProgressBarClipartLoad.SuperTooltip7"), Boolean), CType(resources.GetObject("ProgressBarClipartLoad.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ProgressBarClipartLoad, "ProgressBarClipartLoad")
        Me.ProgressBarClipartLoad.Width = 90
        '
        'PanelExBase
        '
        Me.PanelExBase.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExBase.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelExBase.Controls.Add(Me.PictureBoxPreview)
        Me.PanelExBase.Controls.Add(Me.ExpandableSplitter1)
        Me.PanelExBase.Controls.Add(Me.PanelExClipart)
        resources.ApplyResources(Me.PanelExBase, "PanelExBase")
        Me.PanelExBase.Name = "PanelExBase"
        Me.PanelExBase.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExBase.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExBase.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExBase.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExBase.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExBase.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExBase.Style.GradientAngle = 90
        '
        'PictureBoxPreview
        '
        Me.PictureBoxPreview.BackColor = System.Drawing.Color.White
        Me.PictureBoxPreview.ContextMenuStrip = Me.MyContextMenuStrip
        resources.ApplyResources(Me.PictureBoxPreview, "PictureBoxPreview")
        Me.PictureBoxPreview.Name = "PictureBoxPreview"
        Me.PictureBoxPreview.TabStop = False
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        resources.ApplyResources(Me.ExpandableSplitter1, "ExpandableSplitter1")
        Me.ExpandableSplitter1.ExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.ExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.HotBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandableSplitter1.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandableSplitter1.HotExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.HotGripDarkColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotGripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Style = DevComponents.DotNetBar.eSplitterStyle.Office2007
        Me.ExpandableSplitter1.TabStop = False
        '
        'PanelExClipart
        '
        Me.PanelExClipart.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExClipart.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelExClipart.Controls.Add(Me.ListViewClipart)
        resources.ApplyResources(Me.PanelExClipart, "PanelExClipart")
        Me.PanelExClipart.Name = "PanelExClipart"
        Me.PanelExClipart.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExClipart.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExClipart.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExClipart.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExClipart.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExClipart.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExClipart.Style.GradientAngle = 90
        '
        'ListViewClipart
        '
        Me.ListViewClipart.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.ListViewClipart, "ListViewClipart")
        Me.ListViewClipart.Name = "ListViewClipart"
        Me.ListViewClipart.UseCompatibleStateImageBehavior = False
        '
        'PanelBottom
        '
        Me.PanelBottom.BackColor = System.Drawing.Color.Transparent
        Me.PanelBottom.Controls.Add(Me.LabelImageSize)
        Me.PanelBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelBottom.Controls.Add(Me.ButtonOK)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'LabelImageSize
        '
        resources.ApplyResources(Me.LabelImageSize, "LabelImageSize")
        Me.LabelImageSize.Name = "LabelImageSize"
        '
        'PanelExRibbon
        '
        Me.PanelExRibbon.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExRibbon.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelExRibbon.Controls.Add(Me.RibbonBar4)
        Me.PanelExRibbon.Controls.Add(Me.RibbonBar3)
        Me.PanelExRibbon.Controls.Add(Me.RibbonBar2)
        Me.PanelExRibbon.Controls.Add(Me.RibbonBar1)
        resources.ApplyResources(Me.PanelExRibbon, "PanelExRibbon")
        Me.PanelExRibbon.Name = "PanelExRibbon"
        Me.PanelExRibbon.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExRibbon.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExRibbon.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExRibbon.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExRibbon.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExRibbon.Style.GradientAngle = 90
        '
        'RibbonBar4
        '
        Me.RibbonBar4.AlwaysDisplayKeyAccelerators = True
        Me.RibbonBar4.AutoOverflowEnabled = True
        Me.RibbonBar4.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar4.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBar4, "RibbonBar4")
        Me.RibbonBar4.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBar4.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer3})
        Me.RibbonBar4.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar4.Name = "RibbonBar4"
        Me.RibbonBar4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonBar4.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar4.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar4.TitleVisible = False
        '
        'ItemContainer3
        '
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemHelp})
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemHelp
        '
        Me.ButtonItemHelp.Image = My.Resources.Resources.Help32
        Me.ButtonItemHelp.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemHelp.Name = "ButtonItemHelp"
        Me.ButtonItemHelp.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.ButtonItemHelp.SubItemsExpandWidth = 14
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemHelp, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemHelp.SuperTooltip"), resources.GetString("ButtonItemHelp.SuperTooltip1"), resources.GetString("ButtonItemHelp.SuperTooltip2"), CType(resources.GetObject("ButtonItemHelp.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemHelp.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemHelp.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemHelp.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemHelp.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemHelp.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemHelp, "ButtonItemHelp")
        '
        'RibbonBar3
        '
        Me.RibbonBar3.AlwaysDisplayKeyAccelerators = True
        Me.RibbonBar3.AutoOverflowEnabled = True
        Me.RibbonBar3.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBar3, "RibbonBar3")
        Me.RibbonBar3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemEditSize, Me.ItemContainer5})
        Me.RibbonBar3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar3.Name = "RibbonBar3"
        Me.RibbonBar3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonBar3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.TitleVisible = False
        '
        'ButtonItemEditSize
        '
        Me.ButtonItemEditSize.Image = My.Resources.Resources.Image_Resize
        Me.ButtonItemEditSize.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemEditSize.Name = "ButtonItemEditSize"
        resources.ApplyResources(Me.ButtonItemEditSize, "ButtonItemEditSize")
        Me.ButtonItemEditSize.SubItemsExpandWidth = 14
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemEditSize, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemEditSize.SuperTooltip"), resources.GetString("ButtonItemEditSize.SuperTooltip1"), resources.GetString("ButtonItemEditSize.SuperTooltip2"), CType(resources.GetObject("ButtonItemEditSize.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemEditSize.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemEditSize.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemEditSize.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemEditSize.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemEditSize.SuperTooltip8"), System.Drawing.Size)))
        '
        'ItemContainer5
        '
        Me.ItemContainer5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer5.BackgroundStyle.PaddingBottom = 4
        Me.ItemContainer5.BackgroundStyle.PaddingLeft = 4
        Me.ItemContainer5.BackgroundStyle.PaddingRight = 4
        Me.ItemContainer5.BackgroundStyle.PaddingTop = 4
        Me.ItemContainer5.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer5.Name = "ItemContainer5"
        Me.ItemContainer5.ResizeItemsToFit = False
        Me.ItemContainer5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemIncreaseSize, Me.ButtonItemDecreaseSize, Me.ButtonItemDefaultSize})
        Me.ItemContainer5.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemIncreaseSize
        '
        Me.ButtonItemIncreaseSize.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemIncreaseSize.Image = My.Resources.Resources.ImageIncrease
        Me.ButtonItemIncreaseSize.Name = "ButtonItemIncreaseSize"
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemIncreaseSize, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemIncreaseSize.SuperTooltip"), resources.GetString("ButtonItemIncreaseSize.SuperTooltip1"), resources.GetString("ButtonItemIncreaseSize.SuperTooltip2"), CType(resources.GetObject("ButtonItemIncreaseSize.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemIncreaseSize.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemIncreaseSize.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemIncreaseSize.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemIncreaseSize.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemIncreaseSize.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemIncreaseSize, "ButtonItemIncreaseSize")
        '
        'ButtonItemDecreaseSize
        '
        Me.ButtonItemDecreaseSize.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemDecreaseSize.Image = My.Resources.Resources.ImageDecrease
        Me.ButtonItemDecreaseSize.Name = "ButtonItemDecreaseSize"
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemDecreaseSize, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemDecreaseSize.SuperTooltip"), resources.GetString("ButtonItemDecreaseSize.SuperTooltip1"), resources.GetString("ButtonItemDecreaseSize.SuperTooltip2"), CType(resources.GetObject("ButtonItemDecreaseSize.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemDecreaseSize.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemDecreaseSize.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemDecreaseSize.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemDecreaseSize.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemDecreaseSize.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemDecreaseSize, "ButtonItemDecreaseSize")
        '
        'ButtonItemDefaultSize
        '
        Me.ButtonItemDefaultSize.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemDefaultSize.Image = My.Resources.Resources.DefaultImageSize16
        Me.ButtonItemDefaultSize.Name = "ButtonItemDefaultSize"
        Me.MySuperTooltip1.SetSuperTooltip(Me.ButtonItemDefaultSize, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemDefaultSize.SuperTooltip"), resources.GetString("ButtonItemDefaultSize.SuperTooltip1"), resources.GetString("ButtonItemDefaultSize.SuperTooltip2"), CType(resources.GetObject("ButtonItemDefaultSize.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemDefaultSize.SuperTooltip4"), System.Drawing.Image), CType(resources.GetObject("ButtonItemDefaultSize.SuperTooltip5"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemDefaultSize.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemDefaultSize.SuperTooltip7"), Boolean), CType(resources.GetObject("ButtonItemDefaultSize.SuperTooltip8"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemDefaultSize, "ButtonItemDefaultSize")
        '
        'RibbonBar2
        '
        Me.RibbonBar2.AlwaysDisplayKeyAccelerators = True
        Me.RibbonBar2.AutoOverflowEnabled = True
        Me.RibbonBar2.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBar2, "RibbonBar2")
        Me.RibbonBar2.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBar2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemPaste, Me.ItemContainer6})
        Me.RibbonBar2.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar2.Name = "RibbonBar2"
        Me.RibbonBar2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonBar2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.TitleVisible = False
        '
        'ItemContainer6
        '
        Me.ItemContainer6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer6.ItemSpacing = 4
        Me.ItemContainer6.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCut, Me.ButtonItemDelete, Me.ButtonItemCopy})
        Me.ItemContainer6.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBar1
        '
        Me.RibbonBar1.AutoOverflowEnabled = True
        Me.RibbonBar1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBar1, "RibbonBar1")
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2, Me.ItemContainer4})
        Me.RibbonBar1.ItemSpacing = 6
        Me.RibbonBar1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonBar1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleVisible = False
        '
        'ItemContainer2
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemOpen, Me.ButtonItemRefresh})
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer4
        '
        Me.ItemContainer4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer4.BackgroundStyle.PaddingLeft = 4
        Me.ItemContainer4.BackgroundStyle.PaddingRight = 4
        Me.ItemContainer4.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer4.MinimumSize = New System.Drawing.Size(140, 0)
        Me.ItemContainer4.Name = "ItemContainer4"
        Me.ItemContainer4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemProgress, Me.ProgressBarClipartLoad})
        Me.ItemContainer4.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer4.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ButtonItem2
        '
        Me.ButtonItem2.Name = "ButtonItem2"
        Me.ButtonItem2.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItem2, "ButtonItem2")
        '
        'MySuperTooltip1
        '
        Me.MySuperTooltip1.CheckTooltipPosition = False
        Me.MySuperTooltip1.DelayTooltipHideDuration = 500
        Me.MySuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MySuperTooltip1.PositionBelowControl = False
        '
        'FormPictureEditor
        '
        Me.AcceptButton = Me.ButtonOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.PanelExBase)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelExRibbon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPictureEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.MyContextMenuStrip.ResumeLayout(False)
        Me.PanelExBase.ResumeLayout(False)
        CType(Me.PictureBoxPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelExClipart.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.PanelExRibbon.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageListSmall As System.Windows.Forms.ImageList
    Friend WithEvents MyContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuItemCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonItem1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem3 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem16 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCut As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemPaste As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PanelExBase As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ExpandableSplitter1 As DevComponents.DotNetBar.ExpandableSplitter
    Friend WithEvents PanelExClipart As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PictureBoxPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ListViewClipart As System.Windows.Forms.ListView
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ProgressBarClipartLoad As DevComponents.DotNetBar.ProgressBarItem
    Friend WithEvents LabelItemProgress As DevComponents.DotNetBar.LabelItem
    Friend WithEvents PanelExRibbon As DevComponents.DotNetBar.PanelEx
    Friend WithEvents RibbonBar2 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItem2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBar3 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer4 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents RibbonBar4 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemHelp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MySuperTooltip1 As MySuperTooltip
    Friend WithEvents ButtonItemEditSize As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer5 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemIncreaseSize As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDecreaseSize As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemDefaultSize As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelImageSize As System.Windows.Forms.Label

End Class
