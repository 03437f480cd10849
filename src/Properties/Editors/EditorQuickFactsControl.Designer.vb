Namespace Properties.Editors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorQuickFactsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.CheckBox18 = New System.Windows.Forms.CheckBox()
        Me.CheckBox19 = New System.Windows.Forms.CheckBox()
        Me.CheckBox20 = New System.Windows.Forms.CheckBox()
        Me.CheckBox0 = New System.Windows.Forms.CheckBox()
        Me.Button1to10 = New System.Windows.Forms.Button()
        Me.Button11to20 = New System.Windows.Forms.Button()
        Me.ButtonClear = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonSelectAll, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonOk, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox3, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox4, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox5, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox6, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox7, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox8, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox9, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox10, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox11, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox12, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox13, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox14, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox15, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox16, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox17, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox18, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox19, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox20, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox0, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button1to10, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button11to20, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonClear, 0, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(194, 204)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ButtonSelectAll
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ButtonSelectAll, 3)
        Me.ButtonSelectAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonSelectAll.Location = New System.Drawing.Point(76, 145)
        Me.ButtonSelectAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ButtonSelectAll.Size = New System.Drawing.Size(118, 29)
        Me.ButtonSelectAll.TabIndex = 24
        Me.ButtonSelectAll.Text = "Select All"
        Me.ButtonSelectAll.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ButtonOk, 5)
        Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonOk.Location = New System.Drawing.Point(0, 174)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(194, 30)
        Me.ButtonOk.TabIndex = 25
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(0, 29)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "1"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox2.Location = New System.Drawing.Point(38, 29)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox2.TabIndex = 4
        Me.CheckBox2.Text = "2"
        Me.CheckBox2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox3.Location = New System.Drawing.Point(76, 29)
        Me.CheckBox3.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox3.TabIndex = 5
        Me.CheckBox3.Text = "3"
        Me.CheckBox3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox4.Location = New System.Drawing.Point(114, 29)
        Me.CheckBox4.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox4.TabIndex = 6
        Me.CheckBox4.Text = "4"
        Me.CheckBox4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox5.Location = New System.Drawing.Point(152, 29)
        Me.CheckBox5.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(42, 29)
        Me.CheckBox5.TabIndex = 7
        Me.CheckBox5.Text = "5"
        Me.CheckBox5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox6.Location = New System.Drawing.Point(0, 58)
        Me.CheckBox6.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox6.TabIndex = 8
        Me.CheckBox6.Text = "6"
        Me.CheckBox6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox7.Location = New System.Drawing.Point(38, 58)
        Me.CheckBox7.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox7.TabIndex = 9
        Me.CheckBox7.Text = "7"
        Me.CheckBox7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox8.Location = New System.Drawing.Point(76, 58)
        Me.CheckBox8.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox8.TabIndex = 10
        Me.CheckBox8.Text = "8"
        Me.CheckBox8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox9.Location = New System.Drawing.Point(114, 58)
        Me.CheckBox9.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox9.TabIndex = 11
        Me.CheckBox9.Text = "9"
        Me.CheckBox9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox10.Location = New System.Drawing.Point(152, 58)
        Me.CheckBox10.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(42, 29)
        Me.CheckBox10.TabIndex = 12
        Me.CheckBox10.Text = "10"
        Me.CheckBox10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        Me.CheckBox11.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox11.Location = New System.Drawing.Point(0, 87)
        Me.CheckBox11.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox11.TabIndex = 13
        Me.CheckBox11.Text = "11"
        Me.CheckBox11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'CheckBox12
        '
        Me.CheckBox12.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox12.Location = New System.Drawing.Point(38, 87)
        Me.CheckBox12.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox12.TabIndex = 14
        Me.CheckBox12.Text = "12"
        Me.CheckBox12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'CheckBox13
        '
        Me.CheckBox13.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox13.Location = New System.Drawing.Point(76, 87)
        Me.CheckBox13.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox13.TabIndex = 15
        Me.CheckBox13.Text = "13"
        Me.CheckBox13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox13.UseVisualStyleBackColor = True
        '
        'CheckBox14
        '
        Me.CheckBox14.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox14.Location = New System.Drawing.Point(114, 87)
        Me.CheckBox14.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox14.TabIndex = 16
        Me.CheckBox14.Text = "14"
        Me.CheckBox14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox14.UseVisualStyleBackColor = True
        '
        'CheckBox15
        '
        Me.CheckBox15.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox15.AutoSize = True
        Me.CheckBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox15.Location = New System.Drawing.Point(152, 87)
        Me.CheckBox15.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(42, 29)
        Me.CheckBox15.TabIndex = 17
        Me.CheckBox15.Text = "15"
        Me.CheckBox15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox15.UseVisualStyleBackColor = True
        '
        'CheckBox16
        '
        Me.CheckBox16.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox16.AutoSize = True
        Me.CheckBox16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox16.Location = New System.Drawing.Point(0, 116)
        Me.CheckBox16.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox16.TabIndex = 18
        Me.CheckBox16.Text = "16"
        Me.CheckBox16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox16.UseVisualStyleBackColor = True
        '
        'CheckBox17
        '
        Me.CheckBox17.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox17.AutoSize = True
        Me.CheckBox17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox17.Location = New System.Drawing.Point(38, 116)
        Me.CheckBox17.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox17.TabIndex = 19
        Me.CheckBox17.Text = "17"
        Me.CheckBox17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox17.UseVisualStyleBackColor = True
        '
        'CheckBox18
        '
        Me.CheckBox18.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox18.AutoSize = True
        Me.CheckBox18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox18.Location = New System.Drawing.Point(76, 116)
        Me.CheckBox18.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox18.TabIndex = 20
        Me.CheckBox18.Text = "18"
        Me.CheckBox18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox18.UseVisualStyleBackColor = True
        '
        'CheckBox19
        '
        Me.CheckBox19.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox19.AutoSize = True
        Me.CheckBox19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox19.Location = New System.Drawing.Point(114, 116)
        Me.CheckBox19.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Size = New System.Drawing.Size(38, 29)
        Me.CheckBox19.TabIndex = 21
        Me.CheckBox19.Text = "19"
        Me.CheckBox19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox19.UseVisualStyleBackColor = True
        '
        'CheckBox20
        '
        Me.CheckBox20.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox20.AutoSize = True
        Me.CheckBox20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox20.Location = New System.Drawing.Point(152, 116)
        Me.CheckBox20.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Size = New System.Drawing.Size(42, 29)
        Me.CheckBox20.TabIndex = 22
        Me.CheckBox20.Text = "20"
        Me.CheckBox20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox20.UseVisualStyleBackColor = True
        '
        'CheckBox0
        '
        Me.CheckBox0.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox0.AutoSize = True
        Me.CheckBox0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox0.Location = New System.Drawing.Point(152, 0)
        Me.CheckBox0.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox0.Name = "CheckBox0"
        Me.CheckBox0.Size = New System.Drawing.Size(42, 29)
        Me.CheckBox0.TabIndex = 2
        Me.CheckBox0.Text = "0"
        Me.CheckBox0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox0.UseVisualStyleBackColor = True
        '
        'Button1to10
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Button1to10, 2)
        Me.Button1to10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button1to10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1to10.Location = New System.Drawing.Point(0, 0)
        Me.Button1to10.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1to10.Name = "Button1to10"
        Me.Button1to10.Size = New System.Drawing.Size(76, 29)
        Me.Button1to10.TabIndex = 0
        Me.Button1to10.Text = "1 - 10"
        Me.Button1to10.UseVisualStyleBackColor = True
        '
        'Button11to20
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Button11to20, 2)
        Me.Button11to20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button11to20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button11to20.Location = New System.Drawing.Point(76, 0)
        Me.Button11to20.Margin = New System.Windows.Forms.Padding(0)
        Me.Button11to20.Name = "Button11to20"
        Me.Button11to20.Size = New System.Drawing.Size(76, 29)
        Me.Button11to20.TabIndex = 1
        Me.Button11to20.Text = "11 - 20"
        Me.Button11to20.UseVisualStyleBackColor = True
        '
        'ButtonClear
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ButtonClear, 2)
        Me.ButtonClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonClear.Location = New System.Drawing.Point(0, 145)
        Me.ButtonClear.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(76, 29)
        Me.ButtonClear.TabIndex = 23
        Me.ButtonClear.Text = "Clear All"
        Me.ButtonClear.UseVisualStyleBackColor = True
        '
        'EditorQuickFactsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(200, 0)
        Me.Name = "EditorQuickFactsControl"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(200, 210)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents CheckBox1 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox12 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox13 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox14 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox15 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox16 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As Windows.Forms.CheckBox
    Friend WithEvents CheckBox0 As Windows.Forms.CheckBox
    Friend WithEvents Button1to10 As Windows.Forms.Button
    Friend WithEvents Button11to20 As Windows.Forms.Button
    Friend WithEvents ButtonClear As Windows.Forms.Button
    Friend WithEvents ButtonOk As Windows.Forms.Button
    Friend WithEvents ButtonSelectAll As Windows.Forms.Button
End Class
End Namespace
