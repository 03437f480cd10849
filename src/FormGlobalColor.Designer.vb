<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGlobalColor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.MyRadPanelGrid = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.MyRadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.RadLabelHelp = New Telerik.WinControls.UI.RadLabel()
        Me.MyRadButtonApplySelected = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.MyRadButtonApplyAll = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.RadCheckBoxSelectAll = New Telerik.WinControls.UI.RadCheckBox()
        Me.RadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.LabelPreview = New ZallaLor.MathResourceStudio7.MyRadLabel()
        Me.RadLabel1 = New ZallaLor.MathResourceStudio7.MyRadLabel()
        Me.RadLabel2 = New ZallaLor.MathResourceStudio7.MyRadLabel()
        Me.RadColorBox1 = New Telerik.WinControls.UI.RadColorBox()
        Me.PanelFooter = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.ButtonCancel = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.ButtonOk = New ZallaLor.MathResourceStudio7.MyRadButton()
        CType(Me.MyRadPanelGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        CType(Me.RadLabelHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadButtonApplySelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadButtonApplyAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadCheckBoxSelectAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadPanel1.SuspendLayout()
        CType(Me.LabelPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadColorBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelFooter.SuspendLayout()
        CType(Me.ButtonCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonOk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SuperTooltip1
        '
        '
        '
        '
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, CType(18, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.HoverDelayMultiplier = 0
        Me.SuperTooltip1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(500, 24)
        Me.SuperTooltip1.ShowTooltipImmediately = True
        Me.SuperTooltip1.TooltipDuration = 60
        '
        'MyRadPanelGrid
        '
        Me.MyRadPanelGrid.BackColor = System.Drawing.Color.White
        Me.MyRadPanelGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyRadPanelGrid.Location = New System.Drawing.Point(0, 211)
        Me.MyRadPanelGrid.Name = "MyRadPanelGrid"
        Me.MyRadPanelGrid.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.MyRadPanelGrid.RootElement.EnableElementShadow = False
        Me.MyRadPanelGrid.Size = New System.Drawing.Size(519, 192)
        Me.MyRadPanelGrid.TabIndex = 11
        CType(Me.MyRadPanelGrid.GetChildAt(0), Telerik.WinControls.UI.RadPanelElement).Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        CType(Me.MyRadPanelGrid.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.MyRadPanelGrid.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0!
        CType(Me.MyRadPanelGrid.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 1.0!
        CType(Me.MyRadPanelGrid.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0!
        CType(Me.MyRadPanelGrid.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 1.0!
        CType(Me.MyRadPanelGrid.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.White
        Me.MyRadPanel1.Controls.Add(Me.RadLabelHelp)
        Me.MyRadPanel1.Controls.Add(Me.MyRadButtonApplySelected)
        Me.MyRadPanel1.Controls.Add(Me.MyRadButtonApplyAll)
        Me.MyRadPanel1.Controls.Add(Me.RadCheckBoxSelectAll)
        Me.MyRadPanel1.Controls.Add(Me.RadPanel1)
        Me.MyRadPanel1.Controls.Add(Me.RadLabel1)
        Me.MyRadPanel1.Controls.Add(Me.RadLabel2)
        Me.MyRadPanel1.Controls.Add(Me.RadColorBox1)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 0)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(519, 211)
        Me.MyRadPanel1.TabIndex = 10
        '
        'RadLabelHelp
        '
        Me.RadLabelHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadLabelHelp.Image = My.Resources.Resources.Help_24x24_scale_100
        Me.RadLabelHelp.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadLabelHelp.Location = New System.Drawing.Point(481, 15)
        Me.RadLabelHelp.Name = "RadLabelHelp"
        Me.RadLabelHelp.Size = New System.Drawing.Size(26, 26)
        Me.RadLabelHelp.TabIndex = 25
        Me.RadLabelHelp.Tag = "Help"
        '
        'MyRadButtonApplySelected
        '
        Me.MyRadButtonApplySelected.DisabledImage = Nothing
        Me.MyRadButtonApplySelected.EnabledImage = Nothing
        Me.MyRadButtonApplySelected.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyRadButtonApplySelected.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.MyRadButtonApplySelected.ImageName = ""
        Me.MyRadButtonApplySelected.ImageSize = 16
        Me.MyRadButtonApplySelected.IsDisabled = False
        Me.MyRadButtonApplySelected.Location = New System.Drawing.Point(273, 132)
        Me.MyRadButtonApplySelected.Name = "MyRadButtonApplySelected"
        Me.MyRadButtonApplySelected.Size = New System.Drawing.Size(180, 30)
        Me.MyRadButtonApplySelected.TabIndex = 3
        Me.MyRadButtonApplySelected.Text = "Apply Color to &Selected Items"
        Me.MyRadButtonApplySelected.ThemeName = "Office2013Light"
        '
        'MyRadButtonApplyAll
        '
        Me.MyRadButtonApplyAll.DisabledImage = Nothing
        Me.MyRadButtonApplyAll.EnabledImage = Nothing
        Me.MyRadButtonApplyAll.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyRadButtonApplyAll.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.MyRadButtonApplyAll.ImageName = ""
        Me.MyRadButtonApplyAll.ImageSize = 16
        Me.MyRadButtonApplyAll.IsDisabled = False
        Me.MyRadButtonApplyAll.Location = New System.Drawing.Point(76, 132)
        Me.MyRadButtonApplyAll.Name = "MyRadButtonApplyAll"
        Me.MyRadButtonApplyAll.Size = New System.Drawing.Size(180, 30)
        Me.MyRadButtonApplyAll.TabIndex = 2
        Me.MyRadButtonApplyAll.Text = "Apply Color to &All Items"
        Me.MyRadButtonApplyAll.ThemeName = "Office2013Light"
        '
        'RadCheckBoxSelectAll
        '
        Me.RadCheckBoxSelectAll.Location = New System.Drawing.Point(12, 181)
        Me.RadCheckBoxSelectAll.Name = "RadCheckBoxSelectAll"
        Me.RadCheckBoxSelectAll.Size = New System.Drawing.Size(97, 18)
        Me.RadCheckBoxSelectAll.TabIndex = 4
        Me.RadCheckBoxSelectAll.Text = "&Select all items"
        '
        'RadPanel1
        '
        Me.RadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.RadPanel1.Controls.Add(Me.LabelPreview)
        Me.RadPanel1.Location = New System.Drawing.Point(75, 51)
        Me.RadPanel1.Name = "RadPanel1"
        Me.RadPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.RadPanel1.RootElement.EnableElementShadow = False
        Me.RadPanel1.Size = New System.Drawing.Size(378, 71)
        Me.RadPanel1.TabIndex = 3
        CType(Me.RadPanel1.GetChildAt(0), Telerik.WinControls.UI.RadPanelElement).Padding = New System.Windows.Forms.Padding(1)
        CType(Me.RadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.SingleBorder
        CType(Me.RadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0!
        CType(Me.RadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 0!
        CType(Me.RadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0!
        CType(Me.RadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0!
        CType(Me.RadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
        Me.RadPanel1.GetChildAt(0).GetChildAt(1).UseCompatibleTextRendering = True
        '
        'LabelPreview
        '
        Me.LabelPreview.AutoSize = False
        Me.LabelPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelPreview.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPreview.ImageAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelPreview.Location = New System.Drawing.Point(1, 1)
        Me.LabelPreview.Name = "LabelPreview"
        Me.LabelPreview.Size = New System.Drawing.Size(376, 69)
        Me.LabelPreview.TabIndex = 0
        Me.LabelPreview.Text = "AaBbCcXxYyZz"
        Me.LabelPreview.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelPreview.ThemeName = "Office2013Light"
        '
        'RadLabel1
        '
        Me.RadLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadLabel1.ImageAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.RadLabel1.Location = New System.Drawing.Point(16, 17)
        Me.RadLabel1.Name = "RadLabel1"
        Me.RadLabel1.Size = New System.Drawing.Size(39, 19)
        Me.RadLabel1.TabIndex = 0
        Me.RadLabel1.Text = "Color:"
        Me.RadLabel1.ThemeName = "Office2013Light"
        '
        'RadLabel2
        '
        Me.RadLabel2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadLabel2.ImageAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.RadLabel2.Location = New System.Drawing.Point(16, 51)
        Me.RadLabel2.Name = "RadLabel2"
        Me.RadLabel2.Size = New System.Drawing.Size(51, 19)
        Me.RadLabel2.TabIndex = 2
        Me.RadLabel2.Text = "Preview:"
        Me.RadLabel2.ThemeName = "Office2013Light"
        '
        'RadColorBox1
        '
        Me.RadColorBox1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadColorBox1.Location = New System.Drawing.Point(75, 17)
        Me.RadColorBox1.Name = "RadColorBox1"
        Me.RadColorBox1.Size = New System.Drawing.Size(378, 24)
        Me.RadColorBox1.TabIndex = 1
        Me.RadColorBox1.ThemeName = "Office2013Light"
        '
        'PanelFooter
        '
        Me.PanelFooter.BackColor = System.Drawing.Color.Transparent
        Me.PanelFooter.Controls.Add(Me.ButtonCancel)
        Me.PanelFooter.Controls.Add(Me.ButtonOk)
        Me.PanelFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFooter.Location = New System.Drawing.Point(0, 403)
        Me.PanelFooter.Name = "PanelFooter"
        Me.PanelFooter.RootElement.EnableElementShadow = False
        Me.PanelFooter.Size = New System.Drawing.Size(519, 58)
        Me.PanelFooter.TabIndex = 9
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
        Me.ButtonCancel.Location = New System.Drawing.Point(392, 17)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.ButtonCancel.TabIndex = 11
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
        Me.ButtonOk.Location = New System.Drawing.Point(276, 17)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(110, 24)
        Me.ButtonOk.TabIndex = 10
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.ThemeName = "Office2013Light"
        '
        'FormGlobalColor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(519, 461)
        Me.Controls.Add(Me.MyRadPanelGrid)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.PanelFooter)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(535, 500)
        Me.Name = "FormGlobalColor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Global Color Changes"
        CType(Me.MyRadPanelGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        Me.MyRadPanel1.PerformLayout()
        CType(Me.RadLabelHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadButtonApplySelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadButtonApplyAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadCheckBoxSelectAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadPanel1.ResumeLayout(False)
        CType(Me.LabelPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadColorBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelFooter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelFooter.ResumeLayout(False)
        CType(Me.ButtonCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonOk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents RadColorBox1 As Telerik.WinControls.UI.RadColorBox
    Friend WithEvents RadLabel2 As MyRadLabel
    Friend WithEvents RadLabel1 As MyRadLabel
    Friend WithEvents RadPanel1 As MyRadPanel
    Friend WithEvents LabelPreview As MyRadLabel
    Friend WithEvents PanelFooter As MyRadPanel
    Friend WithEvents ButtonCancel As MyRadButton
    Friend WithEvents ButtonOk As MyRadButton
    Friend WithEvents MyRadPanel1 As ZallaLor.MathResourceStudio7.MyRadPanel
    Friend WithEvents MyRadPanelGrid As ZallaLor.MathResourceStudio7.MyRadPanel
    Friend WithEvents RadCheckBoxSelectAll As Telerik.WinControls.UI.RadCheckBox
    Friend WithEvents MyRadButtonApplySelected As MyRadButton
    Friend WithEvents MyRadButtonApplyAll As MyRadButton
    Friend WithEvents RadLabelHelp As Telerik.WinControls.UI.RadLabel
End Class
