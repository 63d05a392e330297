<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFontColorFormat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFontColorFormat))
        Me.GroupBoxApply = New System.Windows.Forms.GroupBox()
        Me.CheckBoxQuotes = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNumbering = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAll = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTextBlocks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTitles = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAnswerBanks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxInstructions = New System.Windows.Forms.CheckBox()
        Me.CheckBoxExercises = New System.Windows.Forms.CheckBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.LabelInfo = New System.Windows.Forms.Label()
        Me.ColorPickerButton1 = New DevComponents.DotNetBar.ColorPickerButton()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelExBorderColor = New DevComponents.DotNetBar.PanelEx()
        Me.LabelSampleText = New DevComponents.DotNetBar.LabelX()
        Me.GroupBoxApply.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.PanelExBorderColor.SuspendLayout()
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
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'LabelInfo
        '
        resources.ApplyResources(Me.LabelInfo, "LabelInfo")
        Me.LabelInfo.Name = "LabelInfo"
        '
        'ColorPickerButton1
        '
        Me.ColorPickerButton1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ColorPickerButton1.AutoExpandOnClick = True
        Me.ColorPickerButton1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ColorPickerButton1.Image = CType(resources.GetObject("ColorPickerButton1.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ColorPickerButton1, "ColorPickerButton1")
        Me.ColorPickerButton1.Name = "ColorPickerButton1"
        Me.ColorPickerButton1.SelectedColorImageRectangle = New System.Drawing.Rectangle(2, 2, 12, 12)
        Me.ColorPickerButton1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'LabelX2
        '
        resources.ApplyResources(Me.LabelX2, "LabelX2")
        '
        '
        '
        Me.LabelX2.BackgroundStyle.Class = ""
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'LabelX1
        '
        resources.ApplyResources(Me.LabelX1, "LabelX1")
        '
        '
        '
        Me.LabelX1.BackgroundStyle.Class = ""
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.PanelExBorderColor)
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
        'PanelExBorderColor
        '
        Me.PanelExBorderColor.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExBorderColor.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExBorderColor.Controls.Add(Me.LabelSampleText)
        resources.ApplyResources(Me.PanelExBorderColor, "PanelExBorderColor")
        Me.PanelExBorderColor.Name = "PanelExBorderColor"
        Me.PanelExBorderColor.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExBorderColor.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExBorderColor.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExBorderColor.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExBorderColor.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExBorderColor.Style.GradientAngle = 90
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
        Me.LabelSampleText.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelSampleText.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'FormFontColorFormat
        '
        Me.AcceptButton = Me.ButtonOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.ColorPickerButton1)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.LabelInfo)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.GroupBoxApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFontColorFormat"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBoxApply.ResumeLayout(False)
        Me.GroupBoxApply.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelExBorderColor.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBoxApply As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxQuotes As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNumbering As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAll As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTextBlocks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTitles As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAnswerBanks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxInstructions As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxExercises As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
    Friend WithEvents ColorPickerButton1 As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelExBorderColor As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelSampleText As DevComponents.DotNetBar.LabelX
End Class
