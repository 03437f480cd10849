Namespace Properties.Editors
Partial Class EditorDecimalsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chk4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk5 As System.Windows.Forms.CheckBox
    Friend WithEvents chk0 As System.Windows.Forms.CheckBox
    Friend WithEvents chk1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk3 As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.chk3 = New System.Windows.Forms.CheckBox()
        Me.chk4 = New System.Windows.Forms.CheckBox()
        Me.chk5 = New System.Windows.Forms.CheckBox()
        Me.chk0 = New System.Windows.Forms.CheckBox()
        Me.chk1 = New System.Windows.Forms.CheckBox()
        Me.chk2 = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonOk.Location = New System.Drawing.Point(3, 35)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(198, 27)
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.ColumnCount = 6
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel.Controls.Add(Me.chk3, 3, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk4, 4, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk5, 5, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk0, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk1, 1, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk2, 2, 0)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 1
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(198, 32)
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
        Me.chk3.Size = New System.Drawing.Size(32, 32)
        Me.chk3.TabIndex = 3
        Me.chk3.Text = "3"
        Me.chk3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk4
        '
        Me.chk4.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk4.Location = New System.Drawing.Point(128, 0)
        Me.chk4.Margin = New System.Windows.Forms.Padding(0)
        Me.chk4.Name = "chk4"
        Me.chk4.Size = New System.Drawing.Size(32, 32)
        Me.chk4.TabIndex = 4
        Me.chk4.Text = "4"
        Me.chk4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk5
        '
        Me.chk5.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk5.Location = New System.Drawing.Point(160, 0)
        Me.chk5.Margin = New System.Windows.Forms.Padding(0)
        Me.chk5.Name = "chk5"
        Me.chk5.Size = New System.Drawing.Size(38, 32)
        Me.chk5.TabIndex = 5
        Me.chk5.Text = "5"
        Me.chk5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk0
        '
        Me.chk0.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk0.Location = New System.Drawing.Point(0, 0)
        Me.chk0.Margin = New System.Windows.Forms.Padding(0)
        Me.chk0.Name = "chk0"
        Me.chk0.Size = New System.Drawing.Size(32, 32)
        Me.chk0.TabIndex = 0
        Me.chk0.Text = "0"
        Me.chk0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk1
        '
        Me.chk1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk1.Location = New System.Drawing.Point(32, 0)
        Me.chk1.Margin = New System.Windows.Forms.Padding(0)
        Me.chk1.Name = "chk1"
        Me.chk1.Size = New System.Drawing.Size(32, 32)
        Me.chk1.TabIndex = 1
        Me.chk1.Text = "1"
        Me.chk1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk2
        '
        Me.chk2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk2.Location = New System.Drawing.Point(64, 0)
        Me.chk2.Margin = New System.Windows.Forms.Padding(0)
        Me.chk2.Name = "chk2"
        Me.chk2.Size = New System.Drawing.Size(32, 32)
        Me.chk2.TabIndex = 2
        Me.chk2.Text = "2"
        Me.chk2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EditorDecimalsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(200, 0)
        Me.Name = "EditorDecimalsControl"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(204, 65)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
