Namespace Properties.Editors
Partial Class EditorDecimalPlacesNoZeroControl
	Inherits System.Windows.Forms.UserControl

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents ButtonOk As System.Windows.Forms.Button
	Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents chk1 As System.Windows.Forms.CheckBox
	Friend WithEvents chk2 As System.Windows.Forms.CheckBox
	Friend WithEvents chk3 As System.Windows.Forms.CheckBox

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.ButtonOk = New System.Windows.Forms.Button()
		Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
		Me.chk3 = New System.Windows.Forms.CheckBox()
		Me.chk1 = New System.Windows.Forms.CheckBox()
		Me.chk2 = New System.Windows.Forms.CheckBox()
		Me.TableLayoutPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'ButtonOk
		'
		Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ButtonOk.Location = New System.Drawing.Point(3, 35)
		Me.ButtonOk.Name = "ButtonOk"
		Me.ButtonOk.Size = New System.Drawing.Size(144, 27)
		Me.ButtonOk.TabIndex = 1
		Me.ButtonOk.Text = "&OK"
		Me.ButtonOk.UseVisualStyleBackColor = True
		'
		'TableLayoutPanel
		'
		Me.TableLayoutPanel.ColumnCount = 3
		Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
		Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
		Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
		Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel.Controls.Add(Me.chk3, 2, 0)
		Me.TableLayoutPanel.Controls.Add(Me.chk1, 0, 0)
		Me.TableLayoutPanel.Controls.Add(Me.chk2, 1, 0)
		Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel.Location = New System.Drawing.Point(3, 3)
		Me.TableLayoutPanel.Name = "TableLayoutPanel"
		Me.TableLayoutPanel.RowCount = 1
		Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel.Size = New System.Drawing.Size(144, 32)
		Me.TableLayoutPanel.TabIndex = 0
		'
		'chk3
		'
		Me.chk3.Appearance = System.Windows.Forms.Appearance.Button
		Me.chk3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.chk3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chk3.Location = New System.Drawing.Point(96, 0)
		Me.chk3.Margin = New System.Windows.Forms.Padding(0)
		Me.chk3.Name = "chk3"
		Me.chk3.Size = New System.Drawing.Size(48, 32)
		Me.chk3.TabIndex = 2
		Me.chk3.Text = "3"
		Me.chk3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'chk1
		'
		Me.chk1.Appearance = System.Windows.Forms.Appearance.Button
		Me.chk1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.chk1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chk1.Location = New System.Drawing.Point(0, 0)
		Me.chk1.Margin = New System.Windows.Forms.Padding(0)
		Me.chk1.Name = "chk1"
		Me.chk1.Size = New System.Drawing.Size(48, 32)
		Me.chk1.TabIndex = 0
		Me.chk1.Text = "1"
		Me.chk1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'chk2
		'
		Me.chk2.Appearance = System.Windows.Forms.Appearance.Button
		Me.chk2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.chk2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chk2.Location = New System.Drawing.Point(48, 0)
		Me.chk2.Margin = New System.Windows.Forms.Padding(0)
		Me.chk2.Name = "chk2"
		Me.chk2.Size = New System.Drawing.Size(48, 32)
		Me.chk2.TabIndex = 1
		Me.chk2.Text = "2"
		Me.chk2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'EditorDecimalPlacesNoZeroControl
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.Color.White
		Me.Controls.Add(Me.TableLayoutPanel)
		Me.Controls.Add(Me.ButtonOk)
		Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MinimumSize = New System.Drawing.Size(150, 0)
		Me.Name = "EditorDecimalPlacesNoZeroControl"
		Me.Padding = New System.Windows.Forms.Padding(3)
		Me.Size = New System.Drawing.Size(150, 65)
		Me.TableLayoutPanel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
End Namespace
