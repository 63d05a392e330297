Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTextEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTextEditor))
        Me.PanelButtons = New System.Windows.Forms.Panel
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.PanelExToolbar = New DevComponents.DotNetBar.PanelEx
        Me.RibbonBarSpelling = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemSpelling = New DevComponents.DotNetBar.ButtonItem
        Me.RibbonBarEdit = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemCut = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemCopy = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemPaste = New DevComponents.DotNetBar.ButtonItem
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.SpellingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RapidSpellAsYouType1 = New Keyoti.RapidSpell.RapidSpellAsYouType(Me.components)
        Me.AytTextBox1 = New Keyoti.RapidSpell.AYTTextBox
        Me.PanelButtons.SuspendLayout()
        Me.PanelExToolbar.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelButtons
        '
        Me.PanelButtons.BackColor = System.Drawing.Color.Transparent
        Me.PanelButtons.Controls.Add(Me.ButtonOk)
        Me.PanelButtons.Controls.Add(Me.ButtonCancel)
        resources.ApplyResources(Me.PanelButtons, "PanelButtons")
        Me.PanelButtons.Name = "PanelButtons"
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
        'PanelExToolbar
        '
        Me.PanelExToolbar.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExToolbar.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExToolbar.Controls.Add(Me.RibbonBarSpelling)
        Me.PanelExToolbar.Controls.Add(Me.RibbonBarEdit)
        resources.ApplyResources(Me.PanelExToolbar, "PanelExToolbar")
        Me.PanelExToolbar.Name = "PanelExToolbar"
        Me.PanelExToolbar.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExToolbar.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExToolbar.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExToolbar.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExToolbar.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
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
        Me.RibbonBarSpelling.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSpelling})
        Me.RibbonBarSpelling.ItemSpacing = 4
        Me.RibbonBarSpelling.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarSpelling.Name = "RibbonBarSpelling"
        Me.RibbonBarSpelling.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBarSpelling.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarSpelling.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarSpelling.TitleVisible = False
        '
        'ButtonItemSpelling
        '
        Me.ButtonItemSpelling.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Spell_Check
        Me.ButtonItemSpelling.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSpelling.Name = "ButtonItemSpelling"
        Me.ButtonItemSpelling.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemSpelling, "ButtonItemSpelling")
        '
        'RibbonBarEdit
        '
        Me.RibbonBarEdit.AutoOverflowEnabled = True
        Me.RibbonBarEdit.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBarEdit, "RibbonBarEdit")
        Me.RibbonBarEdit.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBarEdit.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCut, Me.ButtonItemCopy, Me.ButtonItemPaste})
        Me.RibbonBarEdit.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarEdit.Name = "RibbonBarEdit"
        Me.RibbonBarEdit.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBarEdit.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarEdit.TitleVisible = False
        '
        'ButtonItemCut
        '
        Me.ButtonItemCut.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemCut.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Cut
        Me.ButtonItemCut.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCut.Name = "ButtonItemCut"
        Me.ButtonItemCut.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemCut, "ButtonItemCut")
        '
        'ButtonItemCopy
        '
        Me.ButtonItemCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemCopy.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Copy
        Me.ButtonItemCopy.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCopy.Name = "ButtonItemCopy"
        Me.ButtonItemCopy.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemCopy, "ButtonItemCopy")
        '
        'ButtonItemPaste
        '
        Me.ButtonItemPaste.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemPaste.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Paste
        Me.ButtonItemPaste.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemPaste.Name = "ButtonItemPaste"
        Me.ButtonItemPaste.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItemPaste, "ButtonItemPaste")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator2, Me.SelectAllToolStripMenuItem, Me.ToolStripSeparator3, Me.SpellingToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        resources.ApplyResources(Me.UndoToolStripMenuItem, "UndoToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        resources.ApplyResources(Me.CutToolStripMenuItem, "CutToolStripMenuItem")
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Paste16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        resources.ApplyResources(Me.SelectAllToolStripMenuItem, "SelectAllToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'SpellingToolStripMenuItem
        '
        Me.SpellingToolStripMenuItem.Image = Global.ZallaLor.MathResourceStudio5.My.Resources.Resources.Spell_Check16
        Me.SpellingToolStripMenuItem.Name = "SpellingToolStripMenuItem"
        resources.ApplyResources(Me.SpellingToolStripMenuItem, "SpellingToolStripMenuItem")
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
        Me.RapidSpellAsYouType1.FindCapitalizedSuggestions = True
        Me.RapidSpellAsYouType1.GUILanguage = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouType1.IgnoreAllMenuText = "Ignore All"
        Me.RapidSpellAsYouType1.IgnoreCapitalizedWords = False
        Me.RapidSpellAsYouType1.IgnoreIncorrectSentenceCapitalization = False
        Me.RapidSpellAsYouType1.IgnoreInEnglishLowerCaseI = False
        Me.RapidSpellAsYouType1.IgnoreMenuText = "Ignore"
        Me.RapidSpellAsYouType1.IgnoreURLsAndEmailAddresses = True
        Me.RapidSpellAsYouType1.IgnoreWordsWithDigits = True
        Me.RapidSpellAsYouType1.IgnoreXML = False
        Me.RapidSpellAsYouType1.IncludeUserDictionaryInSuggestions = False
        Me.RapidSpellAsYouType1.LanguageParser = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouType1.LookIntoHyphenatedText = True
        Me.RapidSpellAsYouType1.OptionsEnabled = True
        Me.RapidSpellAsYouType1.OptionsFileName = "RapidSpell_UserSettings.xml"
        Me.RapidSpellAsYouType1.OptionsStorageLocation = Keyoti.RapidSpell.Options.UserOptions.StorageType.LocalApplicationData
        Me.RapidSpellAsYouType1.RemoveDuplicateWordText = "Remove duplicate word"
        Me.RapidSpellAsYouType1.SeparateHyphenWords = False
        Me.RapidSpellAsYouType1.ShowAddMenuOption = True
        Me.RapidSpellAsYouType1.ShowCutCopyPasteMenuOnTextBoxBase = True
        Me.RapidSpellAsYouType1.ShowSuggestionsContextMenu = True
        Me.RapidSpellAsYouType1.ShowSuggestionsWhenTextIsSelected = False
        Me.RapidSpellAsYouType1.SuggestionsMethod = Keyoti.RapidSpell.SuggestionsMethodType.Hybrid
        Me.RapidSpellAsYouType1.SuggestSplitWords = True
        Me.RapidSpellAsYouType1.TextBoxBase = Nothing
        Me.RapidSpellAsYouType1.TextComponent = Me.AytTextBox1
        Me.RapidSpellAsYouType1.UnderlineColor = System.Drawing.Color.Red
        Me.RapidSpellAsYouType1.UnderlineStyle = Keyoti.RapidSpell.UnderlineStyle.Squiggle
        Me.RapidSpellAsYouType1.UpdateAllTextBoxes = True
        Me.RapidSpellAsYouType1.UserDictionaryFile = Nothing
        Me.RapidSpellAsYouType1.V2Parser = True
        Me.RapidSpellAsYouType1.WarnDuplicates = True
        '
        'AytTextBox1
        '
        Me.AytTextBox1.ContextMenuDefault = Nothing
        Me.AytTextBox1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.AytTextBox1.GetFocusOnContextMenu = False
        resources.ApplyResources(Me.AytTextBox1, "AytTextBox1")
        Me.AytTextBox1.Name = "AytTextBox1"
        Me.AytTextBox1.ShowCutCopyPasteContextMenu = False
        Me.AytTextBox1.ShowCutCopyPasteContextMenuStrip = True
        Me.AytTextBox1.UnderlineYOffset = 0
        '
        'FormTextEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.AytTextBox1)
        Me.Controls.Add(Me.PanelExToolbar)
        Me.Controls.Add(Me.PanelButtons)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTextEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelExToolbar.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents PanelExToolbar As DevComponents.DotNetBar.PanelEx
    Friend WithEvents RibbonBarSpelling As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemSpelling As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBarEdit As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemCut As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemPaste As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SpellingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RapidSpellAsYouType1 As Keyoti.RapidSpell.RapidSpellAsYouType
    Friend WithEvents AytTextBox1 As Keyoti.RapidSpell.AYTTextBox
End Class
End Namespace
