<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOptions))
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.TabPageDivision = New System.Windows.Forms.TabPage
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxMultiplicationOf = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PictureBoxDivisionEuropean = New System.Windows.Forms.PictureBox
        Me.PictureBoxDivisionStandard = New System.Windows.Forms.PictureBox
        Me.RadioButtonSpanish = New System.Windows.Forms.RadioButton
        Me.RadioButtonStandard = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.RadioButtonSlash = New System.Windows.Forms.RadioButton
        Me.PictureBoxColon = New System.Windows.Forms.PictureBox
        Me.PictureBoxObelus = New System.Windows.Forms.PictureBox
        Me.RadioButtonColon = New System.Windows.Forms.RadioButton
        Me.RadioButtonObelus = New System.Windows.Forms.RadioButton
        Me.TabPageDefaults = New System.Windows.Forms.TabPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.CheckBoxResetExerciseSets = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.CheckBoxResetDocument = New System.Windows.Forms.CheckBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.CheckBoxResetApplication = New System.Windows.Forms.CheckBox
        Me.TabPageBackup = New System.Windows.Forms.TabPage
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.ComboBoxBackupInterval = New System.Windows.Forms.ComboBox
        Me.lblBackupInterval = New System.Windows.Forms.Label
        Me.TabPageSpelling = New System.Windows.Forms.TabPage
        Me.CheckBoxAutoCheck = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboBoxDictionaries = New System.Windows.Forms.ComboBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.TabDigitGrouping = New System.Windows.Forms.TabPage
        Me.Label4 = New System.Windows.Forms.Label
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.CheckBoxDigitGrouping = New System.Windows.Forms.CheckBox
        Me.TabPageNumbers = New System.Windows.Forms.TabPage
        Me.ButtonNumberWordsEdit = New System.Windows.Forms.Button
        Me.ComboBoxNumberWordSets = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.TabControl.SuspendLayout()
        Me.TabPageDivision.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBoxDivisionEuropean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxDivisionStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxColon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxObelus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDefaults.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageBackup.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageSpelling.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabDigitGrouping.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageNumbers.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPageDivision)
        Me.TabControl.Controls.Add(Me.TabPageDefaults)
        Me.TabControl.Controls.Add(Me.TabPageBackup)
        Me.TabControl.Controls.Add(Me.TabPageSpelling)
        Me.TabControl.Controls.Add(Me.TabDigitGrouping)
        Me.TabControl.Controls.Add(Me.TabPageNumbers)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabPageDivision
        '
        Me.TabPageDivision.BackColor = System.Drawing.Color.Transparent
        Me.TabPageDivision.Controls.Add(Me.PictureBox4)
        Me.TabPageDivision.Controls.Add(Me.GroupBox3)
        Me.TabPageDivision.Controls.Add(Me.GroupBox2)
        Me.TabPageDivision.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.TabPageDivision, "TabPageDivision")
        Me.TabPageDivision.Name = "TabPageDivision"
        Me.TabPageDivision.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.Symbol_Insert
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.TextBoxMultiplicationOf)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxMultiplicationOf
        '
        resources.ApplyResources(Me.TextBoxMultiplicationOf, "TextBoxMultiplicationOf")
        Me.TextBoxMultiplicationOf.Name = "TextBoxMultiplicationOf"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBoxDivisionEuropean)
        Me.GroupBox2.Controls.Add(Me.PictureBoxDivisionStandard)
        Me.GroupBox2.Controls.Add(Me.RadioButtonSpanish)
        Me.GroupBox2.Controls.Add(Me.RadioButtonStandard)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'PictureBoxDivisionEuropean
        '
        Me.PictureBoxDivisionEuropean.Image = My.Resources.Resources.division_european
        resources.ApplyResources(Me.PictureBoxDivisionEuropean, "PictureBoxDivisionEuropean")
        Me.PictureBoxDivisionEuropean.Name = "PictureBoxDivisionEuropean"
        Me.PictureBoxDivisionEuropean.TabStop = False
        '
        'PictureBoxDivisionStandard
        '
        Me.PictureBoxDivisionStandard.Image = My.Resources.Resources.division_standard
        resources.ApplyResources(Me.PictureBoxDivisionStandard, "PictureBoxDivisionStandard")
        Me.PictureBoxDivisionStandard.Name = "PictureBoxDivisionStandard"
        Me.PictureBoxDivisionStandard.TabStop = False
        '
        'RadioButtonSpanish
        '
        resources.ApplyResources(Me.RadioButtonSpanish, "RadioButtonSpanish")
        Me.RadioButtonSpanish.Name = "RadioButtonSpanish"
        Me.RadioButtonSpanish.UseVisualStyleBackColor = True
        '
        'RadioButtonStandard
        '
        resources.ApplyResources(Me.RadioButtonStandard, "RadioButtonStandard")
        Me.RadioButtonStandard.Checked = True
        Me.RadioButtonStandard.Name = "RadioButtonStandard"
        Me.RadioButtonStandard.TabStop = True
        Me.RadioButtonStandard.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSlash)
        Me.GroupBox1.Controls.Add(Me.PictureBoxColon)
        Me.GroupBox1.Controls.Add(Me.PictureBoxObelus)
        Me.GroupBox1.Controls.Add(Me.RadioButtonColon)
        Me.GroupBox1.Controls.Add(Me.RadioButtonObelus)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.slash_division
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'RadioButtonSlash
        '
        resources.ApplyResources(Me.RadioButtonSlash, "RadioButtonSlash")
        Me.RadioButtonSlash.Name = "RadioButtonSlash"
        Me.RadioButtonSlash.UseVisualStyleBackColor = True
        '
        'PictureBoxColon
        '
        Me.PictureBoxColon.Image = My.Resources.Resources.colon_division
        resources.ApplyResources(Me.PictureBoxColon, "PictureBoxColon")
        Me.PictureBoxColon.Name = "PictureBoxColon"
        Me.PictureBoxColon.TabStop = False
        '
        'PictureBoxObelus
        '
        Me.PictureBoxObelus.Image = My.Resources.Resources.obelus_division
        resources.ApplyResources(Me.PictureBoxObelus, "PictureBoxObelus")
        Me.PictureBoxObelus.Name = "PictureBoxObelus"
        Me.PictureBoxObelus.TabStop = False
        '
        'RadioButtonColon
        '
        resources.ApplyResources(Me.RadioButtonColon, "RadioButtonColon")
        Me.RadioButtonColon.Name = "RadioButtonColon"
        Me.RadioButtonColon.UseVisualStyleBackColor = True
        '
        'RadioButtonObelus
        '
        resources.ApplyResources(Me.RadioButtonObelus, "RadioButtonObelus")
        Me.RadioButtonObelus.Checked = True
        Me.RadioButtonObelus.Name = "RadioButtonObelus"
        Me.RadioButtonObelus.TabStop = True
        Me.RadioButtonObelus.UseVisualStyleBackColor = True
        '
        'TabPageDefaults
        '
        Me.TabPageDefaults.BackColor = System.Drawing.Color.Transparent
        Me.TabPageDefaults.Controls.Add(Me.Label3)
        Me.TabPageDefaults.Controls.Add(Me.Label12)
        Me.TabPageDefaults.Controls.Add(Me.CheckBoxResetExerciseSets)
        Me.TabPageDefaults.Controls.Add(Me.Label11)
        Me.TabPageDefaults.Controls.Add(Me.CheckBoxResetDocument)
        Me.TabPageDefaults.Controls.Add(Me.PictureBox2)
        Me.TabPageDefaults.Controls.Add(Me.CheckBoxResetApplication)
        resources.ApplyResources(Me.TabPageDefaults, "TabPageDefaults")
        Me.TabPageDefaults.Name = "TabPageDefaults"
        Me.TabPageDefaults.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'CheckBoxResetExerciseSets
        '
        resources.ApplyResources(Me.CheckBoxResetExerciseSets, "CheckBoxResetExerciseSets")
        Me.CheckBoxResetExerciseSets.Name = "CheckBoxResetExerciseSets"
        Me.CheckBoxResetExerciseSets.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'CheckBoxResetDocument
        '
        resources.ApplyResources(Me.CheckBoxResetDocument, "CheckBoxResetDocument")
        Me.CheckBoxResetDocument.Name = "CheckBoxResetDocument"
        Me.CheckBoxResetDocument.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'CheckBoxResetApplication
        '
        resources.ApplyResources(Me.CheckBoxResetApplication, "CheckBoxResetApplication")
        Me.CheckBoxResetApplication.Name = "CheckBoxResetApplication"
        Me.CheckBoxResetApplication.UseVisualStyleBackColor = True
        '
        'TabPageBackup
        '
        Me.TabPageBackup.Controls.Add(Me.PictureBox3)
        Me.TabPageBackup.Controls.Add(Me.ComboBoxBackupInterval)
        Me.TabPageBackup.Controls.Add(Me.lblBackupInterval)
        resources.ApplyResources(Me.TabPageBackup, "TabPageBackup")
        Me.TabPageBackup.Name = "TabPageBackup"
        Me.TabPageBackup.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.Save
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'ComboBoxBackupInterval
        '
        Me.ComboBoxBackupInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxBackupInterval, "ComboBoxBackupInterval")
        Me.ComboBoxBackupInterval.Name = "ComboBoxBackupInterval"
        '
        'lblBackupInterval
        '
        resources.ApplyResources(Me.lblBackupInterval, "lblBackupInterval")
        Me.lblBackupInterval.Name = "lblBackupInterval"
        '
        'TabPageSpelling
        '
        Me.TabPageSpelling.Controls.Add(Me.CheckBoxAutoCheck)
        Me.TabPageSpelling.Controls.Add(Me.Label1)
        Me.TabPageSpelling.Controls.Add(Me.ComboBoxDictionaries)
        Me.TabPageSpelling.Controls.Add(Me.PictureBox5)
        resources.ApplyResources(Me.TabPageSpelling, "TabPageSpelling")
        Me.TabPageSpelling.Name = "TabPageSpelling"
        Me.TabPageSpelling.UseVisualStyleBackColor = True
        '
        'CheckBoxAutoCheck
        '
        resources.ApplyResources(Me.CheckBoxAutoCheck, "CheckBoxAutoCheck")
        Me.CheckBoxAutoCheck.Checked = True
        Me.CheckBoxAutoCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAutoCheck.Name = "CheckBoxAutoCheck"
        Me.CheckBoxAutoCheck.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ComboBoxDictionaries
        '
        Me.ComboBoxDictionaries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDictionaries.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxDictionaries, "ComboBoxDictionaries")
        Me.ComboBoxDictionaries.Name = "ComboBoxDictionaries"
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.Spell_Check
        resources.ApplyResources(Me.PictureBox5, "PictureBox5")
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.TabStop = False
        '
        'TabDigitGrouping
        '
        Me.TabDigitGrouping.Controls.Add(Me.Label4)
        Me.TabDigitGrouping.Controls.Add(Me.PictureBox6)
        Me.TabDigitGrouping.Controls.Add(Me.CheckBoxDigitGrouping)
        resources.ApplyResources(Me.TabDigitGrouping, "TabDigitGrouping")
        Me.TabDigitGrouping.Name = "TabDigitGrouping"
        Me.TabDigitGrouping.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = My.Resources.Resources.digitgrouping
        resources.ApplyResources(Me.PictureBox6, "PictureBox6")
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabStop = False
        '
        'CheckBoxDigitGrouping
        '
        resources.ApplyResources(Me.CheckBoxDigitGrouping, "CheckBoxDigitGrouping")
        Me.CheckBoxDigitGrouping.Checked = True
        Me.CheckBoxDigitGrouping.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDigitGrouping.Name = "CheckBoxDigitGrouping"
        Me.CheckBoxDigitGrouping.UseVisualStyleBackColor = True
        '
        'TabPageNumbers
        '
        Me.TabPageNumbers.Controls.Add(Me.ButtonNumberWordsEdit)
        Me.TabPageNumbers.Controls.Add(Me.ComboBoxNumberWordSets)
        Me.TabPageNumbers.Controls.Add(Me.Label6)
        Me.TabPageNumbers.Controls.Add(Me.Label5)
        Me.TabPageNumbers.Controls.Add(Me.PictureBox7)
        resources.ApplyResources(Me.TabPageNumbers, "TabPageNumbers")
        Me.TabPageNumbers.Name = "TabPageNumbers"
        Me.TabPageNumbers.UseVisualStyleBackColor = True
        '
        'ButtonNumberWordsEdit
        '
        resources.ApplyResources(Me.ButtonNumberWordsEdit, "ButtonNumberWordsEdit")
        Me.ButtonNumberWordsEdit.Name = "ButtonNumberWordsEdit"
        Me.ButtonNumberWordsEdit.UseVisualStyleBackColor = True
        '
        'ComboBoxNumberWordSets
        '
        Me.ComboBoxNumberWordSets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxNumberWordSets.Items.AddRange(New Object() {resources.GetString("ComboBoxNumberWordSets.Items"), resources.GetString("ComboBoxNumberWordSets.Items1"), resources.GetString("ComboBoxNumberWordSets.Items2"), resources.GetString("ComboBoxNumberWordSets.Items3"), resources.GetString("ComboBoxNumberWordSets.Items4"), resources.GetString("ComboBoxNumberWordSets.Items5")})
        resources.ApplyResources(Me.ComboBoxNumberWordSets, "ComboBoxNumberWordSets")
        Me.ComboBoxNumberWordSets.Name = "ComboBoxNumberWordSets"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = My.Resources.Resources.numberwords
        resources.ApplyResources(Me.PictureBox7, "PictureBox7")
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.TabStop = False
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
        'FormOptions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TabControl.ResumeLayout(False)
        Me.TabPageDivision.ResumeLayout(False)
        Me.TabPageDivision.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBoxDivisionEuropean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxDivisionStandard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxColon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxObelus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDefaults.ResumeLayout(False)
        Me.TabPageDefaults.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageBackup.ResumeLayout(False)
        Me.TabPageBackup.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageSpelling.ResumeLayout(False)
        Me.TabPageSpelling.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabDigitGrouping.ResumeLayout(False)
        Me.TabDigitGrouping.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageNumbers.ResumeLayout(False)
        Me.TabPageNumbers.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDivision As System.Windows.Forms.TabPage
    Friend WithEvents TabPageDefaults As System.Windows.Forms.TabPage
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxResetExerciseSets As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxResetDocument As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxResetApplication As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonSpanish As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonStandard As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonColon As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonObelus As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBoxColon As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxObelus As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxDivisionEuropean As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxDivisionStandard As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButtonSlash As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMultiplicationOf As System.Windows.Forms.TextBox
    Friend WithEvents TabPageBackup As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBoxBackupInterval As System.Windows.Forms.ComboBox
    Friend WithEvents lblBackupInterval As System.Windows.Forms.Label
    Friend WithEvents TabPageSpelling As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxAutoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDictionaries As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents TabDigitGrouping As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxDigitGrouping As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabPageNumbers As System.Windows.Forms.TabPage
    Friend WithEvents ButtonNumberWordsEdit As System.Windows.Forms.Button
    Friend WithEvents ComboBoxNumberWordSets As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
End Class
