<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeConversionSelector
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
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.CheckBoxYW = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxYD = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxYH = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxYM = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxYS = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxWY = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxWD = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxWH = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxWM = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxWS = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxDY = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxDW = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxDH = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxDM = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxDS = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxHY = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxHW = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxHD = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxHM = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxHS = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxMY = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxMW = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxMD = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxMH = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxMS = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxSY = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxSW = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxSD = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxSH = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxSM = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxSelectAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(395, 341)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(301, 341)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.CheckBoxSelectAll)
        Me.PanelEx1.Controls.Add(Me.CheckBoxYW)
        Me.PanelEx1.Controls.Add(Me.CheckBoxYD)
        Me.PanelEx1.Controls.Add(Me.CheckBoxYH)
        Me.PanelEx1.Controls.Add(Me.CheckBoxYM)
        Me.PanelEx1.Controls.Add(Me.CheckBoxYS)
        Me.PanelEx1.Controls.Add(Me.CheckBoxWY)
        Me.PanelEx1.Controls.Add(Me.CheckBoxWD)
        Me.PanelEx1.Controls.Add(Me.CheckBoxWH)
        Me.PanelEx1.Controls.Add(Me.CheckBoxWM)
        Me.PanelEx1.Controls.Add(Me.CheckBoxWS)
        Me.PanelEx1.Controls.Add(Me.CheckBoxDY)
        Me.PanelEx1.Controls.Add(Me.CheckBoxDW)
        Me.PanelEx1.Controls.Add(Me.CheckBoxDH)
        Me.PanelEx1.Controls.Add(Me.CheckBoxDM)
        Me.PanelEx1.Controls.Add(Me.CheckBoxDS)
        Me.PanelEx1.Controls.Add(Me.CheckBoxHY)
        Me.PanelEx1.Controls.Add(Me.CheckBoxHW)
        Me.PanelEx1.Controls.Add(Me.CheckBoxHD)
        Me.PanelEx1.Controls.Add(Me.CheckBoxHM)
        Me.PanelEx1.Controls.Add(Me.CheckBoxHS)
        Me.PanelEx1.Controls.Add(Me.CheckBoxMY)
        Me.PanelEx1.Controls.Add(Me.CheckBoxMW)
        Me.PanelEx1.Controls.Add(Me.CheckBoxMD)
        Me.PanelEx1.Controls.Add(Me.CheckBoxMH)
        Me.PanelEx1.Controls.Add(Me.CheckBoxMS)
        Me.PanelEx1.Controls.Add(Me.CheckBoxSY)
        Me.PanelEx1.Controls.Add(Me.CheckBoxSW)
        Me.PanelEx1.Controls.Add(Me.CheckBoxSD)
        Me.PanelEx1.Controls.Add(Me.CheckBoxSH)
        Me.PanelEx1.Controls.Add(Me.CheckBoxSM)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx1.Location = New System.Drawing.Point(8, 8)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelEx1.Size = New System.Drawing.Size(474, 323)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        '
        'CheckBoxYW
        '
        Me.CheckBoxYW.AutoSize = True
        '
        '
        '
        Me.CheckBoxYW.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxYW.Location = New System.Drawing.Point(334, 287)
        Me.CheckBoxYW.Name = "CheckBoxYW"
        Me.CheckBoxYW.Size = New System.Drawing.Size(103, 18)
        Me.CheckBoxYW.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxYW.TabIndex = 30
        Me.CheckBoxYW.Text = "Years to Weeks"
        '
        'CheckBoxYD
        '
        Me.CheckBoxYD.AutoSize = True
        '
        '
        '
        Me.CheckBoxYD.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxYD.Location = New System.Drawing.Point(334, 263)
        Me.CheckBoxYD.Name = "CheckBoxYD"
        Me.CheckBoxYD.Size = New System.Drawing.Size(94, 18)
        Me.CheckBoxYD.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxYD.TabIndex = 29
        Me.CheckBoxYD.Text = "Years to Days"
        '
        'CheckBoxYH
        '
        Me.CheckBoxYH.AutoSize = True
        '
        '
        '
        Me.CheckBoxYH.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxYH.Location = New System.Drawing.Point(334, 239)
        Me.CheckBoxYH.Name = "CheckBoxYH"
        Me.CheckBoxYH.Size = New System.Drawing.Size(100, 18)
        Me.CheckBoxYH.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxYH.TabIndex = 28
        Me.CheckBoxYH.Text = "Years to Hours"
        '
        'CheckBoxYM
        '
        Me.CheckBoxYM.AutoSize = True
        '
        '
        '
        Me.CheckBoxYM.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxYM.Location = New System.Drawing.Point(334, 215)
        Me.CheckBoxYM.Name = "CheckBoxYM"
        Me.CheckBoxYM.Size = New System.Drawing.Size(111, 18)
        Me.CheckBoxYM.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxYM.TabIndex = 27
        Me.CheckBoxYM.Text = "Years to Minutes"
        '
        'CheckBoxYS
        '
        Me.CheckBoxYS.AutoSize = True
        '
        '
        '
        Me.CheckBoxYS.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxYS.Location = New System.Drawing.Point(334, 191)
        Me.CheckBoxYS.Name = "CheckBoxYS"
        Me.CheckBoxYS.Size = New System.Drawing.Size(113, 18)
        Me.CheckBoxYS.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxYS.TabIndex = 26
        Me.CheckBoxYS.Text = "Years to Seconds"
        '
        'CheckBoxWY
        '
        Me.CheckBoxWY.AutoSize = True
        '
        '
        '
        Me.CheckBoxWY.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxWY.Location = New System.Drawing.Point(172, 287)
        Me.CheckBoxWY.Name = "CheckBoxWY"
        Me.CheckBoxWY.Size = New System.Drawing.Size(103, 18)
        Me.CheckBoxWY.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxWY.TabIndex = 25
        Me.CheckBoxWY.Text = "Weeks to Years"
        '
        'CheckBoxWD
        '
        Me.CheckBoxWD.AutoSize = True
        '
        '
        '
        Me.CheckBoxWD.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxWD.Location = New System.Drawing.Point(172, 263)
        Me.CheckBoxWD.Name = "CheckBoxWD"
        Me.CheckBoxWD.Size = New System.Drawing.Size(100, 18)
        Me.CheckBoxWD.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxWD.TabIndex = 24
        Me.CheckBoxWD.Text = "Weeks to Days"
        '
        'CheckBoxWH
        '
        Me.CheckBoxWH.AutoSize = True
        '
        '
        '
        Me.CheckBoxWH.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxWH.Location = New System.Drawing.Point(172, 239)
        Me.CheckBoxWH.Name = "CheckBoxWH"
        Me.CheckBoxWH.Size = New System.Drawing.Size(107, 18)
        Me.CheckBoxWH.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxWH.TabIndex = 23
        Me.CheckBoxWH.Text = "Weeks to Hours"
        '
        'CheckBoxWM
        '
        Me.CheckBoxWM.AutoSize = True
        '
        '
        '
        Me.CheckBoxWM.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxWM.Location = New System.Drawing.Point(172, 215)
        Me.CheckBoxWM.Name = "CheckBoxWM"
        Me.CheckBoxWM.Size = New System.Drawing.Size(118, 18)
        Me.CheckBoxWM.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxWM.TabIndex = 22
        Me.CheckBoxWM.Text = "Weeks to Minutes"
        '
        'CheckBoxWS
        '
        Me.CheckBoxWS.AutoSize = True
        '
        '
        '
        Me.CheckBoxWS.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxWS.Location = New System.Drawing.Point(172, 191)
        Me.CheckBoxWS.Name = "CheckBoxWS"
        Me.CheckBoxWS.Size = New System.Drawing.Size(119, 18)
        Me.CheckBoxWS.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxWS.TabIndex = 21
        Me.CheckBoxWS.Text = "Weeks to Seconds"
        '
        'CheckBoxDY
        '
        Me.CheckBoxDY.AutoSize = True
        '
        '
        '
        Me.CheckBoxDY.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxDY.Location = New System.Drawing.Point(15, 287)
        Me.CheckBoxDY.Name = "CheckBoxDY"
        Me.CheckBoxDY.Size = New System.Drawing.Size(94, 18)
        Me.CheckBoxDY.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxDY.TabIndex = 20
        Me.CheckBoxDY.Text = "Days to Years"
        '
        'CheckBoxDW
        '
        Me.CheckBoxDW.AutoSize = True
        '
        '
        '
        Me.CheckBoxDW.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxDW.Location = New System.Drawing.Point(15, 263)
        Me.CheckBoxDW.Name = "CheckBoxDW"
        Me.CheckBoxDW.Size = New System.Drawing.Size(100, 18)
        Me.CheckBoxDW.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxDW.TabIndex = 19
        Me.CheckBoxDW.Text = "Days to Weeks"
        '
        'CheckBoxDH
        '
        Me.CheckBoxDH.AutoSize = True
        '
        '
        '
        Me.CheckBoxDH.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxDH.Location = New System.Drawing.Point(15, 239)
        Me.CheckBoxDH.Name = "CheckBoxDH"
        Me.CheckBoxDH.Size = New System.Drawing.Size(97, 18)
        Me.CheckBoxDH.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxDH.TabIndex = 18
        Me.CheckBoxDH.Text = "Days to Hours"
        '
        'CheckBoxDM
        '
        Me.CheckBoxDM.AutoSize = True
        '
        '
        '
        Me.CheckBoxDM.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxDM.Location = New System.Drawing.Point(15, 215)
        Me.CheckBoxDM.Name = "CheckBoxDM"
        Me.CheckBoxDM.Size = New System.Drawing.Size(108, 18)
        Me.CheckBoxDM.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxDM.TabIndex = 17
        Me.CheckBoxDM.Text = "Days to Minutes"
        '
        'CheckBoxDS
        '
        Me.CheckBoxDS.AutoSize = True
        '
        '
        '
        Me.CheckBoxDS.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxDS.Location = New System.Drawing.Point(15, 191)
        Me.CheckBoxDS.Name = "CheckBoxDS"
        Me.CheckBoxDS.Size = New System.Drawing.Size(110, 18)
        Me.CheckBoxDS.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxDS.TabIndex = 16
        Me.CheckBoxDS.Text = "Days to Seconds"
        '
        'CheckBoxHY
        '
        Me.CheckBoxHY.AutoSize = True
        '
        '
        '
        Me.CheckBoxHY.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxHY.Location = New System.Drawing.Point(334, 146)
        Me.CheckBoxHY.Name = "CheckBoxHY"
        Me.CheckBoxHY.Size = New System.Drawing.Size(100, 18)
        Me.CheckBoxHY.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxHY.TabIndex = 15
        Me.CheckBoxHY.Text = "Hours to Years"
        '
        'CheckBoxHW
        '
        Me.CheckBoxHW.AutoSize = True
        '
        '
        '
        Me.CheckBoxHW.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxHW.Location = New System.Drawing.Point(334, 122)
        Me.CheckBoxHW.Name = "CheckBoxHW"
        Me.CheckBoxHW.Size = New System.Drawing.Size(107, 18)
        Me.CheckBoxHW.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxHW.TabIndex = 14
        Me.CheckBoxHW.Text = "Hours to Weeks"
        '
        'CheckBoxHD
        '
        Me.CheckBoxHD.AutoSize = True
        '
        '
        '
        Me.CheckBoxHD.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxHD.Location = New System.Drawing.Point(334, 98)
        Me.CheckBoxHD.Name = "CheckBoxHD"
        Me.CheckBoxHD.Size = New System.Drawing.Size(97, 18)
        Me.CheckBoxHD.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxHD.TabIndex = 13
        Me.CheckBoxHD.Text = "Hours to Days"
        '
        'CheckBoxHM
        '
        Me.CheckBoxHM.AutoSize = True
        '
        '
        '
        Me.CheckBoxHM.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxHM.Location = New System.Drawing.Point(334, 74)
        Me.CheckBoxHM.Name = "CheckBoxHM"
        Me.CheckBoxHM.Size = New System.Drawing.Size(114, 18)
        Me.CheckBoxHM.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxHM.TabIndex = 12
        Me.CheckBoxHM.Text = "Hours to Minutes"
        '
        'CheckBoxHS
        '
        Me.CheckBoxHS.AutoSize = True
        '
        '
        '
        Me.CheckBoxHS.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxHS.Location = New System.Drawing.Point(334, 50)
        Me.CheckBoxHS.Name = "CheckBoxHS"
        Me.CheckBoxHS.Size = New System.Drawing.Size(116, 18)
        Me.CheckBoxHS.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxHS.TabIndex = 11
        Me.CheckBoxHS.Text = "Hours to Seconds"
        '
        'CheckBoxMY
        '
        Me.CheckBoxMY.AutoSize = True
        '
        '
        '
        Me.CheckBoxMY.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxMY.Location = New System.Drawing.Point(172, 146)
        Me.CheckBoxMY.Name = "CheckBoxMY"
        Me.CheckBoxMY.Size = New System.Drawing.Size(111, 18)
        Me.CheckBoxMY.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxMY.TabIndex = 10
        Me.CheckBoxMY.Text = "Minutes to Years"
        '
        'CheckBoxMW
        '
        Me.CheckBoxMW.AutoSize = True
        '
        '
        '
        Me.CheckBoxMW.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxMW.Location = New System.Drawing.Point(172, 122)
        Me.CheckBoxMW.Name = "CheckBoxMW"
        Me.CheckBoxMW.Size = New System.Drawing.Size(118, 18)
        Me.CheckBoxMW.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxMW.TabIndex = 9
        Me.CheckBoxMW.Text = "Minutes to Weeks"
        '
        'CheckBoxMD
        '
        Me.CheckBoxMD.AutoSize = True
        '
        '
        '
        Me.CheckBoxMD.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxMD.Location = New System.Drawing.Point(172, 98)
        Me.CheckBoxMD.Name = "CheckBoxMD"
        Me.CheckBoxMD.Size = New System.Drawing.Size(108, 18)
        Me.CheckBoxMD.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxMD.TabIndex = 8
        Me.CheckBoxMD.Text = "Minutes to Days"
        '
        'CheckBoxMH
        '
        Me.CheckBoxMH.AutoSize = True
        '
        '
        '
        Me.CheckBoxMH.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxMH.Location = New System.Drawing.Point(172, 74)
        Me.CheckBoxMH.Name = "CheckBoxMH"
        Me.CheckBoxMH.Size = New System.Drawing.Size(114, 18)
        Me.CheckBoxMH.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxMH.TabIndex = 7
        Me.CheckBoxMH.Text = "Minutes to Hours"
        '
        'CheckBoxMS
        '
        Me.CheckBoxMS.AutoSize = True
        '
        '
        '
        Me.CheckBoxMS.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxMS.Location = New System.Drawing.Point(172, 50)
        Me.CheckBoxMS.Name = "CheckBoxMS"
        Me.CheckBoxMS.Size = New System.Drawing.Size(127, 18)
        Me.CheckBoxMS.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxMS.TabIndex = 6
        Me.CheckBoxMS.Text = "Minutes to Seconds"
        '
        'CheckBoxSY
        '
        Me.CheckBoxSY.AutoSize = True
        '
        '
        '
        Me.CheckBoxSY.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxSY.Location = New System.Drawing.Point(15, 146)
        Me.CheckBoxSY.Name = "CheckBoxSY"
        Me.CheckBoxSY.Size = New System.Drawing.Size(113, 18)
        Me.CheckBoxSY.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxSY.TabIndex = 5
        Me.CheckBoxSY.Text = "Seconds to Years"
        '
        'CheckBoxSW
        '
        Me.CheckBoxSW.AutoSize = True
        '
        '
        '
        Me.CheckBoxSW.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxSW.Location = New System.Drawing.Point(15, 122)
        Me.CheckBoxSW.Name = "CheckBoxSW"
        Me.CheckBoxSW.Size = New System.Drawing.Size(119, 18)
        Me.CheckBoxSW.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxSW.TabIndex = 4
        Me.CheckBoxSW.Text = "Seconds to Weeks"
        '
        'CheckBoxSD
        '
        Me.CheckBoxSD.AutoSize = True
        '
        '
        '
        Me.CheckBoxSD.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxSD.Location = New System.Drawing.Point(15, 98)
        Me.CheckBoxSD.Name = "CheckBoxSD"
        Me.CheckBoxSD.Size = New System.Drawing.Size(110, 18)
        Me.CheckBoxSD.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxSD.TabIndex = 3
        Me.CheckBoxSD.Text = "Seconds to Days"
        '
        'CheckBoxSH
        '
        Me.CheckBoxSH.AutoSize = True
        '
        '
        '
        Me.CheckBoxSH.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxSH.Location = New System.Drawing.Point(15, 74)
        Me.CheckBoxSH.Name = "CheckBoxSH"
        Me.CheckBoxSH.Size = New System.Drawing.Size(116, 18)
        Me.CheckBoxSH.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxSH.TabIndex = 2
        Me.CheckBoxSH.Text = "Seconds to Hours"
        '
        'CheckBoxSM
        '
        Me.CheckBoxSM.AutoSize = True
        '
        '
        '
        Me.CheckBoxSM.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxSM.Location = New System.Drawing.Point(15, 50)
        Me.CheckBoxSM.Name = "CheckBoxSM"
        Me.CheckBoxSM.Size = New System.Drawing.Size(127, 18)
        Me.CheckBoxSM.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxSM.TabIndex = 1
        Me.CheckBoxSM.Text = "Seconds to Minutes"
        '
        'CheckBoxSelectAll
        '
        Me.CheckBoxSelectAll.AutoSize = True
        '
        '
        '
        Me.CheckBoxSelectAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxSelectAll.Location = New System.Drawing.Point(15, 11)
        Me.CheckBoxSelectAll.Name = "CheckBoxSelectAll"
        Me.CheckBoxSelectAll.Size = New System.Drawing.Size(69, 18)
        Me.CheckBoxSelectAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxSelectAll.TabIndex = 0
        Me.CheckBoxSelectAll.Text = "Select all"
        '
        'TimeConversionSelector
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(490, 380)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TimeConversionSelector"
        Me.Padding = New System.Windows.Forms.Padding(8, 8, 8, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Time Conversions"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents CheckBoxSM As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxSY As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxSW As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxSD As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxSH As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxYW As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxYD As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxYH As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxYM As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxYS As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxWY As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxWD As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxWH As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxWM As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxWS As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxDY As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxDW As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxDH As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxDM As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxDS As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxHY As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxHW As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxHD As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxHM As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxHS As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxMY As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxMW As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxMD As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxMH As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxMS As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxSelectAll As DevComponents.DotNetBar.Controls.CheckBoxX

End Class
