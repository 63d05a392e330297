<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFontFormat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFontFormat))
        Me.GroupBoxApply = New System.Windows.Forms.GroupBox()
        Me.CheckBoxQuotes = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNumbering = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAll = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTextBlocks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTitles = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAnswerBanks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxInstructions = New System.Windows.Forms.CheckBox()
        Me.CheckBoxExercises = New System.Windows.Forms.CheckBox()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.LabelInfo = New System.Windows.Forms.Label()
        Me.GroupBoxFont = New System.Windows.Forms.GroupBox()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.LabelSampleText = New DevComponents.DotNetBar.LabelX()
        Me.ComboBoxExStyles = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ComboBoxExSizes = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ComboBoxExFont = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBoxApply.SuspendLayout()
        Me.GroupBoxFont.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxApply
        '
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxQuotes)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxNumbering)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxAll)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxTextBlocks)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxTitles)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxAnswerBanks)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxInstructions)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxExercises)
        resources.ApplyResources(Me.GroupBoxApply, "GroupBoxApply")
        Me.GroupBoxApply.Name = "GroupBoxApply"
        Me.GroupBoxApply.TabStop = False
        '
        'CheckBoxQuotes
        '
        resources.ApplyResources(Me.CheckBoxQuotes, "CheckBoxQuotes")
        Me.CheckBoxQuotes.Name = "CheckBoxQuotes"
        Me.CheckBoxQuotes.UseVisualStyleBackColor = True
        '
        'CheckBoxNumbering
        '
        resources.ApplyResources(Me.CheckBoxNumbering, "CheckBoxNumbering")
        Me.CheckBoxNumbering.Name = "CheckBoxNumbering"
        Me.CheckBoxNumbering.UseVisualStyleBackColor = True
        '
        'CheckBoxAll
        '
        resources.ApplyResources(Me.CheckBoxAll, "CheckBoxAll")
        Me.CheckBoxAll.Name = "CheckBoxAll"
        Me.CheckBoxAll.UseVisualStyleBackColor = True
        '
        'CheckBoxTextBlocks
        '
        resources.ApplyResources(Me.CheckBoxTextBlocks, "CheckBoxTextBlocks")
        Me.CheckBoxTextBlocks.Name = "CheckBoxTextBlocks"
        Me.CheckBoxTextBlocks.UseVisualStyleBackColor = True
        '
        'CheckBoxTitles
        '
        resources.ApplyResources(Me.CheckBoxTitles, "CheckBoxTitles")
        Me.CheckBoxTitles.Name = "CheckBoxTitles"
        Me.CheckBoxTitles.UseVisualStyleBackColor = True
        '
        'CheckBoxAnswerBanks
        '
        resources.ApplyResources(Me.CheckBoxAnswerBanks, "CheckBoxAnswerBanks")
        Me.CheckBoxAnswerBanks.Name = "CheckBoxAnswerBanks"
        Me.CheckBoxAnswerBanks.UseVisualStyleBackColor = True
        '
        'CheckBoxInstructions
        '
        resources.ApplyResources(Me.CheckBoxInstructions, "CheckBoxInstructions")
        Me.CheckBoxInstructions.Name = "CheckBoxInstructions"
        Me.CheckBoxInstructions.UseVisualStyleBackColor = True
        '
        'CheckBoxExercises
        '
        resources.ApplyResources(Me.CheckBoxExercises, "CheckBoxExercises")
        Me.CheckBoxExercises.Name = "CheckBoxExercises"
        Me.CheckBoxExercises.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'LabelInfo
        '
        resources.ApplyResources(Me.LabelInfo, "LabelInfo")
        Me.LabelInfo.Name = "LabelInfo"
        '
        'GroupBoxFont
        '
        Me.GroupBoxFont.Controls.Add(Me.PanelEx1)
        Me.GroupBoxFont.Controls.Add(Me.ComboBoxExStyles)
        Me.GroupBoxFont.Controls.Add(Me.ComboBoxExSizes)
        Me.GroupBoxFont.Controls.Add(Me.ComboBoxExFont)
        Me.GroupBoxFont.Controls.Add(Me.Label8)
        Me.GroupBoxFont.Controls.Add(Me.Label3)
        Me.GroupBoxFont.Controls.Add(Me.Label4)
        Me.GroupBoxFont.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.GroupBoxFont, "GroupBoxFont")
        Me.GroupBoxFont.Name = "GroupBoxFont"
        Me.GroupBoxFont.TabStop = False
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.LabelSampleText)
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
        'LabelSampleText
        '
        Me.LabelSampleText.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.LabelSampleText.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.LabelSampleText.BackgroundStyle.Class = ""
        Me.LabelSampleText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelSampleText, "LabelSampleText")
        Me.LabelSampleText.Name = "LabelSampleText"
        Me.LabelSampleText.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.LabelSampleText.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'ComboBoxExStyles
        '
        Me.ComboBoxExStyles.DisplayMember = "Text"
        Me.ComboBoxExStyles.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExStyles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExStyles.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxExStyles, "ComboBoxExStyles")
        Me.ComboBoxExStyles.Name = "ComboBoxExStyles"
        Me.ComboBoxExStyles.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'ComboBoxExSizes
        '
        Me.ComboBoxExSizes.DisplayMember = "Text"
        Me.ComboBoxExSizes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExSizes.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxExSizes, "ComboBoxExSizes")
        Me.ComboBoxExSizes.Name = "ComboBoxExSizes"
        Me.ComboBoxExSizes.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'ComboBoxExFont
        '
        Me.ComboBoxExFont.DisplayMember = "Text"
        Me.ComboBoxExFont.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ComboBoxExFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExFont.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxExFont, "ComboBoxExFont")
        Me.ComboBoxExFont.MaximumSize = New System.Drawing.Size(368, 0)
        Me.ComboBoxExFont.Name = "ComboBoxExFont"
        Me.ComboBoxExFont.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'FormFontFormat
        '
        Me.AcceptButton = Me.ButtonOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.GroupBoxFont)
        Me.Controls.Add(Me.LabelInfo)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.GroupBoxApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFontFormat"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBoxApply.ResumeLayout(False)
        Me.GroupBoxApply.PerformLayout()
        Me.GroupBoxFont.ResumeLayout(False)
        Me.GroupBoxFont.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxApply As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxTextBlocks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTitles As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAnswerBanks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxInstructions As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxExercises As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAll As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNumbering As System.Windows.Forms.CheckBox
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
    Friend WithEvents CheckBoxQuotes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxFont As System.Windows.Forms.GroupBox
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelSampleText As DevComponents.DotNetBar.LabelX
    Friend WithEvents ComboBoxExStyles As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboBoxExSizes As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboBoxExFont As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
