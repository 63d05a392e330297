<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UStartPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.MetroTilePanel1 = New DevComponents.DotNetBar.Metro.MetroTilePanel()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.MetroTileItemNew = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemOpen = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemWebsite = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemHelp = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemSupport = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemTutorials = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemUpdate = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemLimited = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItemBuyNow = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelEx1.Controls.Add(Me.MetroTilePanel1)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(629, 572)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = CType(54, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 1
        '
        'MetroTilePanel1
        '
        Me.MetroTilePanel1.AutoScroll = False
        Me.MetroTilePanel1.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.MetroTilePanel1.BackgroundStyle.Class = "MetroTilePanel"
        Me.MetroTilePanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTilePanel1.ContainerControlProcessDialogKey = True
        Me.MetroTilePanel1.DragDropSupport = True
        Me.MetroTilePanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetroTilePanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1})
        Me.MetroTilePanel1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.MetroTilePanel1.Location = New System.Drawing.Point(3, 3)
        Me.MetroTilePanel1.Name = "MetroTilePanel1"
        Me.MetroTilePanel1.Size = New System.Drawing.Size(555, 491)
        Me.MetroTilePanel1.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.MetroTilePanel1.TabIndex = 17
        Me.MetroTilePanel1.Text = "MetroTilePanel1"
        Me.MetroTilePanel1.TouchEnabled = False
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.FixedSize = New System.Drawing.Size(520, 450)
        Me.ItemContainer1.ItemSpacing = 6
        Me.ItemContainer1.MultiLine = True
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MetroTileItemNew, Me.MetroTileItemOpen, Me.MetroTileItemWebsite, Me.MetroTileItemHelp, Me.MetroTileItemSupport, Me.MetroTileItemTutorials, Me.MetroTileItemUpdate, Me.MetroTileItemLimited, Me.MetroTileItemBuyNow})
        Me.ItemContainer1.TitleStyle.Class = "MetroTileGroupTitle"
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.TitleStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemContainer1.TitleStyle.TextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        'MetroTileItemNew
        '
        Me.MetroTileItemNew.Image = My.Resources.Resources.NewDoc64
        Me.MetroTileItemNew.ImageIndent = New System.Drawing.Point(0, 12)
        Me.MetroTileItemNew.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemNew.Name = "MetroTileItemNew"
        Me.MetroTileItemNew.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemNew.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemNew.TileSize = New System.Drawing.Size(120, 120)
        Me.MetroTileItemNew.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemNew.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemNew.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemNew.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemNew.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemNew.TileStyle.PaddingBottom = 10
        Me.MetroTileItemNew.TileStyle.PaddingLeft = 10
        Me.MetroTileItemNew.TileStyle.PaddingRight = 10
        Me.MetroTileItemNew.TileStyle.PaddingTop = 10
        Me.MetroTileItemNew.TitleText = "New"
        '
        'MetroTileItemOpen
        '
        Me.MetroTileItemOpen.Image = My.Resources.Resources.Open64
        Me.MetroTileItemOpen.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemOpen.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemOpen.Name = "MetroTileItemOpen"
        Me.MetroTileItemOpen.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemOpen.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemOpen.TileSize = New System.Drawing.Size(120, 120)
        Me.MetroTileItemOpen.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemOpen.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemOpen.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemOpen.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemOpen.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemOpen.TileStyle.PaddingBottom = 10
        Me.MetroTileItemOpen.TileStyle.PaddingLeft = 10
        Me.MetroTileItemOpen.TileStyle.PaddingRight = 10
        Me.MetroTileItemOpen.TileStyle.PaddingTop = 10
        Me.MetroTileItemOpen.TitleText = "Open"
        '
        'MetroTileItemWebsite
        '
        Me.MetroTileItemWebsite.Image = My.Resources.Resources.web64
        Me.MetroTileItemWebsite.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemWebsite.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemWebsite.Name = "MetroTileItemWebsite"
        Me.MetroTileItemWebsite.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemWebsite.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemWebsite.TileSize = New System.Drawing.Size(120, 120)
        Me.MetroTileItemWebsite.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemWebsite.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemWebsite.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemWebsite.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemWebsite.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemWebsite.TileStyle.PaddingBottom = 10
        Me.MetroTileItemWebsite.TileStyle.PaddingLeft = 10
        Me.MetroTileItemWebsite.TileStyle.PaddingRight = 10
        Me.MetroTileItemWebsite.TileStyle.PaddingTop = 10
        Me.MetroTileItemWebsite.TitleText = "Website"
        '
        'MetroTileItemHelp
        '
        Me.MetroTileItemHelp.Image = My.Resources.Resources.Help64
        Me.MetroTileItemHelp.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemHelp.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemHelp.Name = "MetroTileItemHelp"
        Me.MetroTileItemHelp.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemHelp.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemHelp.TileSize = New System.Drawing.Size(120, 120)
        Me.MetroTileItemHelp.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemHelp.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemHelp.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemHelp.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemHelp.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemHelp.TileStyle.PaddingBottom = 10
        Me.MetroTileItemHelp.TileStyle.PaddingLeft = 10
        Me.MetroTileItemHelp.TileStyle.PaddingRight = 10
        Me.MetroTileItemHelp.TileStyle.PaddingTop = 10
        Me.MetroTileItemHelp.TitleText = "Help"
        '
        'MetroTileItemSupport
        '
        Me.MetroTileItemSupport.Image = My.Resources.Resources.Lifesaver64
        Me.MetroTileItemSupport.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemSupport.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemSupport.Name = "MetroTileItemSupport"
        Me.MetroTileItemSupport.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemSupport.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemSupport.TileSize = New System.Drawing.Size(120, 120)
        Me.MetroTileItemSupport.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemSupport.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemSupport.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemSupport.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemSupport.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemSupport.TileStyle.PaddingBottom = 10
        Me.MetroTileItemSupport.TileStyle.PaddingLeft = 10
        Me.MetroTileItemSupport.TileStyle.PaddingRight = 10
        Me.MetroTileItemSupport.TileStyle.PaddingTop = 10
        Me.MetroTileItemSupport.TitleText = "Support"
        '
        'MetroTileItemTutorials
        '
        Me.MetroTileItemTutorials.Image = My.Resources.Resources.video64b
        Me.MetroTileItemTutorials.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemTutorials.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemTutorials.Name = "MetroTileItemTutorials"
        Me.MetroTileItemTutorials.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemTutorials.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemTutorials.TileSize = New System.Drawing.Size(120, 120)
        Me.MetroTileItemTutorials.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemTutorials.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemTutorials.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemTutorials.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemTutorials.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemTutorials.TileStyle.PaddingBottom = 10
        Me.MetroTileItemTutorials.TileStyle.PaddingLeft = 10
        Me.MetroTileItemTutorials.TileStyle.PaddingRight = 10
        Me.MetroTileItemTutorials.TileStyle.PaddingTop = 10
        Me.MetroTileItemTutorials.TitleText = "Online Tutorials"
        '
        'MetroTileItemUpdate
        '
        Me.MetroTileItemUpdate.Image = My.Resources.Resources.update64
        Me.MetroTileItemUpdate.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemUpdate.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemUpdate.Name = "MetroTileItemUpdate"
        Me.MetroTileItemUpdate.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemUpdate.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemUpdate.TileSize = New System.Drawing.Size(246, 120)
        Me.MetroTileItemUpdate.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemUpdate.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemUpdate.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemUpdate.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemUpdate.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemUpdate.TileStyle.PaddingBottom = 10
        Me.MetroTileItemUpdate.TileStyle.PaddingLeft = 10
        Me.MetroTileItemUpdate.TileStyle.PaddingRight = 10
        Me.MetroTileItemUpdate.TileStyle.PaddingTop = 10
        Me.MetroTileItemUpdate.TitleText = "Check for Updates"
        '
        'MetroTileItemLimited
        '
        Me.MetroTileItemLimited.AnimationEnabled = False
        Me.MetroTileItemLimited.AutoCollapseOnClick = False
        Me.MetroTileItemLimited.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemLimited.ImageTextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroTileItemLimited.Name = "MetroTileItemLimited"
        Me.MetroTileItemLimited.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemLimited.Text = "Exercise sets in this Evaluation Edition of Math Resource Studio will print with " & _
            "banners."
        Me.MetroTileItemLimited.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemLimited.TileSize = New System.Drawing.Size(246, 120)
        Me.MetroTileItemLimited.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroTileItemLimited.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroTileItemLimited.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroTileItemLimited.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroTileItemLimited.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemLimited.TileStyle.PaddingBottom = 10
        Me.MetroTileItemLimited.TileStyle.PaddingLeft = 10
        Me.MetroTileItemLimited.TileStyle.PaddingRight = 10
        Me.MetroTileItemLimited.TileStyle.PaddingTop = 10
        Me.MetroTileItemLimited.TileStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.MetroTileItemLimited.TileStyle.TextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MetroTileItemLimited.TitleTextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroTileItemLimited.Visible = False
        '
        'MetroTileItemBuyNow
        '
        Me.MetroTileItemBuyNow.Image = My.Resources.Resources.cart64
        Me.MetroTileItemBuyNow.ImageIndent = New System.Drawing.Point(2, 12)
        Me.MetroTileItemBuyNow.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItemBuyNow.Name = "MetroTileItemBuyNow"
        Me.MetroTileItemBuyNow.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItemBuyNow.Text = "Select Your Edition to Buy Now"
        Me.MetroTileItemBuyNow.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.MetroTileItemBuyNow.TileSize = New System.Drawing.Size(246, 120)
        Me.MetroTileItemBuyNow.TileStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemBuyNow.TileStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemBuyNow.TileStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemBuyNow.TileStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.MetroTileItemBuyNow.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItemBuyNow.TileStyle.PaddingBottom = 12
        Me.MetroTileItemBuyNow.TileStyle.PaddingLeft = 12
        Me.MetroTileItemBuyNow.TileStyle.PaddingRight = 12
        Me.MetroTileItemBuyNow.TileStyle.PaddingTop = 12
        Me.MetroTileItemBuyNow.Visible = False
        '
        'UStartPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.PanelEx1)
        Me.Name = "UStartPage"
        Me.Size = New System.Drawing.Size(629, 572)
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents MetroTilePanel1 As DevComponents.DotNetBar.Metro.MetroTilePanel
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents MetroTileItemNew As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemOpen As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemWebsite As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemHelp As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemTutorials As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemSupport As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemUpdate As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemLimited As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItemBuyNow As DevComponents.DotNetBar.Metro.MetroTileItem

End Class
