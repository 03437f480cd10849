Namespace Properties.Editors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditorFractionsControl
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
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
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
        Me.TableLayoutPanel.SetColumnSpan(Me.ButtonOk, 6)
        Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonOk.Location = New System.Drawing.Point(0, 34)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(222, 28)
        Me.ButtonOk.TabIndex = 6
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
        Me.TableLayoutPanel.Controls.Add(Me.chk6, 5, 0)
        Me.TableLayoutPanel.Controls.Add(Me.ButtonOk, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk4, 3, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk5, 4, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk3, 2, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk1, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk2, 1, 0)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 2
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(222, 62)
        Me.TableLayoutPanel.TabIndex = 0
        '
        'chk6
        '
        Me.chk6.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk6.Location = New System.Drawing.Point(180, 0)
        Me.chk6.Margin = New System.Windows.Forms.Padding(0)
        Me.chk6.Name = "chk6"
        Me.chk6.Size = New System.Drawing.Size(42, 34)
        Me.chk6.TabIndex = 5
        Me.chk6.Text = "10"
        Me.chk6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk4
        '
        Me.chk4.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk4.Location = New System.Drawing.Point(108, 0)
        Me.chk4.Margin = New System.Windows.Forms.Padding(0)
        Me.chk4.Name = "chk4"
        Me.chk4.Size = New System.Drawing.Size(36, 34)
        Me.chk4.TabIndex = 3
        Me.chk4.Text = "5"
        Me.chk4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk5
        '
        Me.chk5.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk5.Location = New System.Drawing.Point(144, 0)
        Me.chk5.Margin = New System.Windows.Forms.Padding(0)
        Me.chk5.Name = "chk5"
        Me.chk5.Size = New System.Drawing.Size(36, 34)
        Me.chk5.TabIndex = 4
        Me.chk5.Text = "8"
        Me.chk5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk3
        '
        Me.chk3.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk3.Location = New System.Drawing.Point(72, 0)
        Me.chk3.Margin = New System.Windows.Forms.Padding(0)
        Me.chk3.Name = "chk3"
        Me.chk3.Size = New System.Drawing.Size(36, 34)
        Me.chk3.TabIndex = 2
        Me.chk3.Text = "4"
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
        Me.chk1.Size = New System.Drawing.Size(36, 34)
        Me.chk1.TabIndex = 0
        Me.chk1.Text = "2"
        Me.chk1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk2
        '
        Me.chk2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk2.Location = New System.Drawing.Point(36, 0)
        Me.chk2.Margin = New System.Windows.Forms.Padding(0)
        Me.chk2.Name = "chk2"
        Me.chk2.Size = New System.Drawing.Size(36, 34)
        Me.chk2.TabIndex = 1
        Me.chk2.Text = "3"
        Me.chk2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EditorFractionsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(200, 0)
        Me.Name = "EditorFractionsControl"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(228, 68)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonOk As Button
    Friend WithEvents TableLayoutPanel As TableLayoutPanel
    Friend WithEvents chk2 As CheckBox
    Friend WithEvents chk3 As CheckBox
    Friend WithEvents chk1 As CheckBox
    Friend WithEvents chk4 As CheckBox
    Friend WithEvents chk6 As CheckBox
    Friend WithEvents chk5 As CheckBox
End Class
End Namespace
