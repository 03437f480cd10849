Namespace Properties.Editors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorDenominatorsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.ButtonClearAll = New System.Windows.Forms.Button()
        Me.CheckBox30 = New System.Windows.Forms.CheckBox()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.CheckBox27 = New System.Windows.Forms.CheckBox()
        Me.CheckBox26 = New System.Windows.Forms.CheckBox()
        Me.CheckBox28 = New System.Windows.Forms.CheckBox()
        Me.CheckBox29 = New System.Windows.Forms.CheckBox()
        Me.CheckBox25 = New System.Windows.Forms.CheckBox()
        Me.CheckBox24 = New System.Windows.Forms.CheckBox()
        Me.CheckBox23 = New System.Windows.Forms.CheckBox()
        Me.CheckBox22 = New System.Windows.Forms.CheckBox()
        Me.CheckBox21 = New System.Windows.Forms.CheckBox()
        Me.CheckBox20 = New System.Windows.Forms.CheckBox()
        Me.CheckBox19 = New System.Windows.Forms.CheckBox()
        Me.CheckBox18 = New System.Windows.Forms.CheckBox()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox31 = New System.Windows.Forms.CheckBox()
        Me.CheckBox32 = New System.Windows.Forms.CheckBox()
        Me.CheckBox33 = New System.Windows.Forms.CheckBox()
        Me.CheckBox34 = New System.Windows.Forms.CheckBox()
        Me.CheckBox35 = New System.Windows.Forms.CheckBox()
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
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonSelectAll, 2, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonClearAll, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox30, 4, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonOk, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox27, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox26, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox28, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox29, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox25, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox24, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox23, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox22, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox21, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox20, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox19, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox18, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox17, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox16, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox15, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox14, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox13, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox12, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox11, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox10, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox9, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox8, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox7, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox6, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox5, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox4, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox31, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox32, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox33, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox34, 3, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBox35, 4, 6)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(199, 274)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ButtonSelectAll
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ButtonSelectAll, 3)
        Me.ButtonSelectAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonSelectAll.Location = New System.Drawing.Point(78, 210)
        Me.ButtonSelectAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ButtonSelectAll.Size = New System.Drawing.Size(121, 30)
        Me.ButtonSelectAll.TabIndex = 36
        Me.ButtonSelectAll.Text = "Select All"
        Me.ButtonSelectAll.UseVisualStyleBackColor = True
        '
        'ButtonClearAll
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ButtonClearAll, 2)
        Me.ButtonClearAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonClearAll.Location = New System.Drawing.Point(0, 210)
        Me.ButtonClearAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonClearAll.Name = "ButtonClearAll"
        Me.ButtonClearAll.Size = New System.Drawing.Size(78, 30)
        Me.ButtonClearAll.TabIndex = 35
        Me.ButtonClearAll.Text = "Clear All"
        Me.ButtonClearAll.UseVisualStyleBackColor = True
        '
        'CheckBox30
        '
        Me.CheckBox30.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox30.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox30.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox30.Location = New System.Drawing.Point(156, 150)
        Me.CheckBox30.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox30.Name = "CheckBox30"
        Me.CheckBox30.Size = New System.Drawing.Size(43, 30)
        Me.CheckBox30.TabIndex = 29
        Me.CheckBox30.Text = "60"
        Me.CheckBox30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox30.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ButtonOk, 5)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonOk.Location = New System.Drawing.Point(0, 240)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(199, 34)
        Me.ButtonOk.TabIndex = 37
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'CheckBox27
        '
        Me.CheckBox27.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox27.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox27.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox27.Location = New System.Drawing.Point(39, 150)
        Me.CheckBox27.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox27.Name = "CheckBox27"
        Me.CheckBox27.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox27.TabIndex = 26
        Me.CheckBox27.Text = "36"
        Me.CheckBox27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox27.UseVisualStyleBackColor = True
        '
        'CheckBox26
        '
        Me.CheckBox26.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox26.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox26.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox26.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox26.Location = New System.Drawing.Point(0, 150)
        Me.CheckBox26.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox26.Name = "CheckBox26"
        Me.CheckBox26.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox26.TabIndex = 25
        Me.CheckBox26.Text = "32"
        Me.CheckBox26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox26.UseVisualStyleBackColor = True
        '
        'CheckBox28
        '
        Me.CheckBox28.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox28.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox28.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox28.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox28.Location = New System.Drawing.Point(78, 150)
        Me.CheckBox28.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox28.Name = "CheckBox28"
        Me.CheckBox28.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox28.TabIndex = 27
        Me.CheckBox28.Text = "40"
        Me.CheckBox28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox28.UseVisualStyleBackColor = True
        '
        'CheckBox29
        '
        Me.CheckBox29.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox29.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox29.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox29.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox29.Location = New System.Drawing.Point(117, 150)
        Me.CheckBox29.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox29.Name = "CheckBox29"
        Me.CheckBox29.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox29.TabIndex = 28
        Me.CheckBox29.Text = "50"
        Me.CheckBox29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox29.UseVisualStyleBackColor = True
        '
        'CheckBox25
        '
        Me.CheckBox25.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox25.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox25.Location = New System.Drawing.Point(156, 120)
        Me.CheckBox25.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox25.Name = "CheckBox25"
        Me.CheckBox25.Size = New System.Drawing.Size(43, 30)
        Me.CheckBox25.TabIndex = 24
        Me.CheckBox25.Text = "30"
        Me.CheckBox25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox25.UseVisualStyleBackColor = True
        '
        'CheckBox24
        '
        Me.CheckBox24.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox24.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox24.Location = New System.Drawing.Point(117, 120)
        Me.CheckBox24.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox24.Name = "CheckBox24"
        Me.CheckBox24.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox24.TabIndex = 23
        Me.CheckBox24.Text = "25"
        Me.CheckBox24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox24.UseVisualStyleBackColor = True
        '
        'CheckBox23
        '
        Me.CheckBox23.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox23.Location = New System.Drawing.Point(78, 120)
        Me.CheckBox23.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox23.TabIndex = 22
        Me.CheckBox23.Text = "24"
        Me.CheckBox23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox23.UseVisualStyleBackColor = True
        '
        'CheckBox22
        '
        Me.CheckBox22.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox22.Location = New System.Drawing.Point(39, 120)
        Me.CheckBox22.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox22.TabIndex = 21
        Me.CheckBox22.Text = "23"
        Me.CheckBox22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox22.UseVisualStyleBackColor = True
        '
        'CheckBox21
        '
        Me.CheckBox21.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox21.Location = New System.Drawing.Point(0, 120)
        Me.CheckBox21.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox21.TabIndex = 20
        Me.CheckBox21.Text = "22"
        Me.CheckBox21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox21.UseVisualStyleBackColor = True
        '
        'CheckBox20
        '
        Me.CheckBox20.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox20.Location = New System.Drawing.Point(156, 90)
        Me.CheckBox20.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Size = New System.Drawing.Size(43, 30)
        Me.CheckBox20.TabIndex = 19
        Me.CheckBox20.Text = "21"
        Me.CheckBox20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox20.UseVisualStyleBackColor = True
        '
        'CheckBox19
        '
        Me.CheckBox19.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox19.Location = New System.Drawing.Point(117, 90)
        Me.CheckBox19.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox19.TabIndex = 18
        Me.CheckBox19.Text = "20"
        Me.CheckBox19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox19.UseVisualStyleBackColor = True
        '
        'CheckBox18
        '
        Me.CheckBox18.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox18.Location = New System.Drawing.Point(78, 90)
        Me.CheckBox18.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox18.TabIndex = 17
        Me.CheckBox18.Text = "19"
        Me.CheckBox18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox18.UseVisualStyleBackColor = True
        '
        'CheckBox17
        '
        Me.CheckBox17.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox17.Location = New System.Drawing.Point(39, 90)
        Me.CheckBox17.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox17.TabIndex = 16
        Me.CheckBox17.Text = "18"
        Me.CheckBox17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox17.UseVisualStyleBackColor = True
        '
        'CheckBox16
        '
        Me.CheckBox16.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox16.Location = New System.Drawing.Point(0, 90)
        Me.CheckBox16.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox16.TabIndex = 15
        Me.CheckBox16.Text = "17"
        Me.CheckBox16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox16.UseVisualStyleBackColor = True
        '
        'CheckBox15
        '
        Me.CheckBox15.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox15.Location = New System.Drawing.Point(156, 60)
        Me.CheckBox15.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(43, 30)
        Me.CheckBox15.TabIndex = 14
        Me.CheckBox15.Text = "16"
        Me.CheckBox15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox15.UseVisualStyleBackColor = True
        '
        'CheckBox14
        '
        Me.CheckBox14.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox14.Location = New System.Drawing.Point(117, 60)
        Me.CheckBox14.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox14.TabIndex = 13
        Me.CheckBox14.Text = "15"
        Me.CheckBox14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox14.UseVisualStyleBackColor = True
        '
        'CheckBox13
        '
        Me.CheckBox13.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox13.Location = New System.Drawing.Point(78, 60)
        Me.CheckBox13.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox13.TabIndex = 12
        Me.CheckBox13.Text = "14"
        Me.CheckBox13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox13.UseVisualStyleBackColor = True
        '
        'CheckBox12
        '
        Me.CheckBox12.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox12.Location = New System.Drawing.Point(39, 60)
        Me.CheckBox12.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox12.TabIndex = 11
        Me.CheckBox12.Text = "13"
        Me.CheckBox12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        Me.CheckBox11.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox11.Location = New System.Drawing.Point(0, 60)
        Me.CheckBox11.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox11.TabIndex = 10
        Me.CheckBox11.Text = "12"
        Me.CheckBox11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox10.Location = New System.Drawing.Point(156, 30)
        Me.CheckBox10.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(43, 30)
        Me.CheckBox10.TabIndex = 9
        Me.CheckBox10.Text = "11"
        Me.CheckBox10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox9.Location = New System.Drawing.Point(117, 30)
        Me.CheckBox9.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox9.TabIndex = 8
        Me.CheckBox9.Text = "10"
        Me.CheckBox9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox8.Location = New System.Drawing.Point(78, 30)
        Me.CheckBox8.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox8.TabIndex = 7
        Me.CheckBox8.Text = "9"
        Me.CheckBox8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox7.Location = New System.Drawing.Point(39, 30)
        Me.CheckBox7.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox7.TabIndex = 6
        Me.CheckBox7.Text = "8"
        Me.CheckBox7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox6.Location = New System.Drawing.Point(0, 30)
        Me.CheckBox6.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox6.TabIndex = 5
        Me.CheckBox6.Text = "7"
        Me.CheckBox6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox5.Location = New System.Drawing.Point(156, 0)
        Me.CheckBox5.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(43, 30)
        Me.CheckBox5.TabIndex = 4
        Me.CheckBox5.Text = "6"
        Me.CheckBox5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox4.Location = New System.Drawing.Point(117, 0)
        Me.CheckBox4.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox4.TabIndex = 3
        Me.CheckBox4.Text = "5"
        Me.CheckBox4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox3.Location = New System.Drawing.Point(78, 0)
        Me.CheckBox3.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox3.TabIndex = 2
        Me.CheckBox3.Text = "4"
        Me.CheckBox3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox2.Location = New System.Drawing.Point(39, 0)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Text = "3"
        Me.CheckBox2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(0, 0)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "2"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox31
        '
        Me.CheckBox31.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox31.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox31.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox31.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox31.Location = New System.Drawing.Point(0, 180)
        Me.CheckBox31.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox31.Name = "CheckBox31"
        Me.CheckBox31.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox31.TabIndex = 30
        Me.CheckBox31.Text = "70"
        Me.CheckBox31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox31.UseVisualStyleBackColor = True
        '
        'CheckBox32
        '
        Me.CheckBox32.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox32.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox32.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox32.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox32.Location = New System.Drawing.Point(39, 180)
        Me.CheckBox32.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox32.Name = "CheckBox32"
        Me.CheckBox32.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox32.TabIndex = 31
        Me.CheckBox32.Text = "75"
        Me.CheckBox32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox32.UseVisualStyleBackColor = True
        '
        'CheckBox33
        '
        Me.CheckBox33.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox33.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox33.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox33.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox33.Location = New System.Drawing.Point(78, 180)
        Me.CheckBox33.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox33.Name = "CheckBox33"
        Me.CheckBox33.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox33.TabIndex = 32
        Me.CheckBox33.Text = "100"
        Me.CheckBox33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox33.UseVisualStyleBackColor = True
        '
        'CheckBox34
        '
        Me.CheckBox34.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox34.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox34.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox34.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox34.Location = New System.Drawing.Point(117, 180)
        Me.CheckBox34.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox34.Name = "CheckBox34"
        Me.CheckBox34.Size = New System.Drawing.Size(39, 30)
        Me.CheckBox34.TabIndex = 33
        Me.CheckBox34.Text = "500"
        Me.CheckBox34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox34.UseVisualStyleBackColor = True
        '
        'CheckBox35
        '
        Me.CheckBox35.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox35.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox35.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox35.Location = New System.Drawing.Point(156, 180)
        Me.CheckBox35.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox35.Name = "CheckBox35"
        Me.CheckBox35.Size = New System.Drawing.Size(43, 30)
        Me.CheckBox35.TabIndex = 34
        Me.CheckBox35.Text = "1000"
        Me.CheckBox35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox35.UseVisualStyleBackColor = True
        '
        'EditorDenominatorsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(1)
        Me.MinimumSize = New System.Drawing.Size(200, 0)
        Me.Name = "EditorDenominatorsControl"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(205, 280)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox25 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox24 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox23 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox22 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox21 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox16 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents CheckBox30 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox27 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox26 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox28 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox29 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonClearAll As System.Windows.Forms.Button
    Friend WithEvents ButtonSelectAll As System.Windows.Forms.Button
    Friend WithEvents CheckBox31 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox32 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox33 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox34 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox35 As System.Windows.Forms.CheckBox

End Class
End Namespace
