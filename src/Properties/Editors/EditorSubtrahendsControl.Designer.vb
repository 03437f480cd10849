Namespace Properties.Editors
Partial Class EditorSubtrahendsControl
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorSubtrahendsControl))
		Me.ButtonOk = New System.Windows.Forms.Button()
		Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
		Me.chk7 = New System.Windows.Forms.CheckBox()
		Me.chk10 = New System.Windows.Forms.CheckBox()
		Me.chk8 = New System.Windows.Forms.CheckBox()
		Me.chk9 = New System.Windows.Forms.CheckBox()
		Me.chk6 = New System.Windows.Forms.CheckBox()
		Me.chk4 = New System.Windows.Forms.CheckBox()
		Me.chk5 = New System.Windows.Forms.CheckBox()
		Me.chk3 = New System.Windows.Forms.CheckBox()
		Me.chk1 = New System.Windows.Forms.CheckBox()
		Me.chk2 = New System.Windows.Forms.CheckBox()
		Me.TableLayoutPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'ButtonOk
		'
		resources.ApplyResources(Me.ButtonOk, "ButtonOk")
		Me.ButtonOk.Name = "ButtonOk"
		Me.ButtonOk.UseVisualStyleBackColor = True
		'
		'TableLayoutPanel
		'
		resources.ApplyResources(Me.TableLayoutPanel, "TableLayoutPanel")
		Me.TableLayoutPanel.Controls.Add(Me.chk7, 1, 1)
		Me.TableLayoutPanel.Controls.Add(Me.chk10, 4, 1)
		Me.TableLayoutPanel.Controls.Add(Me.chk8, 2, 1)
		Me.TableLayoutPanel.Controls.Add(Me.chk9, 3, 1)
		Me.TableLayoutPanel.Controls.Add(Me.chk6, 0, 1)
		Me.TableLayoutPanel.Controls.Add(Me.chk4, 3, 0)
		Me.TableLayoutPanel.Controls.Add(Me.chk5, 4, 0)
		Me.TableLayoutPanel.Controls.Add(Me.chk3, 2, 0)
		Me.TableLayoutPanel.Controls.Add(Me.chk1, 0, 0)
		Me.TableLayoutPanel.Controls.Add(Me.chk2, 1, 0)
		Me.TableLayoutPanel.Name = "TableLayoutPanel"
		'
		'chk7
		'
		resources.ApplyResources(Me.chk7, "chk7")
		Me.chk7.Name = "chk7"
		'
		'chk10
		'
		resources.ApplyResources(Me.chk10, "chk10")
		Me.chk10.Name = "chk10"
		'
		'chk8
		'
		resources.ApplyResources(Me.chk8, "chk8")
		Me.chk8.Name = "chk8"
		'
		'chk9
		'
		resources.ApplyResources(Me.chk9, "chk9")
		Me.chk9.Name = "chk9"
		'
		'chk6
		'
		resources.ApplyResources(Me.chk6, "chk6")
		Me.chk6.Name = "chk6"
		'
		'chk4
		'
		resources.ApplyResources(Me.chk4, "chk4")
		Me.chk4.Name = "chk4"
		'
		'chk5
		'
		resources.ApplyResources(Me.chk5, "chk5")
		Me.chk5.Name = "chk5"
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
		'EditorSubtrahendsControl
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.Color.White
		Me.Controls.Add(Me.TableLayoutPanel)
		Me.Controls.Add(Me.ButtonOk)
		Me.Name = "EditorSubtrahendsControl"
		Me.TableLayoutPanel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents ButtonOk As System.Windows.Forms.Button
	Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents chk2 As System.Windows.Forms.CheckBox
	Friend WithEvents chk3 As System.Windows.Forms.CheckBox
	Friend WithEvents chk1 As System.Windows.Forms.CheckBox
	Friend WithEvents chk4 As System.Windows.Forms.CheckBox
	Friend WithEvents chk5 As System.Windows.Forms.CheckBox
	Friend WithEvents chk7 As System.Windows.Forms.CheckBox
	Friend WithEvents chk10 As System.Windows.Forms.CheckBox
	Friend WithEvents chk8 As System.Windows.Forms.CheckBox
	Friend WithEvents chk9 As System.Windows.Forms.CheckBox
	Friend WithEvents chk6 As System.Windows.Forms.CheckBox
End Class
End Namespace
