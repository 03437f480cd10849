<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormGlobalMisc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MyRadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.MyRadPanelTitlesRadioButtons = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.MyRadRadioButtonTitlesHide = New ZallaLor.MathResourceStudio7.MyRadRadioButton()
        Me.MyRadRadioButtonTitlesShow = New ZallaLor.MathResourceStudio7.MyRadRadioButton()
        Me.MyRadRadioButtonTitlesNoChange = New ZallaLor.MathResourceStudio7.MyRadRadioButton()
        Me.MyRadPanelAnswerBankRadioButtons = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.MyRadRadioButtonAnswerBanksHide = New ZallaLor.MathResourceStudio7.MyRadRadioButton()
        Me.MyRadRadioButtonAnswerBanksShow = New ZallaLor.MathResourceStudio7.MyRadRadioButton()
        Me.MyRadRadioButtonAnswerBanksNoChange = New ZallaLor.MathResourceStudio7.MyRadRadioButton()
        Me.MyRadLabelTitles = New ZallaLor.MathResourceStudio7.MyRadLabel()
        Me.MyRadLabelAnswerBanks = New ZallaLor.MathResourceStudio7.MyRadLabel()
        Me.MyRadPanelFooter = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.ButtonCancel = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.ButtonOk = New ZallaLor.MathResourceStudio7.MyRadButton()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        CType(Me.MyRadPanelTitlesRadioButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanelTitlesRadioButtons.SuspendLayout()
        CType(Me.MyRadRadioButtonTitlesHide, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadRadioButtonTitlesShow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadRadioButtonTitlesNoChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanelAnswerBankRadioButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanelAnswerBankRadioButtons.SuspendLayout()
        CType(Me.MyRadRadioButtonAnswerBanksHide, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadRadioButtonAnswerBanksShow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadRadioButtonAnswerBanksNoChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadLabelTitles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadLabelAnswerBanks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanelFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanelFooter.SuspendLayout()
        CType(Me.ButtonCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonOk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.White
        Me.MyRadPanel1.Controls.Add(Me.MyRadPanelTitlesRadioButtons)
        Me.MyRadPanel1.Controls.Add(Me.MyRadPanelAnswerBankRadioButtons)
        Me.MyRadPanel1.Controls.Add(Me.MyRadLabelTitles)
        Me.MyRadPanel1.Controls.Add(Me.MyRadLabelAnswerBanks)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 0)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(487, 418)
        Me.MyRadPanel1.TabIndex = 0
        '
        'MyRadPanelTitlesRadioButtons
        '
        Me.MyRadPanelTitlesRadioButtons.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanelTitlesRadioButtons.Controls.Add(Me.MyRadRadioButtonTitlesHide)
        Me.MyRadPanelTitlesRadioButtons.Controls.Add(Me.MyRadRadioButtonTitlesShow)
        Me.MyRadPanelTitlesRadioButtons.Controls.Add(Me.MyRadRadioButtonTitlesNoChange)
        Me.MyRadPanelTitlesRadioButtons.Location = New System.Drawing.Point(66, 201)
        Me.MyRadPanelTitlesRadioButtons.Name = "MyRadPanelTitlesRadioButtons"
        Me.MyRadPanelTitlesRadioButtons.RootElement.EnableElementShadow = False
        Me.MyRadPanelTitlesRadioButtons.Size = New System.Drawing.Size(118, 72)
        Me.MyRadPanelTitlesRadioButtons.TabIndex = 9
        '
        'MyRadRadioButtonTitlesHide
        '
        Me.MyRadRadioButtonTitlesHide.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadRadioButtonTitlesHide.Location = New System.Drawing.Point(0, 44)
        Me.MyRadRadioButtonTitlesHide.Name = "MyRadRadioButtonTitlesHide"
        Me.MyRadRadioButtonTitlesHide.Size = New System.Drawing.Size(118, 18)
        Me.MyRadRadioButtonTitlesHide.TabIndex = 8
        Me.MyRadRadioButtonTitlesHide.TabStop = False
        Me.MyRadRadioButtonTitlesHide.Text = "Hide All"
        '
        'MyRadRadioButtonTitlesShow
        '
        Me.MyRadRadioButtonTitlesShow.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadRadioButtonTitlesShow.Location = New System.Drawing.Point(0, 22)
        Me.MyRadRadioButtonTitlesShow.Name = "MyRadRadioButtonTitlesShow"
        Me.MyRadRadioButtonTitlesShow.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.MyRadRadioButtonTitlesShow.Size = New System.Drawing.Size(118, 22)
        Me.MyRadRadioButtonTitlesShow.TabIndex = 7
        Me.MyRadRadioButtonTitlesShow.TabStop = False
        Me.MyRadRadioButtonTitlesShow.Text = "Show All"
        '
        'MyRadRadioButtonTitlesNoChange
        '
        Me.MyRadRadioButtonTitlesNoChange.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MyRadRadioButtonTitlesNoChange.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadRadioButtonTitlesNoChange.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyRadRadioButtonTitlesNoChange.Location = New System.Drawing.Point(0, 0)
        Me.MyRadRadioButtonTitlesNoChange.Name = "MyRadRadioButtonTitlesNoChange"
        Me.MyRadRadioButtonTitlesNoChange.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.MyRadRadioButtonTitlesNoChange.Size = New System.Drawing.Size(118, 22)
        Me.MyRadRadioButtonTitlesNoChange.TabIndex = 6
        Me.MyRadRadioButtonTitlesNoChange.Text = "No Change"
        Me.MyRadRadioButtonTitlesNoChange.ToggleState = Telerik.WinControls.Enumerations.ToggleState.[On]
        '
        'MyRadPanelAnswerBankRadioButtons
        '
        Me.MyRadPanelAnswerBankRadioButtons.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanelAnswerBankRadioButtons.Controls.Add(Me.MyRadRadioButtonAnswerBanksHide)
        Me.MyRadPanelAnswerBankRadioButtons.Controls.Add(Me.MyRadRadioButtonAnswerBanksShow)
        Me.MyRadPanelAnswerBankRadioButtons.Controls.Add(Me.MyRadRadioButtonAnswerBanksNoChange)
        Me.MyRadPanelAnswerBankRadioButtons.Location = New System.Drawing.Point(66, 62)
        Me.MyRadPanelAnswerBankRadioButtons.Name = "MyRadPanelAnswerBankRadioButtons"
        Me.MyRadPanelAnswerBankRadioButtons.RootElement.EnableElementShadow = False
        Me.MyRadPanelAnswerBankRadioButtons.Size = New System.Drawing.Size(121, 69)
        Me.MyRadPanelAnswerBankRadioButtons.TabIndex = 2
        '
        'MyRadRadioButtonAnswerBanksHide
        '
        Me.MyRadRadioButtonAnswerBanksHide.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadRadioButtonAnswerBanksHide.Location = New System.Drawing.Point(0, 44)
        Me.MyRadRadioButtonAnswerBanksHide.Name = "MyRadRadioButtonAnswerBanksHide"
        Me.MyRadRadioButtonAnswerBanksHide.Size = New System.Drawing.Size(121, 18)
        Me.MyRadRadioButtonAnswerBanksHide.TabIndex = 5
        Me.MyRadRadioButtonAnswerBanksHide.TabStop = False
        Me.MyRadRadioButtonAnswerBanksHide.Text = "Hide All"
        '
        'MyRadRadioButtonAnswerBanksShow
        '
        Me.MyRadRadioButtonAnswerBanksShow.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadRadioButtonAnswerBanksShow.Location = New System.Drawing.Point(0, 22)
        Me.MyRadRadioButtonAnswerBanksShow.Name = "MyRadRadioButtonAnswerBanksShow"
        Me.MyRadRadioButtonAnswerBanksShow.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.MyRadRadioButtonAnswerBanksShow.Size = New System.Drawing.Size(121, 22)
        Me.MyRadRadioButtonAnswerBanksShow.TabIndex = 4
        Me.MyRadRadioButtonAnswerBanksShow.TabStop = False
        Me.MyRadRadioButtonAnswerBanksShow.Text = "Show All"
        '
        'MyRadRadioButtonAnswerBanksNoChange
        '
        Me.MyRadRadioButtonAnswerBanksNoChange.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MyRadRadioButtonAnswerBanksNoChange.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadRadioButtonAnswerBanksNoChange.Location = New System.Drawing.Point(0, 0)
        Me.MyRadRadioButtonAnswerBanksNoChange.Name = "MyRadRadioButtonAnswerBanksNoChange"
        Me.MyRadRadioButtonAnswerBanksNoChange.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.MyRadRadioButtonAnswerBanksNoChange.Size = New System.Drawing.Size(121, 22)
        Me.MyRadRadioButtonAnswerBanksNoChange.TabIndex = 3
        Me.MyRadRadioButtonAnswerBanksNoChange.Text = "No Change"
        Me.MyRadRadioButtonAnswerBanksNoChange.ToggleState = Telerik.WinControls.Enumerations.ToggleState.[On]
        '
        'MyRadLabelTitles
        '
        Me.MyRadLabelTitles.ImageAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.MyRadLabelTitles.Location = New System.Drawing.Point(28, 163)
        Me.MyRadLabelTitles.Name = "MyRadLabelTitles"
        Me.MyRadLabelTitles.Size = New System.Drawing.Size(94, 18)
        Me.MyRadLabelTitles.TabIndex = 2
        Me.MyRadLabelTitles.Text = "Exercise Set Titles"
        '
        'MyRadLabelAnswerBanks
        '
        Me.MyRadLabelAnswerBanks.ImageAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.MyRadLabelAnswerBanks.Location = New System.Drawing.Point(28, 26)
        Me.MyRadLabelAnswerBanks.Name = "MyRadLabelAnswerBanks"
        Me.MyRadLabelAnswerBanks.Size = New System.Drawing.Size(136, 18)
        Me.MyRadLabelAnswerBanks.TabIndex = 0
        Me.MyRadLabelAnswerBanks.Text = "Exercise Set Answer Banks"
        '
        'MyRadPanelFooter
        '
        Me.MyRadPanelFooter.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanelFooter.Controls.Add(Me.ButtonCancel)
        Me.MyRadPanelFooter.Controls.Add(Me.ButtonOk)
        Me.MyRadPanelFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MyRadPanelFooter.Location = New System.Drawing.Point(0, 418)
        Me.MyRadPanelFooter.Name = "MyRadPanelFooter"
        Me.MyRadPanelFooter.RootElement.EnableElementShadow = False
        Me.MyRadPanelFooter.Size = New System.Drawing.Size(487, 58)
        Me.MyRadPanelFooter.TabIndex = 1
        CType(Me.MyRadPanelFooter.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.MyRadPanelFooter.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.MyRadPanelFooter.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 1.0!
        CType(Me.MyRadPanelFooter.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.MyRadPanelFooter.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0!
        CType(Me.MyRadPanelFooter.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.DisabledImage = Nothing
        Me.ButtonCancel.EnabledImage = Nothing
        Me.ButtonCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCancel.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.ButtonCancel.ImageName = ""
        Me.ButtonCancel.ImageSize = 16
        Me.ButtonCancel.IsDisabled = False
        Me.ButtonCancel.Location = New System.Drawing.Point(359, 15)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.ButtonCancel.TabIndex = 13
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.ThemeName = "Office2013Light"
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.DisabledImage = Nothing
        Me.ButtonOk.EnabledImage = Nothing
        Me.ButtonOk.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOk.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.ButtonOk.ImageName = ""
        Me.ButtonOk.ImageSize = 16
        Me.ButtonOk.IsDisabled = False
        Me.ButtonOk.Location = New System.Drawing.Point(192, 15)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(161, 24)
        Me.ButtonOk.TabIndex = 12
        Me.ButtonOk.Text = "&Apply Changes"
        Me.ButtonOk.ThemeName = "Office2013Light"
        '
        'FormGlobalMisc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(487, 476)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.MyRadPanelFooter)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormGlobalMisc"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Global Miscellaneous Changes"
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        Me.MyRadPanel1.PerformLayout()
        CType(Me.MyRadPanelTitlesRadioButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanelTitlesRadioButtons.ResumeLayout(False)
        Me.MyRadPanelTitlesRadioButtons.PerformLayout()
        CType(Me.MyRadRadioButtonTitlesHide, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadRadioButtonTitlesShow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadRadioButtonTitlesNoChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanelAnswerBankRadioButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanelAnswerBankRadioButtons.ResumeLayout(False)
        Me.MyRadPanelAnswerBankRadioButtons.PerformLayout()
        CType(Me.MyRadRadioButtonAnswerBanksHide, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadRadioButtonAnswerBanksShow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadRadioButtonAnswerBanksNoChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadLabelTitles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadLabelAnswerBanks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanelFooter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanelFooter.ResumeLayout(False)
        CType(Me.ButtonCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonOk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MyRadPanel1 As ZallaLor.MathResourceStudio7.MyRadPanel
    Friend WithEvents MyRadPanelFooter As MyRadPanel
    Friend WithEvents ButtonCancel As MyRadButton
    Friend WithEvents ButtonOk As MyRadButton
    Friend WithEvents MyRadLabelAnswerBanks As MyRadLabel
    Friend WithEvents MyRadLabelTitles As MyRadLabel
    Friend WithEvents MyRadRadioButtonTitlesHide As MyRadRadioButton
    Friend WithEvents MyRadRadioButtonTitlesShow As MyRadRadioButton
    Friend WithEvents MyRadRadioButtonTitlesNoChange As MyRadRadioButton
    Friend WithEvents MyRadRadioButtonAnswerBanksHide As MyRadRadioButton
    Friend WithEvents MyRadRadioButtonAnswerBanksShow As MyRadRadioButton
    Friend WithEvents MyRadRadioButtonAnswerBanksNoChange As MyRadRadioButton
    Friend WithEvents MyRadPanelTitlesRadioButtons As MyRadPanel
    Friend WithEvents MyRadPanelAnswerBankRadioButtons As MyRadPanel
End Class
