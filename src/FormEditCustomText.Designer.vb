<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEditCustomText
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
            If m_StringFormat IsNot Nothing Then
                m_StringFormat.Dispose()
            End If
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEditCustomText))
        Dim DefaultDialogFormProvider1 As Keyoti.Thesaurus.Windows.DefaultDialogFormProvider = New Keyoti.Thesaurus.Windows.DefaultDialogFormProvider()
        Dim DefaultThesaurusControlProvider1 As Keyoti.Thesaurus.Windows.DefaultThesaurusControlProvider = New Keyoti.Thesaurus.Windows.DefaultThesaurusControlProvider()
        Me.ButtonDone = New System.Windows.Forms.Button()
        Me.DataGridViewSpellingManager1 = New Keyoti.RapidSpell.Grid.DataGridView_AYT_Manager()
        Me.RapidSpellAsYouType1 = New Keyoti.RapidSpell.RapidSpellAsYouType(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.DataGridView1 = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.ColumnItems = New Keyoti.RapidSpell.Grid.AYTDataGridViewTextBoxColumn()
        Me.PanelExToolbar = New DevComponents.DotNetBar.PanelEx()
        Me.RibbonBarSpelling = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemSpelling = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemThesaurus = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarInsert = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemInsertRowAbove = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemDeleteRows = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemImport = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarEdit = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemCut = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPaste = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarPrint = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemPrint = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPrintPreview = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarFile = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemNew = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemOpen = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSave = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSaveAs = New DevComponents.DotNetBar.ButtonItem()
        Me.PanelExGridBase = New DevComponents.DotNetBar.PanelEx()
        Me.PanelExBottom = New DevComponents.DotNetBar.PanelEx()
        Me.ContextMenuStripText = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Thesaurus1 = New Keyoti.Thesaurus.Windows.Thesaurus(Me.components)
        Me.RapidSpellDialog1 = New Keyoti.RapidSpell.RapidSpellDialog(Me.components)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelExToolbar.SuspendLayout()
        Me.PanelExGridBase.SuspendLayout()
        Me.PanelExBottom.SuspendLayout()
        Me.ContextMenuStripText.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonDone
        '
        resources.ApplyResources(Me.ButtonDone, "ButtonDone")
        Me.ButtonDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonDone.Name = "ButtonDone"
        Me.ButtonDone.UseVisualStyleBackColor = True
        '
        'DataGridViewSpellingManager1
        '
        Me.DataGridViewSpellingManager1.DataGridView = Nothing
        Me.DataGridViewSpellingManager1.RapidSpellAsYouType = Me.RapidSpellAsYouType1
        '
        'RapidSpellAsYouType1
        '
        Me.RapidSpellAsYouType1.AddMenuText = "Add"
        Me.RapidSpellAsYouType1.AllowAnyCase = False
        Me.RapidSpellAsYouType1.AllowMixedCase = False
        Me.RapidSpellAsYouType1.AutoCorrectEnabled = True
        Me.RapidSpellAsYouType1.CheckAsYouType = True
        Me.RapidSpellAsYouType1.CheckCompoundWords = False
        Me.RapidSpellAsYouType1.CheckDisabledTextBoxes = False
        Me.RapidSpellAsYouType1.CheckReadOnlyTextBoxes = False
        Me.RapidSpellAsYouType1.ConsiderationRange = 500
        Me.RapidSpellAsYouType1.ContextMenuStripEnabled = True
        Me.RapidSpellAsYouType1.DictFilePath = Nothing
        Me.RapidSpellAsYouType1.FindCapitalizedSuggestions = False
        Me.RapidSpellAsYouType1.GUILanguage = CType(0, Keyoti.RapidSpell.LanguageType)
        Me.RapidSpellAsYouType1.IgnoreAllMenuText = "Ignore All"
        Me.RapidSpellAsYouType1.IgnoreCapitalizedWords = False
        Me.RapidSpellAsYouType1.IgnoreIncorrectSentenceCapitalization = False
        Me.RapidSpellAsYouType1.IgnoreInEnglishLowerCaseI = False
        Me.RapidSpellAsYouType1.IgnoreMenuText = "Ignore"
        Me.RapidSpellAsYouType1.IgnoreURLsAndEmailAddresses = True
        Me.RapidSpellAsYouType1.IgnoreWordsWithDigits = True
        Me.RapidSpellAsYouType1.IgnoreXML = False
        Me.RapidSpellAsYouType1.IncludeUserDictionaryInSuggestions = False
        Me.RapidSpellAsYouType1.LanguageParser = CType(0, Keyoti.RapidSpell.LanguageType)
        Me.RapidSpellAsYouType1.LookIntoHyphenatedText = True
        Me.RapidSpellAsYouType1.OptionsEnabled = True
        Me.RapidSpellAsYouType1.OptionsFileName = "RapidSpell_UserSettings.xml"
        Me.RapidSpellAsYouType1.OptionsStorageLocation = CType(0, Keyoti.RapidSpell.Options.UserOptions.StorageType)
        Me.RapidSpellAsYouType1.RemoveDuplicateWordText = "Remove duplicate word"
        Me.RapidSpellAsYouType1.SeparateHyphenWords = False
        Me.RapidSpellAsYouType1.ShowAddMenuOption = True
        Me.RapidSpellAsYouType1.ShowCutCopyPasteMenuOnTextBoxBase = True
        Me.RapidSpellAsYouType1.ShowSuggestionsContextMenu = True
        Me.RapidSpellAsYouType1.ShowSuggestionsWhenTextIsSelected = False
        Me.RapidSpellAsYouType1.SuggestionsMethod = CType(1, Keyoti.RapidSpell.SuggestionsMethodType)
        Me.RapidSpellAsYouType1.SuggestSplitWords = True
        Me.RapidSpellAsYouType1.TextBoxBase = Nothing
        Me.RapidSpellAsYouType1.TextComponent = Nothing
        Me.RapidSpellAsYouType1.UnderlineColor = System.Drawing.Color.Red
        Me.RapidSpellAsYouType1.UnderlineStyle = CType(3, Keyoti.RapidSpell.UnderlineStyle)
        Me.RapidSpellAsYouType1.UpdateAllTextBoxes = True
        Me.RapidSpellAsYouType1.UserDictionaryFile = Nothing
        Me.RapidSpellAsYouType1.V2Parser = True
        Me.RapidSpellAsYouType1.WarnDuplicates = True
        '
        'DataGridView1
        '
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.Gainsboro
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnItems})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridView1.HighlightSelectedColumnHeaders = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'ColumnItems
        '
        Me.ColumnItems.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.ColumnItems, "ColumnItems")
        Me.ColumnItems.Name = "ColumnItems"
        Me.ColumnItems.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'PanelExToolbar
        '
        Me.PanelExToolbar.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExToolbar.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelExToolbar.Controls.Add(Me.RibbonBarSpelling)
        Me.PanelExToolbar.Controls.Add(Me.RibbonBarInsert)
        Me.PanelExToolbar.Controls.Add(Me.RibbonBarEdit)
        Me.PanelExToolbar.Controls.Add(Me.RibbonBarPrint)
        Me.PanelExToolbar.Controls.Add(Me.RibbonBarFile)
        resources.ApplyResources(Me.PanelExToolbar, "PanelExToolbar")
        Me.PanelExToolbar.Name = "PanelExToolbar"
        Me.PanelExToolbar.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExToolbar.Style.BackColor1.ColorSchemePart = CType(51, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExToolbar.Style.BackColor2.ColorSchemePart = CType(52, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExToolbar.Style.BorderColor.ColorSchemePart = CType(53, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExToolbar.Style.ForeColor.ColorSchemePart = CType(54, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExToolbar.Style.GradientAngle = 90
        '
        'RibbonBarSpelling
        '
        Me.RibbonBarSpelling.AutoOverflowEnabled = True
        Me.RibbonBarSpelling.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarSpelling.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarSpelling.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBarSpelling, "RibbonBarSpelling")
        Me.RibbonBarSpelling.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBarSpelling.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSpelling, Me.ButtonItemThesaurus})
        Me.RibbonBarSpelling.ItemSpacing = 4
        Me.RibbonBarSpelling.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarSpelling.Name = "RibbonBarSpelling"
        Me.RibbonBarSpelling.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.RibbonBarSpelling.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarSpelling.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarSpelling.TitleVisible = False
        '
        'ButtonItemSpelling
        '
        Me.ButtonItemSpelling.Image = My.Resources.Spell_Check
        Me.ButtonItemSpelling.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSpelling.Name = "ButtonItemSpelling"
        Me.ButtonItemSpelling.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemSpelling, "ButtonItemSpelling")
        '
        'ButtonItemThesaurus
        '
        Me.ButtonItemThesaurus.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemThesaurus.Image = My.Resources.Thesaurus
        Me.ButtonItemThesaurus.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemThesaurus.Name = "ButtonItemThesaurus"
        Me.ButtonItemThesaurus.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemThesaurus, "ButtonItemThesaurus")
        '
        'RibbonBarInsert
        '
        Me.RibbonBarInsert.AutoOverflowEnabled = True
        Me.RibbonBarInsert.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarInsert.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarInsert.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBarInsert, "RibbonBarInsert")
        Me.RibbonBarInsert.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBarInsert.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemInsertRowAbove, Me.ButtonItemDeleteRows, Me.ButtonItemImport})
        Me.RibbonBarInsert.ItemSpacing = 4
        Me.RibbonBarInsert.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarInsert.Name = "RibbonBarInsert"
        Me.RibbonBarInsert.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.RibbonBarInsert.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarInsert.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarInsert.TitleVisible = False
        '
        'ButtonItemInsertRowAbove
        '
        Me.ButtonItemInsertRowAbove.Image = My.Resources.Table_Insert_Row_Above
        Me.ButtonItemInsertRowAbove.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemInsertRowAbove.Name = "ButtonItemInsertRowAbove"
        Me.ButtonItemInsertRowAbove.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemInsertRowAbove, "ButtonItemInsertRowAbove")
        '
        'ButtonItemDeleteRows
        '
        Me.ButtonItemDeleteRows.Image = My.Resources.Table_Delete_Row
        Me.ButtonItemDeleteRows.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemDeleteRows.Name = "ButtonItemDeleteRows"
        Me.ButtonItemDeleteRows.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemDeleteRows, "ButtonItemDeleteRows")
        '
        'ButtonItemImport
        '
        Me.ButtonItemImport.Image = My.Resources.Import_Text
        Me.ButtonItemImport.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemImport.Name = "ButtonItemImport"
        Me.ButtonItemImport.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemImport, "ButtonItemImport")
        '
        'RibbonBarEdit
        '
        Me.RibbonBarEdit.AutoOverflowEnabled = True
        Me.RibbonBarEdit.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBarEdit, "RibbonBarEdit")
        Me.RibbonBarEdit.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBarEdit.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer3})
        Me.RibbonBarEdit.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarEdit.Name = "RibbonBarEdit"
        Me.RibbonBarEdit.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.RibbonBarEdit.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.TitleVisible = False
        '
        'ItemContainer3
        '
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCut, Me.ButtonItemCopy, Me.ButtonItemPaste})
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemCut
        '
        Me.ButtonItemCut.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemCut.Enabled = False
        Me.ButtonItemCut.Image = My.Resources.Cut16
        Me.ButtonItemCut.Name = "ButtonItemCut"
        Me.ButtonItemCut.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemCut, "ButtonItemCut")
        '
        'ButtonItemCopy
        '
        Me.ButtonItemCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemCopy.Enabled = False
        Me.ButtonItemCopy.Image = My.Resources.Copy16
        Me.ButtonItemCopy.Name = "ButtonItemCopy"
        Me.ButtonItemCopy.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemCopy, "ButtonItemCopy")
        '
        'ButtonItemPaste
        '
        Me.ButtonItemPaste.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemPaste.Enabled = False
        Me.ButtonItemPaste.Image = My.Resources.Paste16
        Me.ButtonItemPaste.Name = "ButtonItemPaste"
        Me.ButtonItemPaste.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemPaste, "ButtonItemPaste")
        '
        'RibbonBarPrint
        '
        Me.RibbonBarPrint.AutoOverflowEnabled = True
        Me.RibbonBarPrint.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarPrint.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarPrint.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBarPrint, "RibbonBarPrint")
        Me.RibbonBarPrint.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBarPrint.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemPrint, Me.ButtonItemPrintPreview})
        Me.RibbonBarPrint.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarPrint.Name = "RibbonBarPrint"
        Me.RibbonBarPrint.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.RibbonBarPrint.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarPrint.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarPrint.TitleVisible = False
        '
        'ButtonItemPrint
        '
        Me.ButtonItemPrint.Image = My.Resources.Print1
        Me.ButtonItemPrint.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemPrint.Name = "ButtonItemPrint"
        Me.ButtonItemPrint.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemPrint, "ButtonItemPrint")
        '
        'ButtonItemPrintPreview
        '
        Me.ButtonItemPrintPreview.Image = My.Resources.Preview
        Me.ButtonItemPrintPreview.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemPrintPreview.Name = "ButtonItemPrintPreview"
        Me.ButtonItemPrintPreview.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemPrintPreview, "ButtonItemPrintPreview")
        '
        'RibbonBarFile
        '
        Me.RibbonBarFile.AutoOverflowEnabled = True
        Me.RibbonBarFile.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarFile.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarFile.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBarFile, "RibbonBarFile")
        Me.RibbonBarFile.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBarFile.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNew, Me.ItemContainer2})
        Me.RibbonBarFile.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarFile.Name = "RibbonBarFile"
        Me.RibbonBarFile.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.RibbonBarFile.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarFile.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarFile.TitleVisible = False
        '
        'ButtonItemNew
        '
        Me.ButtonItemNew.Image = My.Resources._New
        Me.ButtonItemNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNew.Name = "ButtonItemNew"
        Me.ButtonItemNew.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemNew, "ButtonItemNew")
        '
        'ItemContainer2
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.BackgroundStyle.PaddingBottom = 2
        Me.ItemContainer2.BackgroundStyle.PaddingLeft = 2
        Me.ItemContainer2.BackgroundStyle.PaddingRight = 2
        Me.ItemContainer2.BackgroundStyle.PaddingTop = 2
        Me.ItemContainer2.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemOpen, Me.ButtonItemSave, Me.ButtonItemSaveAs})
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemOpen
        '
        Me.ButtonItemOpen.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemOpen.Image = My.Resources.Open16
        Me.ButtonItemOpen.Name = "ButtonItemOpen"
        Me.ButtonItemOpen.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemOpen, "ButtonItemOpen")
        '
        'ButtonItemSave
        '
        Me.ButtonItemSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemSave.Image = My.Resources.Save161
        Me.ButtonItemSave.Name = "ButtonItemSave"
        Me.ButtonItemSave.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemSave, "ButtonItemSave")
        '
        'ButtonItemSaveAs
        '
        Me.ButtonItemSaveAs.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemSaveAs.Image = My.Resources.Save_As16
        Me.ButtonItemSaveAs.Name = "ButtonItemSaveAs"
        resources.ApplyResources(Me.ButtonItemSaveAs, "ButtonItemSaveAs")
        '
        'PanelExGridBase
        '
        Me.PanelExGridBase.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExGridBase.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelExGridBase.Controls.Add(Me.DataGridView1)
        resources.ApplyResources(Me.PanelExGridBase, "PanelExGridBase")
        Me.PanelExGridBase.Name = "PanelExGridBase"
        Me.PanelExGridBase.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExGridBase.Style.BackColor1.ColorSchemePart = CType(51, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExGridBase.Style.BackColor2.ColorSchemePart = CType(52, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExGridBase.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExGridBase.Style.BorderColor.ColorSchemePart = CType(53, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExGridBase.Style.ForeColor.ColorSchemePart = CType(54, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExGridBase.Style.GradientAngle = 90
        '
        'PanelExBottom
        '
        Me.PanelExBottom.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExBottom.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelExBottom.Controls.Add(Me.ButtonDone)
        resources.ApplyResources(Me.PanelExBottom, "PanelExBottom")
        Me.PanelExBottom.Name = "PanelExBottom"
        Me.PanelExBottom.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExBottom.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.PanelExBottom.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.PanelExBottom.Style.BorderColor.ColorSchemePart = CType(53, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExBottom.Style.ForeColor.ColorSchemePart = CType(54, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelExBottom.Style.GradientAngle = 90
        '
        'ContextMenuStripText
        '
        Me.ContextMenuStripText.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.ToolStripSeparator6, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator5})
        Me.ContextMenuStripText.Name = "ContextMenuStripText"
        resources.ApplyResources(Me.ContextMenuStripText, "ContextMenuStripText")
        '
        'UndoToolStripMenuItem
        '
        resources.ApplyResources(Me.UndoToolStripMenuItem, "UndoToolStripMenuItem")
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = My.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        resources.ApplyResources(Me.CutToolStripMenuItem, "CutToolStripMenuItem")
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = My.Resources.Paste16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'Thesaurus1
        '
        Me.Thesaurus1.DialogFormProvider = DefaultDialogFormProvider1
        Me.Thesaurus1.TextBoxBase = Nothing
        Me.Thesaurus1.TextBoxBases = Nothing
        Me.Thesaurus1.ThesaurusControlProvider = DefaultThesaurusControlProvider1
        Me.Thesaurus1.ThirdPartyTextComponent = Nothing
        Me.Thesaurus1.ThirdPartyTextComponents = Nothing
        '
        'RapidSpellDialog1
        '
        Me.RapidSpellDialog1.AllOperationScope = CType(0, Keyoti.RapidSpell.OperationScope)
        Me.RapidSpellDialog1.AllowAnyCase = False
        Me.RapidSpellDialog1.AllowMixedCase = False
        Me.RapidSpellDialog1.AlwaysShowDialog = False
        Me.RapidSpellDialog1.BackColor = System.Drawing.Color.Empty
        Me.RapidSpellDialog1.CheckCompoundWords = False
        Me.RapidSpellDialog1.CheckDisabledTextBoxes = False
        Me.RapidSpellDialog1.CheckFromStartOfTextOnMultiples = True
        Me.RapidSpellDialog1.CheckReadOnlyTextBoxes = False
        Me.RapidSpellDialog1.ConsiderationRange = 500
        Me.RapidSpellDialog1.ControlBox = True
        Me.RapidSpellDialog1.DictFilePath = Nothing
        Me.RapidSpellDialog1.FindCapitalizedSuggestions = False
        Me.RapidSpellDialog1.ForeColor = System.Drawing.Color.Empty
        Me.RapidSpellDialog1.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.RapidSpellDialog1.GUILanguage = CType(0, Keyoti.RapidSpell.LanguageType)
        Me.RapidSpellDialog1.Icon = Nothing
        Me.RapidSpellDialog1.IgnoreCapitalizedWords = False
        Me.RapidSpellDialog1.IgnoreIncorrectSentenceCapitalization = False
        Me.RapidSpellDialog1.IgnoreInEnglishLowerCaseI = False
        Me.RapidSpellDialog1.IgnoreURLsAndEmailAddresses = True
        Me.RapidSpellDialog1.IgnoreWordsWithDigits = True
        Me.RapidSpellDialog1.IgnoreXML = False
        Me.RapidSpellDialog1.IncludeUserDictionaryInSuggestions = False
        Me.RapidSpellDialog1.LanguageParser = CType(0, Keyoti.RapidSpell.LanguageType)
        Me.RapidSpellDialog1.Location = New System.Drawing.Point(17, 62)
        Me.RapidSpellDialog1.LookIntoHyphenatedText = True
        Me.RapidSpellDialog1.MdiParent = Nothing
        Me.RapidSpellDialog1.MinimizeBox = True
        Me.RapidSpellDialog1.Modal = False
        Me.RapidSpellDialog1.ModalAutoDispose = True
        Me.RapidSpellDialog1.ModalOwner = Nothing
        Me.RapidSpellDialog1.NumberSuggestionList = False
        Me.RapidSpellDialog1.OptionsEnabled = True
        Me.RapidSpellDialog1.OptionsFileName = "RapidSpell_UserSettings.xml"
        Me.RapidSpellDialog1.OptionsStorageLocation = CType(0, Keyoti.RapidSpell.Options.UserOptions.StorageType)
        Me.RapidSpellDialog1.QueryTextBoxMultiline = True
        Me.RapidSpellDialog1.SeparateHyphenWords = False
        Me.RapidSpellDialog1.ShowContextSentence = True
        Me.RapidSpellDialog1.ShowFinishedBoxAtEnd = True
        Me.RapidSpellDialog1.ShowInTaskbar = False
        Me.RapidSpellDialog1.ShowOptionForCheckAsYouType = True
        Me.RapidSpellDialog1.ShowOptionsButton = True
        Me.RapidSpellDialog1.ShowUndoButton = True
        Me.RapidSpellDialog1.SizeGripStyle = System.Windows.Forms.SizeGripStyle.[Auto]
        Me.RapidSpellDialog1.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.RapidSpellDialog1.SuggestionsMethod = CType(1, Keyoti.RapidSpell.SuggestionsMethodType)
        Me.RapidSpellDialog1.SuggestSplitWords = True
        Me.RapidSpellDialog1.TextBoxBaseToCheck = Nothing
        Me.RapidSpellDialog1.Texts.AddButtonText = "A&dd"
        Me.RapidSpellDialog1.Texts.CancelButtonText = "Canc&el"
        Me.RapidSpellDialog1.Texts.ChangeAllButtonText = "Chan&ge All"
        Me.RapidSpellDialog1.Texts.ChangeButtonText = "&Change"
        Me.RapidSpellDialog1.Texts.CheckCompletePopUpText = "The spelling check is complete."
        Me.RapidSpellDialog1.Texts.CheckCompletePopUpTitle = "Spelling"
        Me.RapidSpellDialog1.Texts.CheckingSpellingText = "Checking Document..."
        Me.RapidSpellDialog1.Texts.DialogTitleText = "Spelling"
        Me.RapidSpellDialog1.Texts.FindingSuggestionsLabelText = "Finding Suggestions..."
        Me.RapidSpellDialog1.Texts.FindSuggestionsLabelText = "Find Suggestions?"
        Me.RapidSpellDialog1.Texts.FinishedCheckingSelectionPopUpText = "Finished checking selection, would you like to check the rest of the text?"
        Me.RapidSpellDialog1.Texts.FinishedCheckingSelectionPopUpTitle = "Finished Checking Selection"
        Me.RapidSpellDialog1.Texts.IgnoreAllButtonText = "Ignore &All"
        Me.RapidSpellDialog1.Texts.IgnoreButtonText = "&Ignore"
        Me.RapidSpellDialog1.Texts.InDictionaryLabelText = "In Dictionary:"
        Me.RapidSpellDialog1.Texts.LoadingDictionaryText = "Loading Dictionary..."
        Me.RapidSpellDialog1.Texts.NoSuggestionsText = "No Suggestions."
        Me.RapidSpellDialog1.Texts.NotInDictionaryLabelText = "Not In Dictionary:"
        Me.RapidSpellDialog1.Texts.OptionsButtonText = "Options..."
        Me.RapidSpellDialog1.Texts.OptionsFormAdvancedSettingsText = "Advanced Settings"
        Me.RapidSpellDialog1.Texts.OptionsFormAlwaysSuggestCorrectionsText = "Always suggest corrections"
        Me.RapidSpellDialog1.Texts.OptionsFormBasicSettingsText = "Basic Settings"
        Me.RapidSpellDialog1.Texts.OptionsFormCancelText = "Cancel"
        Me.RapidSpellDialog1.Texts.OptionsFormCheckAsYouTypeText = "Check spelling as you type"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreImproperCaseText = "Ignore improper case (eg. ""australia"", ""tABle"")"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreInternetAddressesText = "Ignore internet addresses and emails"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreWordsInUppercaseText = "Ignore words in UPPERCASE"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreWordsWithNumbersText = "Ignore words with numbers"
        Me.RapidSpellDialog1.Texts.OptionsFormOKText = "OK"
        Me.RapidSpellDialog1.Texts.OptionsFormRecheckTextText = "Recheck Text"
        Me.RapidSpellDialog1.Texts.OptionsFormSuggestFromMainDictionaryOnlyText = "Suggest from main dictionary only"
        Me.RapidSpellDialog1.Texts.OptionsFormTitleText = "Spelling"
        Me.RapidSpellDialog1.Texts.OptionsFormUserDictionaryEditText = "User Dictionary..."
        Me.RapidSpellDialog1.Texts.RemoveDuplicateWordText = "Remove duplicate word"
        Me.RapidSpellDialog1.Texts.ResumeButtonText = "&Resume"
        Me.RapidSpellDialog1.Texts.SuggestionsLabelText = "Suggestions:"
        Me.RapidSpellDialog1.Texts.UndoButtonText = "Undo"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormAddText = "Add"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormCancelText = "Cancel"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormContentsText = "User Dictionary Contents"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormDeleteText = "Delete"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormDictionaryLabelText = "Dictionary:"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormOKText = "OK"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormTitleText = "User Dictionary"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormWordLabelText = "Word:"
        Me.RapidSpellDialog1.ThirdPartyTextComponentToCheck = Nothing
        Me.RapidSpellDialog1.TopLevel = True
        Me.RapidSpellDialog1.TopMost = False
        Me.RapidSpellDialog1.UserDictionaryFile = "UserDictionary.txt"
        Me.RapidSpellDialog1.V2Parser = True
        Me.RapidSpellDialog1.WarnDuplicates = True
        '
        'FormEditCustomText
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelExGridBase)
        Me.Controls.Add(Me.PanelExBottom)
        Me.Controls.Add(Me.PanelExToolbar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEditCustomText"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelExToolbar.ResumeLayout(False)
        Me.PanelExGridBase.ResumeLayout(False)
        Me.PanelExBottom.ResumeLayout(False)
        Me.ContextMenuStripText.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonDone As System.Windows.Forms.Button
    Friend WithEvents DataGridViewSpellingManager1 As Keyoti.RapidSpell.Grid.DataGridView_AYT_Manager
    Friend WithEvents RapidSpellAsYouType1 As Keyoti.RapidSpell.RapidSpellAsYouType
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents DataGridView1 As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents PanelExToolbar As DevComponents.DotNetBar.PanelEx
    Friend WithEvents RibbonBarFile As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBarInsert As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RibbonBarSpelling As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RibbonBarEdit As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemCut As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemPaste As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemInsertRowAbove As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDeleteRows As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemImport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemThesaurus As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSpelling As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBarPrint As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemPrint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemPrintPreview As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemSaveAs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PanelExGridBase As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelExBottom As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ContextMenuStripText As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Thesaurus1 As Keyoti.Thesaurus.Windows.Thesaurus
    Friend WithEvents RapidSpellDialog1 As Keyoti.RapidSpell.RapidSpellDialog
    Friend WithEvents ColumnItems As Keyoti.RapidSpell.Grid.AYTDataGridViewTextBoxColumn
End Class
