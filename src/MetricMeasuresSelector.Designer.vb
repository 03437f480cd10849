<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetricMeasuresSelector
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.TreeView1 = New System.Windows.Forms.TreeView()
		Me.ButtonOk = New System.Windows.Forms.Button()
		Me.ButtonCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		Me.TreeView1.CheckBoxes = True
		Me.TreeView1.Location = New System.Drawing.Point(12, 12)
		Me.TreeView1.Name = "TreeView1"
		Me.TreeView1.Size = New System.Drawing.Size(260, 300)
		Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.ButtonOk.Location = New System.Drawing.Point(116, 322)
		Me.ButtonOk.Name = "ButtonOk"
		Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
		Me.ButtonOk.Text = "OK"
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.Location = New System.Drawing.Point(197, 322)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
		Me.ButtonCancel.Text = "Cancel"
		Me.AcceptButton = Me.ButtonOk
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(284, 357)
		Me.Controls.Add(Me.TreeView1)
		Me.Controls.Add(Me.ButtonOk)
		Me.Controls.Add(Me.ButtonCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "MetricMeasuresSelector"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Units of Measure"
		Me.ResumeLayout(False)
	End Sub

	Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
	Friend WithEvents ButtonOk As System.Windows.Forms.Button
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
