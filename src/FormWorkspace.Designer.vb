<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWorkspace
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
        Me.components = New System.ComponentModel.Container()
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenRecentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoRecentDocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuickDocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoQuickDocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsQuickDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PageSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OneColumnSectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwoColumnSectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoColumnSectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExerciseSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DesignElementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextBlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TitleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalSpaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FractionLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.DesignGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoDesignGroupsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDesignGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExerciseSetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateAllSetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShuffleSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShuffleAllSetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnswerKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnswerBanksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowAnswerBanksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideAnswerBanksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnswerLinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowAnswerLinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideAnswerLinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HeaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FooterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.FontsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FontColorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KeyColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.NumberingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingNoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingExerciseSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingExerciseSetLetterOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingStylePeriodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingStyleParenthesisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberingStyleCircleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom50ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom70ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom100ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom150ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom200ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FitWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FitPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.FirstPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreviousPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NextPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LastPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.WebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TutorialsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuyNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControlDocuments = New DevComponents.DotNetBar.TabControl()
        Me.UStartPageMain = New ZallaLor.MathResourceStudio5.UStartPage()
        Me.ImageListPictureEditor = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerSaveReminder = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonItemDesignGallery = New DevComponents.DotNetBar.ButtonItem()
        Me.MenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.InsertToolStripMenuItem, Me.ExerciseSetsToolStripMenuItem, Me.FormatToolStripMenuItem, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(780, 24)
        Me.MenuStripMain.TabIndex = 0
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Text = "New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Text = "Open..."
        '
        'NoRecentDocumentsToolStripMenuItem
        '
        Me.NoRecentDocumentsToolStripMenuItem.Enabled = False
        Me.NoRecentDocumentsToolStripMenuItem.Name = "NoRecentDocumentsToolStripMenuItem"
        Me.NoRecentDocumentsToolStripMenuItem.Text = "(No recent documents)"
        '
        'OpenRecentToolStripMenuItem
        '
        Me.OpenRecentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoRecentDocumentsToolStripMenuItem})
        Me.OpenRecentToolStripMenuItem.Name = "OpenRecentToolStripMenuItem"
        Me.OpenRecentToolStripMenuItem.Text = "Open Recent"
        '
        'NoQuickDocumentsToolStripMenuItem
        '
        Me.NoQuickDocumentsToolStripMenuItem.Enabled = False
        Me.NoQuickDocumentsToolStripMenuItem.Name = "NoQuickDocumentsToolStripMenuItem"
        Me.NoQuickDocumentsToolStripMenuItem.Text = "(No quick documents)"
        '
        'QuickDocumentsToolStripMenuItem
        '
        Me.QuickDocumentsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoQuickDocumentsToolStripMenuItem})
        Me.QuickDocumentsToolStripMenuItem.Name = "QuickDocumentsToolStripMenuItem"
        Me.QuickDocumentsToolStripMenuItem.Text = "Quick Documents"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+S"
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Text = "Save As..."
        '
        'SaveAsQuickDocumentToolStripMenuItem
        '
        Me.SaveAsQuickDocumentToolStripMenuItem.Name = "SaveAsQuickDocumentToolStripMenuItem"
        Me.SaveAsQuickDocumentToolStripMenuItem.Text = "Save as Quick Document..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'PageSetupToolStripMenuItem
        '
        Me.PageSetupToolStripMenuItem.Name = "PageSetupToolStripMenuItem"
        Me.PageSetupToolStripMenuItem.Text = "Page Setup..."
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+P"
        Me.PrintToolStripMenuItem.Text = "Print..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Text = "Options..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.OpenRecentToolStripMenuItem, Me.QuickDocumentsToolStripMenuItem, Me.ToolStripSeparator1, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SaveAsQuickDocumentToolStripMenuItem, Me.ToolStripSeparator2, Me.PageSetupToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator3, Me.CloseToolStripMenuItem, Me.ToolStripSeparator4, Me.OptionsToolStripMenuItem, Me.ToolStripSeparator5, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Z"
        Me.UndoToolStripMenuItem.Text = "Undo"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Y"
        Me.RedoToolStripMenuItem.Text = "Redo"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+X"
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+C"
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteAfterToolStripMenuItem
        '
        Me.PasteAfterToolStripMenuItem.Name = "PasteAfterToolStripMenuItem"
        Me.PasteAfterToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+V"
        Me.PasteAfterToolStripMenuItem.Text = "Paste After"
        '
        'PasteBeforeToolStripMenuItem
        '
        Me.PasteBeforeToolStripMenuItem.Name = "PasteBeforeToolStripMenuItem"
        Me.PasteBeforeToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Shift+V"
        Me.PasteBeforeToolStripMenuItem.Text = "Paste Before"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'MoveUpToolStripMenuItem
        '
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        Me.MoveUpToolStripMenuItem.Text = "Move Up"
        '
        'MoveDownToolStripMenuItem
        '
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        Me.MoveDownToolStripMenuItem.Text = "Move Down"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripSeparator6, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteAfterToolStripMenuItem, Me.PasteBeforeToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator7, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'OneColumnSectionToolStripMenuItem
        '
        Me.OneColumnSectionToolStripMenuItem.Name = "OneColumnSectionToolStripMenuItem"
        Me.OneColumnSectionToolStripMenuItem.Text = "One Column"
        '
        'TwoColumnSectionToolStripMenuItem
        '
        Me.TwoColumnSectionToolStripMenuItem.Name = "TwoColumnSectionToolStripMenuItem"
        Me.TwoColumnSectionToolStripMenuItem.Text = "Two Columns"
        '
        'AutoColumnSectionToolStripMenuItem
        '
        Me.AutoColumnSectionToolStripMenuItem.Name = "AutoColumnSectionToolStripMenuItem"
        Me.AutoColumnSectionToolStripMenuItem.Text = "Two Columns, Auto-Flow"
        '
        'SectionToolStripMenuItem
        '
        Me.SectionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OneColumnSectionToolStripMenuItem, Me.TwoColumnSectionToolStripMenuItem, Me.AutoColumnSectionToolStripMenuItem})
        Me.SectionToolStripMenuItem.Name = "SectionToolStripMenuItem"
        Me.SectionToolStripMenuItem.Text = "Section"
        '
        'ExerciseSetToolStripMenuItem
        '
        Me.ExerciseSetToolStripMenuItem.Name = "ExerciseSetToolStripMenuItem"
        Me.ExerciseSetToolStripMenuItem.Text = "Exercise Set"
        '
        'HorizontalLineToolStripMenuItem
        '
        Me.HorizontalLineToolStripMenuItem.Name = "HorizontalLineToolStripMenuItem"
        Me.HorizontalLineToolStripMenuItem.Text = "Horizontal Line"
        '
        'TextBlockToolStripMenuItem
        '
        Me.TextBlockToolStripMenuItem.Name = "TextBlockToolStripMenuItem"
        Me.TextBlockToolStripMenuItem.Text = "Text Block"
        '
        'TitleToolStripMenuItem
        '
        Me.TitleToolStripMenuItem.Name = "TitleToolStripMenuItem"
        Me.TitleToolStripMenuItem.Text = "Title"
        '
        'VerticalSpaceToolStripMenuItem
        '
        Me.VerticalSpaceToolStripMenuItem.Name = "VerticalSpaceToolStripMenuItem"
        Me.VerticalSpaceToolStripMenuItem.Text = "Vertical Space"
        '
        'NumberLineToolStripMenuItem
        '
        Me.NumberLineToolStripMenuItem.Name = "NumberLineToolStripMenuItem"
        Me.NumberLineToolStripMenuItem.Text = "Number Line"
        '
        'FractionLineToolStripMenuItem
        '
        Me.FractionLineToolStripMenuItem.Name = "FractionLineToolStripMenuItem"
        Me.FractionLineToolStripMenuItem.Text = "Fraction Line"
        '
        'DesignElementToolStripMenuItem
        '
        Me.DesignElementToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HorizontalLineToolStripMenuItem, Me.TextBlockToolStripMenuItem, Me.TitleToolStripMenuItem, Me.VerticalSpaceToolStripMenuItem, Me.NumberLineToolStripMenuItem, Me.FractionLineToolStripMenuItem})
        Me.DesignElementToolStripMenuItem.Name = "DesignElementToolStripMenuItem"
        Me.DesignElementToolStripMenuItem.Text = "Design Element"
        '
        'CustomTextToolStripMenuItem
        '
        Me.CustomTextToolStripMenuItem.Name = "CustomTextToolStripMenuItem"
        Me.CustomTextToolStripMenuItem.Text = "Custom Text"
        '
        'PictureToolStripMenuItem
        '
        Me.PictureToolStripMenuItem.Name = "PictureToolStripMenuItem"
        Me.PictureToolStripMenuItem.Text = "Picture..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        '
        'NoDesignGroupsToolStripMenuItem
        '
        Me.NoDesignGroupsToolStripMenuItem.Enabled = False
        Me.NoDesignGroupsToolStripMenuItem.Name = "NoDesignGroupsToolStripMenuItem"
        Me.NoDesignGroupsToolStripMenuItem.Text = "(No design groups)"
        '
        'DesignGroupToolStripMenuItem
        '
        Me.DesignGroupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoDesignGroupsToolStripMenuItem})
        Me.DesignGroupToolStripMenuItem.Name = "DesignGroupToolStripMenuItem"
        Me.DesignGroupToolStripMenuItem.Text = "Design Group"
        '
        'SaveDesignGroupToolStripMenuItem
        '
        Me.SaveDesignGroupToolStripMenuItem.Name = "SaveDesignGroupToolStripMenuItem"
        Me.SaveDesignGroupToolStripMenuItem.Text = "Save Design Group..."
        '
        'InsertToolStripMenuItem
        '
        Me.InsertToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SectionToolStripMenuItem, Me.ExerciseSetToolStripMenuItem, Me.DesignElementToolStripMenuItem, Me.CustomTextToolStripMenuItem, Me.PictureToolStripMenuItem, Me.ToolStripSeparator8, Me.DesignGroupToolStripMenuItem, Me.SaveDesignGroupToolStripMenuItem})
        Me.InsertToolStripMenuItem.Name = "InsertToolStripMenuItem"
        Me.InsertToolStripMenuItem.Text = "&Insert"
        '
        'GenerateSetToolStripMenuItem
        '
        Me.GenerateSetToolStripMenuItem.Name = "GenerateSetToolStripMenuItem"
        Me.GenerateSetToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+G"
        Me.GenerateSetToolStripMenuItem.Text = "Generate Active Set"
        '
        'GenerateAllSetsToolStripMenuItem
        '
        Me.GenerateAllSetsToolStripMenuItem.Name = "GenerateAllSetsToolStripMenuItem"
        Me.GenerateAllSetsToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Shift+G"
        Me.GenerateAllSetsToolStripMenuItem.Text = "Generate All Sets"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        '
        'ShuffleSetToolStripMenuItem
        '
        Me.ShuffleSetToolStripMenuItem.Name = "ShuffleSetToolStripMenuItem"
        Me.ShuffleSetToolStripMenuItem.Text = "Shuffle Active Set"
        '
        'ShuffleAllSetsToolStripMenuItem
        '
        Me.ShuffleAllSetsToolStripMenuItem.Name = "ShuffleAllSetsToolStripMenuItem"
        Me.ShuffleAllSetsToolStripMenuItem.Text = "Shuffle All Sets"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        '
        'AnswerKeyToolStripMenuItem
        '
        Me.AnswerKeyToolStripMenuItem.Name = "AnswerKeyToolStripMenuItem"
        Me.AnswerKeyToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+A"
        Me.AnswerKeyToolStripMenuItem.Text = "Answer Key"
        '
        'ShowAnswerBanksToolStripMenuItem
        '
        Me.ShowAnswerBanksToolStripMenuItem.Name = "ShowAnswerBanksToolStripMenuItem"
        Me.ShowAnswerBanksToolStripMenuItem.Text = "Show"
        '
        'HideAnswerBanksToolStripMenuItem
        '
        Me.HideAnswerBanksToolStripMenuItem.Name = "HideAnswerBanksToolStripMenuItem"
        Me.HideAnswerBanksToolStripMenuItem.Text = "Hide"
        '
        'AnswerBanksToolStripMenuItem
        '
        Me.AnswerBanksToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowAnswerBanksToolStripMenuItem, Me.HideAnswerBanksToolStripMenuItem})
        Me.AnswerBanksToolStripMenuItem.Name = "AnswerBanksToolStripMenuItem"
        Me.AnswerBanksToolStripMenuItem.Text = "Answer Banks"
        '
        'ShowAnswerLinesToolStripMenuItem
        '
        Me.ShowAnswerLinesToolStripMenuItem.Name = "ShowAnswerLinesToolStripMenuItem"
        Me.ShowAnswerLinesToolStripMenuItem.Text = "Show"
        '
        'HideAnswerLinesToolStripMenuItem
        '
        Me.HideAnswerLinesToolStripMenuItem.Name = "HideAnswerLinesToolStripMenuItem"
        Me.HideAnswerLinesToolStripMenuItem.Text = "Hide"
        '
        'AnswerLinesToolStripMenuItem
        '
        Me.AnswerLinesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowAnswerLinesToolStripMenuItem, Me.HideAnswerLinesToolStripMenuItem})
        Me.AnswerLinesToolStripMenuItem.Name = "AnswerLinesToolStripMenuItem"
        Me.AnswerLinesToolStripMenuItem.Text = "Answer Lines"
        '
        'ExerciseSetsToolStripMenuItem
        '
        Me.ExerciseSetsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateSetToolStripMenuItem, Me.GenerateAllSetsToolStripMenuItem, Me.ToolStripSeparator9, Me.ShuffleSetToolStripMenuItem, Me.ShuffleAllSetsToolStripMenuItem, Me.ToolStripSeparator10, Me.AnswerKeyToolStripMenuItem, Me.AnswerBanksToolStripMenuItem, Me.AnswerLinesToolStripMenuItem})
        Me.ExerciseSetsToolStripMenuItem.Name = "ExerciseSetsToolStripMenuItem"
        Me.ExerciseSetsToolStripMenuItem.Text = "E&xercise Sets"
        '
        'HeaderToolStripMenuItem
        '
        Me.HeaderToolStripMenuItem.Name = "HeaderToolStripMenuItem"
        Me.HeaderToolStripMenuItem.Text = "Header..."
        '
        'FooterToolStripMenuItem
        '
        Me.FooterToolStripMenuItem.Name = "FooterToolStripMenuItem"
        Me.FooterToolStripMenuItem.Text = "Footer..."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        '
        'FontsToolStripMenuItem
        '
        Me.FontsToolStripMenuItem.Name = "FontsToolStripMenuItem"
        Me.FontsToolStripMenuItem.Text = "Fonts..."
        '
        'FontColorsToolStripMenuItem
        '
        Me.FontColorsToolStripMenuItem.Name = "FontColorsToolStripMenuItem"
        Me.FontColorsToolStripMenuItem.Text = "Font Colors..."
        '
        'KeyColorToolStripMenuItem
        '
        Me.KeyColorToolStripMenuItem.Name = "KeyColorToolStripMenuItem"
        Me.KeyColorToolStripMenuItem.Text = "Key Color..."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        '
        'NumberingNoneToolStripMenuItem
        '
        Me.NumberingNoneToolStripMenuItem.Name = "NumberingNoneToolStripMenuItem"
        Me.NumberingNoneToolStripMenuItem.Text = "None"
        '
        'NumberingDocumentToolStripMenuItem
        '
        Me.NumberingDocumentToolStripMenuItem.Name = "NumberingDocumentToolStripMenuItem"
        Me.NumberingDocumentToolStripMenuItem.Text = "Document"
        '
        'NumberingExerciseSetToolStripMenuItem
        '
        Me.NumberingExerciseSetToolStripMenuItem.Name = "NumberingExerciseSetToolStripMenuItem"
        Me.NumberingExerciseSetToolStripMenuItem.Text = "Exercise Set"
        '
        'NumberingExerciseSetLetterOnlyToolStripMenuItem
        '
        Me.NumberingExerciseSetLetterOnlyToolStripMenuItem.Name = "NumberingExerciseSetLetterOnlyToolStripMenuItem"
        Me.NumberingExerciseSetLetterOnlyToolStripMenuItem.Text = "Exercise Set, Letter Only"
        '
        'NumberingToolStripMenuItem
        '
        Me.NumberingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberingNoneToolStripMenuItem, Me.NumberingDocumentToolStripMenuItem, Me.NumberingExerciseSetToolStripMenuItem, Me.NumberingExerciseSetLetterOnlyToolStripMenuItem})
        Me.NumberingToolStripMenuItem.Name = "NumberingToolStripMenuItem"
        Me.NumberingToolStripMenuItem.Text = "Numbering"
        '
        'NumberingStylePeriodToolStripMenuItem
        '
        Me.NumberingStylePeriodToolStripMenuItem.Name = "NumberingStylePeriodToolStripMenuItem"
        Me.NumberingStylePeriodToolStripMenuItem.Text = "Period"
        '
        'NumberingStyleParenthesisToolStripMenuItem
        '
        Me.NumberingStyleParenthesisToolStripMenuItem.Name = "NumberingStyleParenthesisToolStripMenuItem"
        Me.NumberingStyleParenthesisToolStripMenuItem.Text = "Parenthesis"
        '
        'NumberingStyleCircleToolStripMenuItem
        '
        Me.NumberingStyleCircleToolStripMenuItem.Name = "NumberingStyleCircleToolStripMenuItem"
        Me.NumberingStyleCircleToolStripMenuItem.Text = "Circle"
        '
        'NumberingStyleToolStripMenuItem
        '
        Me.NumberingStyleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberingStylePeriodToolStripMenuItem, Me.NumberingStyleParenthesisToolStripMenuItem, Me.NumberingStyleCircleToolStripMenuItem})
        Me.NumberingStyleToolStripMenuItem.Name = "NumberingStyleToolStripMenuItem"
        Me.NumberingStyleToolStripMenuItem.Text = "Numbering Style"
        '
        'FormatToolStripMenuItem
        '
        Me.FormatToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HeaderToolStripMenuItem, Me.FooterToolStripMenuItem, Me.ToolStripSeparator11, Me.FontsToolStripMenuItem, Me.FontColorsToolStripMenuItem, Me.KeyColorToolStripMenuItem, Me.ToolStripSeparator12, Me.NumberingToolStripMenuItem, Me.NumberingStyleToolStripMenuItem})
        Me.FormatToolStripMenuItem.Name = "FormatToolStripMenuItem"
        Me.FormatToolStripMenuItem.Text = "F&ormat"
        '
        'Zoom50ToolStripMenuItem
        '
        Me.Zoom50ToolStripMenuItem.Name = "Zoom50ToolStripMenuItem"
        Me.Zoom50ToolStripMenuItem.Text = "50%"
        '
        'Zoom70ToolStripMenuItem
        '
        Me.Zoom70ToolStripMenuItem.Name = "Zoom70ToolStripMenuItem"
        Me.Zoom70ToolStripMenuItem.Text = "70%"
        '
        'Zoom100ToolStripMenuItem
        '
        Me.Zoom100ToolStripMenuItem.Name = "Zoom100ToolStripMenuItem"
        Me.Zoom100ToolStripMenuItem.Text = "100%"
        '
        'Zoom150ToolStripMenuItem
        '
        Me.Zoom150ToolStripMenuItem.Name = "Zoom150ToolStripMenuItem"
        Me.Zoom150ToolStripMenuItem.Text = "150%"
        '
        'Zoom200ToolStripMenuItem
        '
        Me.Zoom200ToolStripMenuItem.Name = "Zoom200ToolStripMenuItem"
        Me.Zoom200ToolStripMenuItem.Text = "200%"
        '
        'ZoomToolStripMenuItem
        '
        Me.ZoomToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Zoom50ToolStripMenuItem, Me.Zoom70ToolStripMenuItem, Me.Zoom100ToolStripMenuItem, Me.Zoom150ToolStripMenuItem, Me.Zoom200ToolStripMenuItem})
        Me.ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem"
        Me.ZoomToolStripMenuItem.Text = "Zoom"
        '
        'FitWidthToolStripMenuItem
        '
        Me.FitWidthToolStripMenuItem.Name = "FitWidthToolStripMenuItem"
        Me.FitWidthToolStripMenuItem.Text = "Fit Width"
        '
        'FitPageToolStripMenuItem
        '
        Me.FitPageToolStripMenuItem.Name = "FitPageToolStripMenuItem"
        Me.FitPageToolStripMenuItem.Text = "Fit Page"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        '
        'FirstPageToolStripMenuItem
        '
        Me.FirstPageToolStripMenuItem.Name = "FirstPageToolStripMenuItem"
        Me.FirstPageToolStripMenuItem.Text = "First Page"
        '
        'PreviousPageToolStripMenuItem
        '
        Me.PreviousPageToolStripMenuItem.Name = "PreviousPageToolStripMenuItem"
        Me.PreviousPageToolStripMenuItem.Text = "Previous Page"
        '
        'NextPageToolStripMenuItem
        '
        Me.NextPageToolStripMenuItem.Name = "NextPageToolStripMenuItem"
        Me.NextPageToolStripMenuItem.Text = "Next Page"
        '
        'LastPageToolStripMenuItem
        '
        Me.LastPageToolStripMenuItem.Name = "LastPageToolStripMenuItem"
        Me.LastPageToolStripMenuItem.Text = "Last Page"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomToolStripMenuItem, Me.FitWidthToolStripMenuItem, Me.FitPageToolStripMenuItem, Me.ToolStripSeparator13, Me.FirstPageToolStripMenuItem, Me.PreviousPageToolStripMenuItem, Me.NextPageToolStripMenuItem, Me.LastPageToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'HelpContentsToolStripMenuItem
        '
        Me.HelpContentsToolStripMenuItem.Name = "HelpContentsToolStripMenuItem"
        Me.HelpContentsToolStripMenuItem.ShortcutKeyDisplayString = "F1"
        Me.HelpContentsToolStripMenuItem.Text = "Help"
        '
        'StartPageToolStripMenuItem
        '
        Me.StartPageToolStripMenuItem.Name = "StartPageToolStripMenuItem"
        Me.StartPageToolStripMenuItem.Text = "Start Page"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        '
        'WebsiteToolStripMenuItem
        '
        Me.WebsiteToolStripMenuItem.Name = "WebsiteToolStripMenuItem"
        Me.WebsiteToolStripMenuItem.Text = "Website"
        '
        'SupportToolStripMenuItem
        '
        Me.SupportToolStripMenuItem.Name = "SupportToolStripMenuItem"
        Me.SupportToolStripMenuItem.Text = "Support"
        '
        'TutorialsToolStripMenuItem
        '
        Me.TutorialsToolStripMenuItem.Name = "TutorialsToolStripMenuItem"
        Me.TutorialsToolStripMenuItem.Text = "Online Tutorials"
        '
        'BuyNowToolStripMenuItem
        '
        Me.BuyNowToolStripMenuItem.Name = "BuyNowToolStripMenuItem"
        Me.BuyNowToolStripMenuItem.Text = "Buy Now"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check for Updates..."
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'TestingToolStripMenuItem
        '
        Me.TestingToolStripMenuItem.Name = "TestingToolStripMenuItem"
        Me.TestingToolStripMenuItem.Text = "Testing..."
        Me.TestingToolStripMenuItem.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpContentsToolStripMenuItem, Me.StartPageToolStripMenuItem, Me.ToolStripSeparator14, Me.WebsiteToolStripMenuItem, Me.SupportToolStripMenuItem, Me.TutorialsToolStripMenuItem, Me.BuyNowToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem, Me.ToolStripSeparator15, Me.AboutToolStripMenuItem, Me.TestingToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'TabControlDocuments
        '
        Me.TabControlDocuments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlDocuments.Location = New System.Drawing.Point(0, 24)
        Me.TabControlDocuments.Name = "TabControlDocuments"
        Me.TabControlDocuments.Size = New System.Drawing.Size(780, 556)
        Me.TabControlDocuments.TabIndex = 1
        Me.TabControlDocuments.Visible = False
        '
        'UStartPageMain
        '
        Me.UStartPageMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UStartPageMain.Location = New System.Drawing.Point(0, 24)
        Me.UStartPageMain.Name = "UStartPageMain"
        Me.UStartPageMain.Size = New System.Drawing.Size(780, 556)
        Me.UStartPageMain.TabIndex = 2
        '
        'ImageListPictureEditor
        '
        Me.ImageListPictureEditor.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListPictureEditor.ImageSize = New System.Drawing.Size(64, 64)
        Me.ImageListPictureEditor.TransparentColor = System.Drawing.Color.Transparent
        '
        'TimerSaveReminder
        '
        '
        'FormWorkspace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 580)
        Me.Controls.Add(Me.UStartPageMain)
        Me.Controls.Add(Me.TabControlDocuments)
        Me.Controls.Add(Me.MenuStripMain)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "FormWorkspace"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenRecentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoRecentDocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuickDocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoQuickDocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsQuickDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PageSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteAfterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MoveUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OneColumnSectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwoColumnSectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoColumnSectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExerciseSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DesignElementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorizontalLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TitleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalSpaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FractionLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomTextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DesignGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoDesignGroupsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveDesignGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExerciseSetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateAllSetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShuffleSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShuffleAllSetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnswerKeyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnswerBanksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAnswerBanksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideAnswerBanksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnswerLinesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAnswerLinesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideAnswerLinesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FooterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FontsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontColorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KeyColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NumberingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingNoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingExerciseSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingExerciseSetLetterOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingStyleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingStylePeriodToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingStyleParenthesisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingStyleCircleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom50ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom70ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom100ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom150ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom200ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FitWidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FitPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FirstPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreviousPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NextPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LastPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WebsiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TutorialsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuyNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControlDocuments As DevComponents.DotNetBar.TabControl
    Friend WithEvents UStartPageMain As ZallaLor.MathResourceStudio5.UStartPage
    Friend WithEvents ImageListPictureEditor As System.Windows.Forms.ImageList
    Friend WithEvents TimerSaveReminder As System.Windows.Forms.Timer
    Friend WithEvents ButtonItemDesignGallery As DevComponents.DotNetBar.ButtonItem
End Class
