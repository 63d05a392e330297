<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoundToSelector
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoundToSelector))
		Me.checkList = New System.Windows.Forms.CheckedListBox
		Me.ButtonCancel = New System.Windows.Forms.Button
		Me.ButtonOk = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'checkList
		'
		Me.checkList.CheckOnClick = True
		Me.checkList.FormattingEnabled = True
		resources.ApplyResources(Me.checkList, "checkList")
		Me.checkList.Name = "checkList"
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
		'RoundToSelector
		'
		Me.AcceptButton = Me.ButtonOk
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.ButtonCancel
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.ButtonOk)
		Me.Controls.Add(Me.checkList)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "RoundToSelector"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents checkList As System.Windows.Forms.CheckedListBox
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
	Friend WithEvents ButtonOk As System.Windows.Forms.Button
End Class
