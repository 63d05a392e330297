Partial Class UDocument
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelDocumentViewLeftPane = New System.Windows.Forms.Panel()
        Me.PanelDocumentViewDocumentBase = New DevComponents.DotNetBar.PanelEx()
        Me.PictureBoxDocument = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStripDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GenerateActiveSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateAllSetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnswerKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsQuickDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BarNavigation = New DevComponents.DotNetBar.Bar()
        Me.ButtonItemNavigateFirst = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNavigatePrevious = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelNavigatePosition = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemNavigateNext = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNavigateLast = New DevComponents.DotNetBar.ButtonItem()
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite()
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.PanelExPropertyGrid = New DevComponents.DotNetBar.PanelEx()
        Me.PanelExOptionsToolstrip = New DevComponents.DotNetBar.PanelEx()
        Me.CheckBoxSaveOptions = New System.Windows.Forms.CheckBox()
        Me.ToolStripOptions = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonCollapseAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonExpandAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSaveOptions = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite()
        Me.PanelDocumentViewLeftPane.SuspendLayout()
        Me.PanelDocumentViewDocumentBase.SuspendLayout()
        CType(Me.PictureBoxDocument, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripDisplay.SuspendLayout()
        CType(Me.BarNavigation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DockSite2.SuspendLayout()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Bar1.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.PanelExOptionsToolstrip.SuspendLayout()
        Me.ToolStripOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelDocumentViewLeftPane
        '
        Me.PanelDocumentViewLeftPane.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDocumentViewLeftPane.Controls.Add(Me.PanelDocumentViewDocumentBase)
        Me.PanelDocumentViewLeftPane.Controls.Add(Me.BarNavigation)
        Me.PanelDocumentViewLeftPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDocumentViewLeftPane.Location = New System.Drawing.Point(0, 0)
        Me.PanelDocumentViewLeftPane.Name = "PanelDocumentViewLeftPane"
        Me.PanelDocumentViewLeftPane.Size = New System.Drawing.Size(643, 900)
        Me.PanelDocumentViewLeftPane.TabIndex = 22
        '
        'PanelDocumentViewDocumentBase
        '
        Me.PanelDocumentViewDocumentBase.AutoScroll = True
        Me.PanelDocumentViewDocumentBase.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.PanelDocumentViewDocumentBase.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelDocumentViewDocumentBase.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelDocumentViewDocumentBase.Controls.Add(Me.PictureBoxDocument)
        Me.PanelDocumentViewDocumentBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDocumentViewDocumentBase.Location = New System.Drawing.Point(0, 41)
        Me.PanelDocumentViewDocumentBase.Name = "PanelDocumentViewDocumentBase"
        Me.PanelDocumentViewDocumentBase.Size = New System.Drawing.Size(643, 859)
        Me.PanelDocumentViewDocumentBase.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDocumentViewDocumentBase.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDocumentViewDocumentBase.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelDocumentViewDocumentBase.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelDocumentViewDocumentBase.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDocumentViewDocumentBase.Style.BorderSide = CType(2, DevComponents.DotNetBar.eBorderSide)
        Me.PanelDocumentViewDocumentBase.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDocumentViewDocumentBase.Style.GradientAngle = 90
        Me.PanelDocumentViewDocumentBase.TabIndex = 20
        '
        'PictureBoxDocument
        '
        Me.PictureBoxDocument.BackColor = System.Drawing.Color.White
        Me.PictureBoxDocument.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxDocument.ContextMenuStrip = Me.ContextMenuStripDisplay
        Me.PictureBoxDocument.Location = New System.Drawing.Point(8, 8)
        Me.PictureBoxDocument.Name = "PictureBoxDocument"
        Me.PictureBoxDocument.Size = New System.Drawing.Size(595, 770)
        Me.PictureBoxDocument.TabIndex = 0
        Me.PictureBoxDocument.TabStop = False
        '
        'ContextMenuStripDisplay
        '
        Me.ContextMenuStripDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateActiveSetToolStripMenuItem, Me.GenerateAllSetsToolStripMenuItem, Me.AnswerKeyToolStripMenuItem, Me.ToolStripSeparator3, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator4, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SaveAsQuickDocumentToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator5, Me.CloseToolStripMenuItem})
        Me.ContextMenuStripDisplay.Name = "ContextMenuStripDisplay"
        Me.ContextMenuStripDisplay.Size = New System.Drawing.Size(237, 308)
        '
        'GenerateActiveSetToolStripMenuItem
        '
        Me.GenerateActiveSetToolStripMenuItem.Image = My.Resources.Resources.Execute16
        Me.GenerateActiveSetToolStripMenuItem.Name = "GenerateActiveSetToolStripMenuItem"
        Me.GenerateActiveSetToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GenerateActiveSetToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.GenerateActiveSetToolStripMenuItem.Text = "Generate Active Set"
        '
        'GenerateAllSetsToolStripMenuItem
        '
        Me.GenerateAllSetsToolStripMenuItem.Image = My.Resources.Resources.GenerateAll161
        Me.GenerateAllSetsToolStripMenuItem.Name = "GenerateAllSetsToolStripMenuItem"
        Me.GenerateAllSetsToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GenerateAllSetsToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.GenerateAllSetsToolStripMenuItem.Text = "Generate All Sets"
        '
        'AnswerKeyToolStripMenuItem
        '
        Me.AnswerKeyToolStripMenuItem.Image = My.Resources.Resources.tick_red_16
        Me.AnswerKeyToolStripMenuItem.Name = "AnswerKeyToolStripMenuItem"
        Me.AnswerKeyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.AnswerKeyToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.AnswerKeyToolStripMenuItem.Text = "Answer Key"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(233, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.CutItem16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.CopyItem_16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PasteAfterToolStripMenuItem, Me.PasteBeforeToolStripMenuItem})
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.PasteItem16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'PasteAfterToolStripMenuItem
        '
        Me.PasteAfterToolStripMenuItem.Name = "PasteAfterToolStripMenuItem"
        Me.PasteAfterToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteAfterToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.PasteAfterToolStripMenuItem.Text = "Paste After"
        '
        'PasteBeforeToolStripMenuItem
        '
        Me.PasteBeforeToolStripMenuItem.Name = "PasteBeforeToolStripMenuItem"
        Me.PasteBeforeToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteBeforeToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.PasteBeforeToolStripMenuItem.Text = "Paste Before"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.DeleteItem16
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(233, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = My.Resources.Resources.Save161
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Image = My.Resources.Resources.Save_As16
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        '
        'SaveAsQuickDocumentToolStripMenuItem
        '
        Me.SaveAsQuickDocumentToolStripMenuItem.Name = "SaveAsQuickDocumentToolStripMenuItem"
        Me.SaveAsQuickDocumentToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveAsQuickDocumentToolStripMenuItem.Text = "Save As Template"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = My.Resources.Resources.Print161
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.PrintToolStripMenuItem.Text = "Print"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(233, 6)
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'BarNavigation
        '
        Me.BarNavigation.AntiAlias = True
        Me.BarNavigation.CanAutoHide = False
        Me.BarNavigation.CanCustomize = False
        Me.BarNavigation.CanDockBottom = False
        Me.BarNavigation.CanDockLeft = False
        Me.BarNavigation.CanDockRight = False
        Me.BarNavigation.CanDockTab = False
        Me.BarNavigation.CanDockTop = False
        Me.BarNavigation.CanMove = False
        Me.BarNavigation.CanReorderTabs = False
        Me.BarNavigation.CanUndock = False
        Me.BarNavigation.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarNavigation.DockSide = DevComponents.DotNetBar.eDockSide.Document
        Me.BarNavigation.FadeEffect = True
        Me.BarNavigation.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.BarNavigation.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNavigateFirst, Me.ButtonItemNavigatePrevious, Me.LabelNavigatePosition, Me.ButtonItemNavigateNext, Me.ButtonItemNavigateLast})
        Me.BarNavigation.Location = New System.Drawing.Point(0, 0)
        Me.BarNavigation.Name = "BarNavigation"
        Me.BarNavigation.RoundCorners = False
        Me.BarNavigation.Size = New System.Drawing.Size(643, 41)
        Me.BarNavigation.Stretch = True
        Me.BarNavigation.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarNavigation.TabIndex = 23
        Me.BarNavigation.TabStop = False
        '
        'ButtonItemNavigateFirst
        '
        Me.ButtonItemNavigateFirst.Image = My.Resources.Resources.DB_First
        Me.ButtonItemNavigateFirst.Name = "ButtonItemNavigateFirst"
        Me.ButtonItemNavigateFirst.Text = "ButtonItem1"
        '
        'ButtonItemNavigatePrevious
        '
        Me.ButtonItemNavigatePrevious.Image = My.Resources.Resources.DB_Previous
        Me.ButtonItemNavigatePrevious.Name = "ButtonItemNavigatePrevious"
        Me.ButtonItemNavigatePrevious.Text = "ButtonItem2"
        '
        'LabelNavigatePosition
        '
        Me.LabelNavigatePosition.Name = "LabelNavigatePosition"
        Me.LabelNavigatePosition.Text = "1 of 1"
        '
        'ButtonItemNavigateNext
        '
        Me.ButtonItemNavigateNext.Image = My.Resources.Resources.DB_Next
        Me.ButtonItemNavigateNext.Name = "ButtonItemNavigateNext"
        Me.ButtonItemNavigateNext.Text = "ButtonItem3"
        '
        'ButtonItemNavigateLast
        '
        Me.ButtonItemNavigateLast.Image = My.Resources.Resources.DB_Last
        Me.ButtonItemNavigateLast.Name = "ButtonItemNavigateLast"
        Me.ButtonItemNavigateLast.Text = "ButtonItem4"
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlY)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.DockSite4
        Me.DotNetBarManager1.EnableFullSizeDock = False
        Me.DotNetBarManager1.LeftDockSite = Me.DockSite1
        Me.DotNetBarManager1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.DotNetBarManager1.ParentForm = Nothing
        Me.DotNetBarManager1.ParentUserControl = Me
        Me.DotNetBarManager1.RightDockSite = Me.DockSite2
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManager1.TopDockSite = Me.DockSite3
        '
        'DockSite4
        '
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite4.Location = New System.Drawing.Point(0, 900)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(900, 0)
        Me.DockSite4.TabIndex = 27
        Me.DockSite4.TabStop = False
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite1.Location = New System.Drawing.Point(0, 0)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(0, 900)
        Me.DockSite1.TabIndex = 24
        Me.DockSite1.TabStop = False
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite2.Controls.Add(Me.Bar1)
        Me.DockSite2.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite2.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.Bar1, 254, 900)}, DevComponents.DotNetBar.eOrientation.Horizontal)
        Me.DockSite2.Location = New System.Drawing.Point(643, 0)
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.Size = New System.Drawing.Size(257, 900)
        Me.DockSite2.TabIndex = 25
        Me.DockSite2.TabStop = False
        '
        'Bar1
        '
        Me.Bar1.AccessibleDescription = "DotNetBar Bar (Bar1)"
        Me.Bar1.AccessibleName = "DotNetBar Bar"
        Me.Bar1.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.Bar1.AutoCreateCaptionMenu = False
        Me.Bar1.AutoSyncBarCaption = True
        Me.Bar1.CanCustomize = False
        Me.Bar1.CanDockBottom = False
        Me.Bar1.CanDockLeft = False
        Me.Bar1.CanDockRight = False
        Me.Bar1.CanDockTab = False
        Me.Bar1.CanDockTop = False
        Me.Bar1.CanReorderTabs = False
        Me.Bar1.CanUndock = False
        Me.Bar1.Controls.Add(Me.PanelDockContainer1)
        Me.Bar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar1.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem1})
        Me.Bar1.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.Bar1.Location = New System.Drawing.Point(3, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(254, 900)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Bar1.TabIndex = 0
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Document Options"
        '
        'PanelDockContainer1
        '
        Me.PanelDockContainer1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelDockContainer1.Controls.Add(Me.PanelExPropertyGrid)
        Me.PanelDockContainer1.Controls.Add(Me.PanelExOptionsToolstrip)
        Me.PanelDockContainer1.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        Me.PanelDockContainer1.Size = New System.Drawing.Size(248, 874)
        Me.PanelDockContainer1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelDockContainer1.Style.GradientAngle = 90
        Me.PanelDockContainer1.TabIndex = 0
        '
        'PanelExPropertyGrid
        '
        Me.PanelExPropertyGrid.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExPropertyGrid.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExPropertyGrid.Location = New System.Drawing.Point(0, 27)
        Me.PanelExPropertyGrid.Name = "PanelExPropertyGrid"
        Me.PanelExPropertyGrid.Size = New System.Drawing.Size(248, 847)
        Me.PanelExPropertyGrid.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExPropertyGrid.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExPropertyGrid.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExPropertyGrid.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExPropertyGrid.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExPropertyGrid.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExPropertyGrid.Style.GradientAngle = 90
        Me.PanelExPropertyGrid.TabIndex = 25
        '
        'PanelExOptionsToolstrip
        '
        Me.PanelExOptionsToolstrip.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExOptionsToolstrip.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExOptionsToolstrip.Controls.Add(Me.CheckBoxSaveOptions)
        Me.PanelExOptionsToolstrip.Controls.Add(Me.ToolStripOptions)
        Me.PanelExOptionsToolstrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelExOptionsToolstrip.Location = New System.Drawing.Point(0, 0)
        Me.PanelExOptionsToolstrip.Name = "PanelExOptionsToolstrip"
        Me.PanelExOptionsToolstrip.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.PanelExOptionsToolstrip.Size = New System.Drawing.Size(248, 27)
        Me.PanelExOptionsToolstrip.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExOptionsToolstrip.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExOptionsToolstrip.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExOptionsToolstrip.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExOptionsToolstrip.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExOptionsToolstrip.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExOptionsToolstrip.Style.GradientAngle = 90
        Me.PanelExOptionsToolstrip.TabIndex = 31
        '
        'CheckBoxSaveOptions
        '
        Me.CheckBoxSaveOptions.AutoSize = True
        Me.CheckBoxSaveOptions.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBoxSaveOptions.Checked = True
        Me.CheckBoxSaveOptions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSaveOptions.Enabled = False
        Me.CheckBoxSaveOptions.Location = New System.Drawing.Point(85, 7)
        Me.CheckBoxSaveOptions.Name = "CheckBoxSaveOptions"
        Me.CheckBoxSaveOptions.Size = New System.Drawing.Size(131, 17)
        Me.CheckBoxSaveOptions.TabIndex = 29
        Me.CheckBoxSaveOptions.Text = "Save options on close"
        Me.CheckBoxSaveOptions.UseVisualStyleBackColor = False
        '
        'ToolStripOptions
        '
        Me.ToolStripOptions.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripOptions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonCollapseAll, Me.ToolStripButtonExpandAll, Me.ToolStripSeparator1, Me.ToolStripButtonSaveOptions, Me.ToolStripSeparator2})
        Me.ToolStripOptions.Location = New System.Drawing.Point(1, 1)
        Me.ToolStripOptions.Name = "ToolStripOptions"
        Me.ToolStripOptions.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripOptions.Size = New System.Drawing.Size(246, 26)
        Me.ToolStripOptions.TabIndex = 28
        Me.ToolStripOptions.Text = "ToolStrip2"
        '
        'ToolStripButtonCollapseAll
        '
        Me.ToolStripButtonCollapseAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCollapseAll.Enabled = False
        Me.ToolStripButtonCollapseAll.Image = My.Resources.Resources.Collapse_All
        Me.ToolStripButtonCollapseAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCollapseAll.Name = "ToolStripButtonCollapseAll"
        Me.ToolStripButtonCollapseAll.Size = New System.Drawing.Size(23, 23)
        Me.ToolStripButtonCollapseAll.Text = "Collapse All"
        '
        'ToolStripButtonExpandAll
        '
        Me.ToolStripButtonExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExpandAll.Enabled = False
        Me.ToolStripButtonExpandAll.Image = My.Resources.Resources.Expand_All
        Me.ToolStripButtonExpandAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExpandAll.Name = "ToolStripButtonExpandAll"
        Me.ToolStripButtonExpandAll.Size = New System.Drawing.Size(23, 23)
        Me.ToolStripButtonExpandAll.Text = "Expand All"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 26)
        '
        'ToolStripButtonSaveOptions
        '
        Me.ToolStripButtonSaveOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSaveOptions.Enabled = False
        Me.ToolStripButtonSaveOptions.Image = My.Resources.Resources.SaveOptions
        Me.ToolStripButtonSaveOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSaveOptions.Name = "ToolStripButtonSaveOptions"
        Me.ToolStripButtonSaveOptions.Size = New System.Drawing.Size(23, 23)
        Me.ToolStripButtonSaveOptions.Text = "Save Options Now"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 26)
        '
        'DockContainerItem1
        '
        Me.DockContainerItem1.Control = Me.PanelDockContainer1
        Me.DockContainerItem1.Name = "DockContainerItem1"
        Me.DockContainerItem1.Text = "Document Options"
        '
        'DockSite8
        '
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Location = New System.Drawing.Point(0, 900)
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(900, 0)
        Me.DockSite8.TabIndex = 31
        Me.DockSite8.TabStop = False
        '
        'DockSite5
        '
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Location = New System.Drawing.Point(0, 0)
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 900)
        Me.DockSite5.TabIndex = 28
        Me.DockSite5.TabStop = False
        '
        'DockSite6
        '
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Location = New System.Drawing.Point(900, 0)
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 900)
        Me.DockSite6.TabIndex = 29
        Me.DockSite6.TabStop = False
        '
        'DockSite7
        '
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Location = New System.Drawing.Point(0, 0)
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(900, 0)
        Me.DockSite7.TabIndex = 30
        Me.DockSite7.TabStop = False
        '
        'DockSite3
        '
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite3.Location = New System.Drawing.Point(0, 0)
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(900, 0)
        Me.DockSite3.TabIndex = 26
        Me.DockSite3.TabStop = False
        '
        'UDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelDocumentViewLeftPane)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.DoubleBuffered = True
        Me.Name = "UDocument"
        Me.Size = New System.Drawing.Size(900, 900)
        Me.PanelDocumentViewLeftPane.ResumeLayout(False)
        Me.PanelDocumentViewDocumentBase.ResumeLayout(False)
        CType(Me.PictureBoxDocument, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripDisplay.ResumeLayout(False)
        CType(Me.BarNavigation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DockSite2.ResumeLayout(False)
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Bar1.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.PanelExOptionsToolstrip.ResumeLayout(False)
        Me.PanelExOptionsToolstrip.PerformLayout()
        Me.ToolStripOptions.ResumeLayout(False)
        Me.ToolStripOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
