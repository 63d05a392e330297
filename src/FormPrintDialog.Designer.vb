<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrintDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrintDialog))
        Me.PanelExPrintBottom = New DevComponents.DotNetBar.PanelEx()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ItemPanelPrintSettings = New DevComponents.DotNetBar.ItemPanel()
        Me.ComboBoxItemPages = New DevComponents.DotNetBar.ComboBoxItem()
        Me.ComboItemAllPages = New DevComponents.Editors.ComboItem()
        Me.ComboItemSpecificPages = New DevComponents.Editors.ComboItem()
        Me.ComboItemOddPages = New DevComponents.Editors.ComboItem()
        Me.ComboItemEvenPages = New DevComponents.Editors.ComboItem()
        Me.ItemContainerSelectPages = New DevComponents.DotNetBar.ItemContainer()
        Me.LabelItemSelectPages = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItemPagesFrom = New DevComponents.DotNetBar.LabelItem()
        Me.TextBoxItemPagesFrom = New DevComponents.DotNetBar.TextBoxItem()
        Me.LabelItemPagesTo = New DevComponents.DotNetBar.LabelItem()
        Me.TextBoxItemPagesTo = New DevComponents.DotNetBar.TextBoxItem()
        Me.ComboBoxItemCollating = New DevComponents.DotNetBar.ComboBoxItem()
        Me.ComboItemCollated = New DevComponents.Editors.ComboItem()
        Me.ComboItemUnCollated = New DevComponents.Editors.ComboItem()
        Me.CheckBoxItemRegenerate = New DevComponents.DotNetBar.CheckBoxItem()
        Me.CheckBoxItemSaveCopySettings = New DevComponents.DotNetBar.CheckBoxItem()
        Me.LabelXPrintSettings = New DevComponents.DotNetBar.LabelX()
        Me.ItemPanelPrinter = New DevComponents.DotNetBar.ItemPanel()
        Me.ComboBoxItemPrinters = New DevComponents.DotNetBar.ComboBoxItem()
        Me.LabelXPrinter2 = New DevComponents.DotNetBar.LabelX()
        Me.PanelExPrintTop = New DevComponents.DotNetBar.PanelEx()
        Me.ButtonXPrint = New DevComponents.DotNetBar.ButtonX()
        Me.LabelXPrint = New DevComponents.DotNetBar.LabelX()
        Me.LabelXNumberOfKeys = New DevComponents.DotNetBar.LabelX()
        Me.IntegerInputDocuments = New DevComponents.Editors.IntegerInput()
        Me.IntegerInputKeys = New DevComponents.Editors.IntegerInput()
        Me.labelXNumberOfDocuments = New DevComponents.DotNetBar.LabelX()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.LabelItemPrinterProperties = New DevComponents.DotNetBar.LabelItem()
        Me.PanelExPrintBottom.SuspendLayout()
        Me.PanelExPrintTop.SuspendLayout()
        CType(Me.IntegerInputDocuments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IntegerInputKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelExPrintBottom
        '
        Me.PanelExPrintBottom.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExPrintBottom.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExPrintBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelExPrintBottom.Controls.Add(Me.ItemPanelPrintSettings)
        Me.PanelExPrintBottom.Controls.Add(Me.LabelXPrintSettings)
        Me.PanelExPrintBottom.Controls.Add(Me.ItemPanelPrinter)
        Me.PanelExPrintBottom.Controls.Add(Me.LabelXPrinter2)
        Me.PanelExPrintBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExPrintBottom.Location = New System.Drawing.Point(0, 133)
        Me.PanelExPrintBottom.Name = "PanelExPrintBottom"
        Me.PanelExPrintBottom.Padding = New System.Windows.Forms.Padding(12, 4, 12, 12)
        Me.PanelExPrintBottom.Size = New System.Drawing.Size(416, 373)
        Me.PanelExPrintBottom.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExPrintBottom.Style.BackColor1.Alpha = CType(0, Byte)
        Me.PanelExPrintBottom.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.PanelExPrintBottom.Style.BackColor2.Alpha = CType(0, Byte)
        Me.PanelExPrintBottom.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.PanelExPrintBottom.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExPrintBottom.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExPrintBottom.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelExPrintBottom.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExPrintBottom.Style.GradientAngle = 90
        Me.PanelExPrintBottom.TabIndex = 15
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(326, 338)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonCancel.TabIndex = 16
        Me.ButtonCancel.Text = "Cancel"
        '
        'ItemPanelPrintSettings
        '
        Me.ItemPanelPrintSettings.AutoScroll = True
        Me.ItemPanelPrintSettings.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ItemPanelPrintSettings.BackgroundStyle.Class = ""
        Me.ItemPanelPrintSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelPrintSettings.BackgroundStyle.PaddingTop = 6
        Me.ItemPanelPrintSettings.ContainerControlProcessDialogKey = True
        Me.ItemPanelPrintSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelPrintSettings.FitButtonsToContainerWidth = True
        Me.ItemPanelPrintSettings.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ComboBoxItemPages, Me.ItemContainerSelectPages, Me.ComboBoxItemCollating, Me.CheckBoxItemRegenerate, Me.CheckBoxItemSaveCopySettings})
        Me.ItemPanelPrintSettings.ItemSpacing = 6
        Me.ItemPanelPrintSettings.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelPrintSettings.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelPrintSettings.Location = New System.Drawing.Point(12, 130)
        Me.ItemPanelPrintSettings.Name = "ItemPanelPrintSettings"
        Me.ItemPanelPrintSettings.Size = New System.Drawing.Size(392, 203)
        Me.ItemPanelPrintSettings.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ItemPanelPrintSettings.TabIndex = 13
        Me.ItemPanelPrintSettings.Text = "ItemPanel2"
        '
        'ComboBoxItemPages
        '
        Me.ComboBoxItemPages.DropDownHeight = 106
        Me.ComboBoxItemPages.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ComboBoxItemPages.ItemHeight = 36
        Me.ComboBoxItemPages.Items.AddRange(New Object() {Me.ComboItemAllPages, Me.ComboItemSpecificPages, Me.ComboItemOddPages, Me.ComboItemEvenPages})
        Me.ComboBoxItemPages.Name = "ComboBoxItemPages"
        Me.ComboBoxItemPages.Stretch = True
        Me.ComboBoxItemPages.Text = "Print all pages"
        '
        'ComboItemAllPages
        '
        Me.ComboItemAllPages.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.PrintAllPages
        Me.ComboItemAllPages.Text = "  Print all pages"
        Me.ComboItemAllPages.TextLineAlignment = System.Drawing.StringAlignment.Center
        '
        'ComboItemSpecificPages
        '
        Me.ComboItemSpecificPages.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.PrintCustomRange
        Me.ComboItemSpecificPages.Text = "  Print custom range"
        Me.ComboItemSpecificPages.TextLineAlignment = System.Drawing.StringAlignment.Center
        '
        'ComboItemOddPages
        '
        Me.ComboItemOddPages.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.PrintOddPages
        Me.ComboItemOddPages.Text = "  Print odd pages"
        Me.ComboItemOddPages.TextLineAlignment = System.Drawing.StringAlignment.Center
        '
        'ComboItemEvenPages
        '
        Me.ComboItemEvenPages.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.PrintEvenPages
        Me.ComboItemEvenPages.Text = "  Print even pages"
        Me.ComboItemEvenPages.TextLineAlignment = System.Drawing.StringAlignment.Center
        '
        'ItemContainerSelectPages
        '
        '
        '
        '
        Me.ItemContainerSelectPages.BackgroundStyle.Class = ""
        Me.ItemContainerSelectPages.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerSelectPages.BackgroundStyle.PaddingBottom = 4
        Me.ItemContainerSelectPages.BackgroundStyle.PaddingLeft = 8
        Me.ItemContainerSelectPages.BackgroundStyle.PaddingTop = 4
        Me.ItemContainerSelectPages.Name = "ItemContainerSelectPages"
        Me.ItemContainerSelectPages.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemSelectPages, Me.LabelItemPagesFrom, Me.TextBoxItemPagesFrom, Me.LabelItemPagesTo, Me.TextBoxItemPagesTo})
        '
        'LabelItemSelectPages
        '
        Me.LabelItemSelectPages.Name = "LabelItemSelectPages"
        Me.LabelItemSelectPages.PaddingRight = 30
        Me.LabelItemSelectPages.Text = "Custom range pages:"
        '
        'LabelItemPagesFrom
        '
        Me.LabelItemPagesFrom.Name = "LabelItemPagesFrom"
        Me.LabelItemPagesFrom.Text = "from"
        '
        'TextBoxItemPagesFrom
        '
        Me.TextBoxItemPagesFrom.MaxLength = 3
        Me.TextBoxItemPagesFrom.Name = "TextBoxItemPagesFrom"
        Me.TextBoxItemPagesFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.TextBoxItemPagesFrom.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'LabelItemPagesTo
        '
        Me.LabelItemPagesTo.Name = "LabelItemPagesTo"
        Me.LabelItemPagesTo.PaddingLeft = 20
        Me.LabelItemPagesTo.Text = "to"
        '
        'TextBoxItemPagesTo
        '
        Me.TextBoxItemPagesTo.MaxLength = 3
        Me.TextBoxItemPagesTo.Name = "TextBoxItemPagesTo"
        Me.TextBoxItemPagesTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.TextBoxItemPagesTo.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'ComboBoxItemCollating
        '
        Me.ComboBoxItemCollating.DropDownHeight = 106
        Me.ComboBoxItemCollating.ItemHeight = 36
        Me.ComboBoxItemCollating.Items.AddRange(New Object() {Me.ComboItemCollated, Me.ComboItemUnCollated})
        Me.ComboBoxItemCollating.Name = "ComboBoxItemCollating"
        Me.ComboBoxItemCollating.Stretch = True
        '
        'ComboItemCollated
        '
        Me.ComboItemCollated.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.PagesCollated
        Me.ComboItemCollated.Text = "  Collated"
        Me.ComboItemCollated.TextLineAlignment = System.Drawing.StringAlignment.Center
        '
        'ComboItemUnCollated
        '
        Me.ComboItemUnCollated.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.PagesUncollated
        Me.ComboItemUnCollated.Text = "  Uncollated"
        Me.ComboItemUnCollated.TextLineAlignment = System.Drawing.StringAlignment.Center
        '
        'CheckBoxItemRegenerate
        '
        Me.CheckBoxItemRegenerate.Name = "CheckBoxItemRegenerate"
        Me.CheckBoxItemRegenerate.Text = "Regenerate between copies"
        '
        'CheckBoxItemSaveCopySettings
        '
        Me.CheckBoxItemSaveCopySettings.Name = "CheckBoxItemSaveCopySettings"
        Me.CheckBoxItemSaveCopySettings.Text = "Save copy settings"
        '
        'LabelXPrintSettings
        '
        '
        '
        '
        Me.LabelXPrintSettings.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.LabelXPrintSettings.BackgroundStyle.BorderBottomColor = System.Drawing.Color.Silver
        Me.LabelXPrintSettings.BackgroundStyle.BorderBottomWidth = 1
        Me.LabelXPrintSettings.BackgroundStyle.Class = ""
        Me.LabelXPrintSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXPrintSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelXPrintSettings.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXPrintSettings.ForeColor = System.Drawing.Color.DimGray
        Me.LabelXPrintSettings.Location = New System.Drawing.Point(12, 107)
        Me.LabelXPrintSettings.Name = "LabelXPrintSettings"
        Me.LabelXPrintSettings.Size = New System.Drawing.Size(392, 23)
        Me.LabelXPrintSettings.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelXPrintSettings.TabIndex = 15
        Me.LabelXPrintSettings.Text = "Settings"
        '
        'ItemPanelPrinter
        '
        Me.ItemPanelPrinter.AutoScroll = True
        Me.ItemPanelPrinter.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ItemPanelPrinter.BackgroundStyle.Class = ""
        Me.ItemPanelPrinter.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelPrinter.BackgroundStyle.PaddingTop = 6
        Me.ItemPanelPrinter.ContainerControlProcessDialogKey = True
        Me.ItemPanelPrinter.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelPrinter.FitButtonsToContainerWidth = True
        Me.ItemPanelPrinter.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ComboBoxItemPrinters, Me.ItemContainer1})
        Me.ItemPanelPrinter.ItemSpacing = 6
        Me.ItemPanelPrinter.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelPrinter.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelPrinter.Location = New System.Drawing.Point(12, 27)
        Me.ItemPanelPrinter.Name = "ItemPanelPrinter"
        Me.ItemPanelPrinter.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.ItemPanelPrinter.Size = New System.Drawing.Size(392, 80)
        Me.ItemPanelPrinter.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ItemPanelPrinter.TabIndex = 14
        Me.ItemPanelPrinter.Text = "ItemPanel2"
        '
        'ComboBoxItemPrinters
        '
        Me.ComboBoxItemPrinters.DropDownHeight = 106
        Me.ComboBoxItemPrinters.ItemHeight = 36
        Me.ComboBoxItemPrinters.Name = "ComboBoxItemPrinters"
        Me.ComboBoxItemPrinters.Stretch = True
        '
        'LabelXPrinter2
        '
        '
        '
        '
        Me.LabelXPrinter2.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.LabelXPrinter2.BackgroundStyle.BorderBottomColor = System.Drawing.Color.Silver
        Me.LabelXPrinter2.BackgroundStyle.BorderBottomWidth = 1
        Me.LabelXPrinter2.BackgroundStyle.Class = ""
        Me.LabelXPrinter2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXPrinter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelXPrinter2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXPrinter2.ForeColor = System.Drawing.Color.DimGray
        Me.LabelXPrinter2.Location = New System.Drawing.Point(12, 4)
        Me.LabelXPrinter2.Name = "LabelXPrinter2"
        Me.LabelXPrinter2.Size = New System.Drawing.Size(392, 23)
        Me.LabelXPrinter2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelXPrinter2.TabIndex = 12
        Me.LabelXPrinter2.Text = "Printer"
        '
        'PanelExPrintTop
        '
        Me.PanelExPrintTop.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExPrintTop.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExPrintTop.Controls.Add(Me.ButtonXPrint)
        Me.PanelExPrintTop.Controls.Add(Me.LabelXPrint)
        Me.PanelExPrintTop.Controls.Add(Me.LabelXNumberOfKeys)
        Me.PanelExPrintTop.Controls.Add(Me.IntegerInputDocuments)
        Me.PanelExPrintTop.Controls.Add(Me.IntegerInputKeys)
        Me.PanelExPrintTop.Controls.Add(Me.labelXNumberOfDocuments)
        Me.PanelExPrintTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelExPrintTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelExPrintTop.Name = "PanelExPrintTop"
        Me.PanelExPrintTop.Padding = New System.Windows.Forms.Padding(12)
        Me.PanelExPrintTop.Size = New System.Drawing.Size(416, 133)
        Me.PanelExPrintTop.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExPrintTop.Style.BackColor1.Alpha = CType(0, Byte)
        Me.PanelExPrintTop.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.PanelExPrintTop.Style.BackColor2.Alpha = CType(0, Byte)
        Me.PanelExPrintTop.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.PanelExPrintTop.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExPrintTop.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExPrintTop.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelExPrintTop.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExPrintTop.Style.GradientAngle = 90
        Me.PanelExPrintTop.TabIndex = 16
        '
        'ButtonXPrint
        '
        Me.ButtonXPrint.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXPrint.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonXPrint.Image = CType(resources.GetObject("ButtonXPrint.Image"), System.Drawing.Image)
        Me.ButtonXPrint.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonXPrint.Location = New System.Drawing.Point(263, 23)
        Me.ButtonXPrint.Name = "ButtonXPrint"
        Me.ButtonXPrint.Size = New System.Drawing.Size(109, 101)
        Me.ButtonXPrint.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonXPrint.TabIndex = 5
        Me.ButtonXPrint.Text = "Print"
        '
        'LabelXPrint
        '
        '
        '
        '
        Me.LabelXPrint.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.LabelXPrint.BackgroundStyle.BorderBottomColor = System.Drawing.Color.Gray
        Me.LabelXPrint.BackgroundStyle.BorderBottomWidth = 1
        Me.LabelXPrint.BackgroundStyle.Class = ""
        Me.LabelXPrint.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXPrint.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXPrint.ForeColor = System.Drawing.Color.DimGray
        Me.LabelXPrint.Location = New System.Drawing.Point(15, 15)
        Me.LabelXPrint.Name = "LabelXPrint"
        Me.LabelXPrint.Size = New System.Drawing.Size(200, 23)
        Me.LabelXPrint.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelXPrint.TabIndex = 6
        Me.LabelXPrint.Text = "Print"
        '
        'LabelXNumberOfKeys
        '
        Me.LabelXNumberOfKeys.AutoSize = True
        '
        '
        '
        Me.LabelXNumberOfKeys.BackgroundStyle.Class = ""
        Me.LabelXNumberOfKeys.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXNumberOfKeys.ForeColor = System.Drawing.Color.Black
        Me.LabelXNumberOfKeys.Location = New System.Drawing.Point(14, 82)
        Me.LabelXNumberOfKeys.Name = "LabelXNumberOfKeys"
        Me.LabelXNumberOfKeys.Size = New System.Drawing.Size(82, 15)
        Me.LabelXNumberOfKeys.TabIndex = 10
        Me.LabelXNumberOfKeys.Text = "Number of keys:"
        '
        'IntegerInputDocuments
        '
        '
        '
        '
        Me.IntegerInputDocuments.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.IntegerInputDocuments.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IntegerInputDocuments.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.IntegerInputDocuments.Location = New System.Drawing.Point(149, 52)
        Me.IntegerInputDocuments.MaxValue = 100
        Me.IntegerInputDocuments.MinValue = 0
        Me.IntegerInputDocuments.Name = "IntegerInputDocuments"
        Me.IntegerInputDocuments.ShowUpDown = True
        Me.IntegerInputDocuments.Size = New System.Drawing.Size(66, 20)
        Me.IntegerInputDocuments.TabIndex = 7
        Me.IntegerInputDocuments.Value = 1
        '
        'IntegerInputKeys
        '
        '
        '
        '
        Me.IntegerInputKeys.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.IntegerInputKeys.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IntegerInputKeys.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.IntegerInputKeys.Location = New System.Drawing.Point(149, 81)
        Me.IntegerInputKeys.MaxValue = 100
        Me.IntegerInputKeys.MinValue = 0
        Me.IntegerInputKeys.Name = "IntegerInputKeys"
        Me.IntegerInputKeys.ShowUpDown = True
        Me.IntegerInputKeys.Size = New System.Drawing.Size(66, 20)
        Me.IntegerInputKeys.TabIndex = 9
        Me.IntegerInputKeys.Value = 1
        '
        'labelXNumberOfDocuments
        '
        Me.labelXNumberOfDocuments.AutoSize = True
        '
        '
        '
        Me.labelXNumberOfDocuments.BackgroundStyle.Class = ""
        Me.labelXNumberOfDocuments.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelXNumberOfDocuments.ForeColor = System.Drawing.Color.Black
        Me.labelXNumberOfDocuments.Location = New System.Drawing.Point(14, 53)
        Me.labelXNumberOfDocuments.Name = "labelXNumberOfDocuments"
        Me.labelXNumberOfDocuments.Size = New System.Drawing.Size(114, 15)
        Me.labelXNumberOfDocuments.TabIndex = 8
        Me.labelXNumberOfDocuments.Text = "Number of documents:"
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.PanelExPrintBottom)
        Me.PanelEx1.Controls.Add(Me.PanelExPrintTop)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(416, 506)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 17
        '
        'ItemContainer1
        '
        '
        '
        '
        Me.ItemContainer1.BackgroundStyle.Class = ""
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemPrinterProperties})
        '
        'LabelItemPrinterProperties
        '
        Me.LabelItemPrinterProperties.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelItemPrinterProperties.ForeColor = System.Drawing.Color.RoyalBlue
        Me.LabelItemPrinterProperties.Name = "LabelItemPrinterProperties"
        Me.LabelItemPrinterProperties.Text = "Printer Properties"
        '
        'FormPrintDialog
        '
        Me.AcceptButton = Me.ButtonXPrint
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(416, 506)
        Me.Controls.Add(Me.PanelEx1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPrintDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print"
        Me.PanelExPrintBottom.ResumeLayout(False)
        Me.PanelExPrintTop.ResumeLayout(False)
        Me.PanelExPrintTop.PerformLayout()
        CType(Me.IntegerInputDocuments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IntegerInputKeys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelExPrintBottom As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ItemPanelPrintSettings As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ComboBoxItemPages As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents ComboItemAllPages As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItemSpecificPages As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItemOddPages As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItemEvenPages As DevComponents.Editors.ComboItem
    Friend WithEvents ItemContainerSelectPages As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents LabelItemSelectPages As DevComponents.DotNetBar.LabelItem
    Friend WithEvents LabelItemPagesFrom As DevComponents.DotNetBar.LabelItem
    Friend WithEvents TextBoxItemPagesFrom As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents LabelItemPagesTo As DevComponents.DotNetBar.LabelItem
    Friend WithEvents TextBoxItemPagesTo As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents ComboBoxItemCollating As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents ComboItemCollated As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItemUnCollated As DevComponents.Editors.ComboItem
    Friend WithEvents CheckBoxItemRegenerate As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents CheckBoxItemSaveCopySettings As DevComponents.DotNetBar.CheckBoxItem
    Private WithEvents LabelXPrintSettings As DevComponents.DotNetBar.LabelX
    Friend WithEvents ItemPanelPrinter As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ComboBoxItemPrinters As DevComponents.DotNetBar.ComboBoxItem
    Private WithEvents LabelXPrinter2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelExPrintTop As DevComponents.DotNetBar.PanelEx
    Private WithEvents ButtonXPrint As DevComponents.DotNetBar.ButtonX
    Private WithEvents LabelXPrint As DevComponents.DotNetBar.LabelX
    Private WithEvents LabelXNumberOfKeys As DevComponents.DotNetBar.LabelX
    Private WithEvents IntegerInputDocuments As DevComponents.Editors.IntegerInput
    Private WithEvents IntegerInputKeys As DevComponents.Editors.IntegerInput
    Private WithEvents labelXNumberOfDocuments As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents LabelItemPrinterProperties As DevComponents.DotNetBar.LabelItem
End Class
