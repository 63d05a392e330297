<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSpellCheck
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

    Friend WithEvents ButtonIgnore As System.Windows.Forms.Button
    Friend WithEvents ButtonIgnoreAll As System.Windows.Forms.Button
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonChange As System.Windows.Forms.Button
    Friend WithEvents ButtonChangeAll As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ListBoxSuggestions As System.Windows.Forms.ListBox
    Friend WithEvents LabelSuggestions As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents LabelCheck As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSpellCheck))
        Me.ListBoxSuggestions = New System.Windows.Forms.ListBox
        Me.ButtonIgnore = New System.Windows.Forms.Button
        Me.ButtonIgnoreAll = New System.Windows.Forms.Button
        Me.ButtonAdd = New System.Windows.Forms.Button
        Me.ButtonChange = New System.Windows.Forms.Button
        Me.ButtonChangeAll = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.LabelSuggestions = New System.Windows.Forms.Label
        Me.LabelCheck = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TextBoxCheck = New System.Windows.Forms.RichTextBox
        Me.ButtonResume = New System.Windows.Forms.Button
        Me.ButtonOptions = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBoxSuggestions
        '
        Me.ListBoxSuggestions.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.ListBoxSuggestions, "ListBoxSuggestions")
        Me.ListBoxSuggestions.Name = "ListBoxSuggestions"
        '
        'ButtonIgnore
        '
        resources.ApplyResources(Me.ButtonIgnore, "ButtonIgnore")
        Me.ButtonIgnore.Name = "ButtonIgnore"
        '
        'ButtonIgnoreAll
        '
        resources.ApplyResources(Me.ButtonIgnoreAll, "ButtonIgnoreAll")
        Me.ButtonIgnoreAll.Name = "ButtonIgnoreAll"
        '
        'ButtonAdd
        '
        resources.ApplyResources(Me.ButtonAdd, "ButtonAdd")
        Me.ButtonAdd.Name = "ButtonAdd"
        '
        'ButtonChange
        '
        resources.ApplyResources(Me.ButtonChange, "ButtonChange")
        Me.ButtonChange.Name = "ButtonChange"
        '
        'ButtonChangeAll
        '
        resources.ApplyResources(Me.ButtonChangeAll, "ButtonChangeAll")
        Me.ButtonChangeAll.Name = "ButtonChangeAll"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'LabelSuggestions
        '
        resources.ApplyResources(Me.LabelSuggestions, "LabelSuggestions")
        Me.LabelSuggestions.Name = "LabelSuggestions"
        '
        'LabelCheck
        '
        resources.ApplyResources(Me.LabelCheck, "LabelCheck")
        Me.LabelCheck.BackColor = System.Drawing.Color.Transparent
        Me.LabelCheck.Name = "LabelCheck"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel1.Controls.Add(Me.TextBoxCheck)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'TextBoxCheck
        '
        Me.TextBoxCheck.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBoxCheck.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.TextBoxCheck, "TextBoxCheck")
        Me.TextBoxCheck.Name = "TextBoxCheck"
        '
        'ButtonResume
        '
        resources.ApplyResources(Me.ButtonResume, "ButtonResume")
        Me.ButtonResume.Name = "ButtonResume"
        Me.ButtonResume.UseVisualStyleBackColor = True
        '
        'ButtonOptions
        '
        resources.ApplyResources(Me.ButtonOptions, "ButtonOptions")
        Me.ButtonOptions.Name = "ButtonOptions"
        Me.ButtonOptions.UseVisualStyleBackColor = True
        '
        'FormSpellCheck
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.ButtonOptions)
        Me.Controls.Add(Me.ButtonResume)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LabelCheck)
        Me.Controls.Add(Me.LabelSuggestions)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonChangeAll)
        Me.Controls.Add(Me.ButtonChange)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.ButtonIgnoreAll)
        Me.Controls.Add(Me.ButtonIgnore)
        Me.Controls.Add(Me.ListBoxSuggestions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSpellCheck"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxCheck As System.Windows.Forms.RichTextBox
    Friend WithEvents ButtonResume As System.Windows.Forms.Button
    Friend WithEvents ButtonOptions As System.Windows.Forms.Button

End Class
