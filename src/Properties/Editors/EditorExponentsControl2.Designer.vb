Namespace Properties.Editors

    Partial Class EditorExponentsControl2
        Inherits System.Windows.Forms.UserControl

        'Required by the Component Designer
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend WithEvents ButtonOk As System.Windows.Forms.Button
        Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents chk3 As System.Windows.Forms.CheckBox
        Friend WithEvents chk1 As System.Windows.Forms.CheckBox
        Friend WithEvents chk2 As System.Windows.Forms.CheckBox
        Friend WithEvents chk4 As System.Windows.Forms.CheckBox
        Friend WithEvents chk4N As System.Windows.Forms.CheckBox
        Friend WithEvents chk2N As System.Windows.Forms.CheckBox
        Friend WithEvents chk1N As System.Windows.Forms.CheckBox
        Friend WithEvents chk3N As System.Windows.Forms.CheckBox
        Friend WithEvents chk5N As System.Windows.Forms.CheckBox
        Friend WithEvents chk5 As System.Windows.Forms.CheckBox
        Friend WithEvents chk0 As System.Windows.Forms.CheckBox
        Friend WithEvents chk6 As System.Windows.Forms.CheckBox
        Friend WithEvents chk9 As System.Windows.Forms.CheckBox
        Friend WithEvents chk8 As System.Windows.Forms.CheckBox
        Friend WithEvents chk7 As System.Windows.Forms.CheckBox
        Friend WithEvents chk9N As System.Windows.Forms.CheckBox
        Friend WithEvents chk8N As System.Windows.Forms.CheckBox
        Friend WithEvents chk7N As System.Windows.Forms.CheckBox
        Friend WithEvents chk6N As System.Windows.Forms.CheckBox

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorExponentsControl2))
            Me.ButtonOk = New System.Windows.Forms.Button
            Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
            Me.chk9N = New System.Windows.Forms.CheckBox
            Me.chk8N = New System.Windows.Forms.CheckBox
            Me.chk7N = New System.Windows.Forms.CheckBox
            Me.chk6N = New System.Windows.Forms.CheckBox
            Me.chk6 = New System.Windows.Forms.CheckBox
            Me.chk9 = New System.Windows.Forms.CheckBox
            Me.chk8 = New System.Windows.Forms.CheckBox
            Me.chk7 = New System.Windows.Forms.CheckBox
            Me.chk2N = New System.Windows.Forms.CheckBox
            Me.chk1N = New System.Windows.Forms.CheckBox
            Me.chk3N = New System.Windows.Forms.CheckBox
            Me.chk5N = New System.Windows.Forms.CheckBox
            Me.chk5 = New System.Windows.Forms.CheckBox
            Me.chk4N = New System.Windows.Forms.CheckBox
            Me.chk4 = New System.Windows.Forms.CheckBox
            Me.chk3 = New System.Windows.Forms.CheckBox
            Me.chk1 = New System.Windows.Forms.CheckBox
            Me.chk2 = New System.Windows.Forms.CheckBox
            Me.chk0 = New System.Windows.Forms.CheckBox
            Me.TableLayoutPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'ButtonOk
            '
            resources.ApplyResources(Me.ButtonOk, "ButtonOk")
            Me.ButtonOk.Name = "ButtonOk"
            Me.ButtonOk.TabStop = False
            Me.ButtonOk.UseVisualStyleBackColor = True
            '
            'TableLayoutPanel
            '
            resources.ApplyResources(Me.TableLayoutPanel, "TableLayoutPanel")
            Me.TableLayoutPanel.Controls.Add(Me.chk9N, 8, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk8N, 7, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk7N, 6, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk6N, 5, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk6, 5, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk9, 8, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk8, 7, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk7, 6, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk2N, 1, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk1N, 0, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk3N, 2, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk5N, 4, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk5, 4, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk4N, 3, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk4, 3, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk3, 2, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk1, 0, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk2, 1, 0)
            Me.TableLayoutPanel.Name = "TableLayoutPanel"
            '
            'chk9N
            '
            resources.ApplyResources(Me.chk9N, "chk9N")
            Me.chk9N.Name = "chk9N"
            '
            'chk8N
            '
            resources.ApplyResources(Me.chk8N, "chk8N")
            Me.chk8N.Name = "chk8N"
            '
            'chk7N
            '
            resources.ApplyResources(Me.chk7N, "chk7N")
            Me.chk7N.Name = "chk7N"
            '
            'chk6N
            '
            resources.ApplyResources(Me.chk6N, "chk6N")
            Me.chk6N.Name = "chk6N"
            '
            'chk6
            '
            resources.ApplyResources(Me.chk6, "chk6")
            Me.chk6.Name = "chk6"
            '
            'chk9
            '
            resources.ApplyResources(Me.chk9, "chk9")
            Me.chk9.Name = "chk9"
            '
            'chk8
            '
            resources.ApplyResources(Me.chk8, "chk8")
            Me.chk8.Name = "chk8"
            '
            'chk7
            '
            resources.ApplyResources(Me.chk7, "chk7")
            Me.chk7.Name = "chk7"
            '
            'chk2N
            '
            resources.ApplyResources(Me.chk2N, "chk2N")
            Me.chk2N.Name = "chk2N"
            '
            'chk1N
            '
            resources.ApplyResources(Me.chk1N, "chk1N")
            Me.chk1N.Name = "chk1N"
            '
            'chk3N
            '
            resources.ApplyResources(Me.chk3N, "chk3N")
            Me.chk3N.Name = "chk3N"
            '
            'chk5N
            '
            resources.ApplyResources(Me.chk5N, "chk5N")
            Me.chk5N.Name = "chk5N"
            '
            'chk5
            '
            resources.ApplyResources(Me.chk5, "chk5")
            Me.chk5.Name = "chk5"
            '
            'chk4N
            '
            resources.ApplyResources(Me.chk4N, "chk4N")
            Me.chk4N.Name = "chk4N"
            '
            'chk4
            '
            resources.ApplyResources(Me.chk4, "chk4")
            Me.chk4.Name = "chk4"
            '
            'chk3
            '
            resources.ApplyResources(Me.chk3, "chk3")
            Me.chk3.Name = "chk3"
            '
            'chk1
            '
            resources.ApplyResources(Me.chk1, "chk1")
            Me.chk1.Name = "chk1"
            '
            'chk2
            '
            resources.ApplyResources(Me.chk2, "chk2")
            Me.chk2.Name = "chk2"
            '
            'chk0
            '
            resources.ApplyResources(Me.chk0, "chk0")
            Me.chk0.Name = "chk0"
            '
            'EditorExponentsControl2
            '
            resources.ApplyResources(Me, "$this")
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.TableLayoutPanel)
            Me.Controls.Add(Me.chk0)
            Me.Controls.Add(Me.ButtonOk)
            Me.Name = "EditorExponentsControl2"
            Me.TableLayoutPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
