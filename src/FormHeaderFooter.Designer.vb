Imports DevComponents.DotNetBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormHeaderFooter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If

                If _myHeader IsNot Nothing Then _myHeader.Dispose()
                If _myFooter IsNot Nothing Then _myFooter.Dispose()
                If _myHeaderProperties IsNot Nothing Then _myHeaderProperties.Dispose()
                If _myFooterProperties IsNot Nothing Then _myFooterProperties.Dispose()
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PanelPictureBox = New DevComponents.DotNetBar.PanelEx()
        Me.PanelPictureBoxBorder = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelPropertyGrid = New DevComponents.DotNetBar.PanelEx()
        Me.ItemPanelOptions = New DevComponents.DotNetBar.ItemPanel()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemCollapseAll = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemExpandAll = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemSaveOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemApplyOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.CheckBoxItemSaveOptions = New DevComponents.DotNetBar.CheckBoxItem()
        Me.PanelBottom = New DevComponents.DotNetBar.PanelEx()
        Me.SuperTooltip1 = New ZallaLor.MathResourceStudio7.MySuperTooltip()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelPictureBox.SuspendLayout()
        Me.PanelPictureBoxBorder.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(619, 17)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(526, 17)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(1, 1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(692, 146)
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'PanelPictureBox
        '
        Me.PanelPictureBox.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelPictureBox.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelPictureBox.Controls.Add(Me.PanelPictureBoxBorder)
        Me.PanelPictureBox.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelPictureBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PanelPictureBox.Name = "PanelPictureBox"
        Me.PanelPictureBox.Padding = New System.Windows.Forms.Padding(12, 12, 12, 1)
        Me.PanelPictureBox.Size = New System.Drawing.Size(718, 160)
        Me.PanelPictureBox.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelPictureBox.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelPictureBox.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelPictureBox.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelPictureBox.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.PanelPictureBox.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelPictureBox.Style.GradientAngle = 90
        Me.PanelPictureBox.TabIndex = 0
        '
        'PanelPictureBoxBorder
        '
        Me.PanelPictureBoxBorder.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelPictureBoxBorder.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.PanelPictureBoxBorder.Controls.Add(Me.PictureBox1)
        Me.PanelPictureBoxBorder.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelPictureBoxBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPictureBoxBorder.Location = New System.Drawing.Point(12, 12)
        Me.PanelPictureBoxBorder.Name = "PanelPictureBoxBorder"
        Me.PanelPictureBoxBorder.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.PanelPictureBoxBorder.Size = New System.Drawing.Size(694, 147)
        Me.PanelPictureBoxBorder.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelPictureBoxBorder.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelPictureBoxBorder.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelPictureBoxBorder.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelPictureBoxBorder.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelPictureBoxBorder.Style.GradientAngle = 90
        Me.PanelPictureBoxBorder.TabIndex = 19
        Me.PanelPictureBoxBorder.Text = "PanelEx1"
        '
        'PanelEx2
        '
        Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx2.Controls.Add(Me.PanelPropertyGrid)
        Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(0, 202)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Padding = New System.Windows.Forms.Padding(8, 8, 8, 0)
        Me.PanelEx2.Size = New System.Drawing.Size(718, 288)
        Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx2.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx2.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx2.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Top
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx2.Style.GradientAngle = 90
        Me.PanelEx2.TabIndex = 1
        '
        'PanelPropertyGrid
        '
        Me.PanelPropertyGrid.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelPropertyGrid.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelPropertyGrid.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPropertyGrid.Location = New System.Drawing.Point(8, 8)
        Me.PanelPropertyGrid.Name = "PanelPropertyGrid"
        Me.PanelPropertyGrid.Size = New System.Drawing.Size(702, 280)
        Me.PanelPropertyGrid.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelPropertyGrid.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelPropertyGrid.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelPropertyGrid.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelPropertyGrid.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelPropertyGrid.Style.GradientAngle = 90
        Me.PanelPropertyGrid.TabIndex = 0
        '
        'ItemPanelOptions
        '
        '
        '
        '
        Me.ItemPanelOptions.BackgroundStyle.BorderBottomWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderLeftWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderRightWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderTopWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanelOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelOptions.BackgroundStyle.PaddingBottom = 10
        Me.ItemPanelOptions.BackgroundStyle.PaddingTop = 10
        Me.ItemPanelOptions.ContainerControlProcessDialogKey = True
        Me.ItemPanelOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelOptions.DragDropSupport = True
        Me.ItemPanelOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2, Me.ButtonItemExpandAll, Me.ItemContainer3, Me.CheckBoxItemSaveOptions})
        Me.ItemPanelOptions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelOptions.Location = New System.Drawing.Point(0, 160)
        Me.ItemPanelOptions.Name = "ItemPanelOptions"
        Me.ItemPanelOptions.Size = New System.Drawing.Size(718, 42)
        Me.ItemPanelOptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.ItemPanelOptions.TabIndex = 27
        Me.ItemPanelOptions.Text = "ItemPanel1"
        '
        'ItemContainer2
        '
        '
        '
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCollapseAll})
        '
        '
        '
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemCollapseAll
        '
        Me.ButtonItemCollapseAll.Image = My.Resources.Collapse_16x16_scale_100
        Me.ButtonItemCollapseAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonItemCollapseAll.Name = "ButtonItemCollapseAll"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemCollapseAll, New DevComponents.DotNetBar.SuperTooltipInfo("Collapse All", "", "Collapse all the options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        '
        'ButtonItemExpandAll
        '
        Me.ButtonItemExpandAll.Image = My.Resources.Expand_16x16_scale_100
        Me.ButtonItemExpandAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonItemExpandAll.Name = "ButtonItemExpandAll"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemExpandAll, New DevComponents.DotNetBar.SuperTooltipInfo("Expand All", "", "Expand all the options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        '
        'ItemContainer3
        '
        '
        '
        '
        Me.ItemContainer3.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemContainer3.BackgroundStyle.BorderLeftColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ItemContainer3.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.BackgroundStyle.MarginLeft = 8
        Me.ItemContainer3.BackgroundStyle.PaddingLeft = 8
        Me.ItemContainer3.ItemSpacing = 4
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSaveOptions, Me.ButtonItemApplyOptions})
        '
        '
        '
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemSaveOptions
        '
        Me.ButtonItemSaveOptions.Image = My.Resources.dbTable_Save_16x16_scale_100
        Me.ButtonItemSaveOptions.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonItemSaveOptions.Name = "ButtonItemSaveOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemSaveOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Save as Default Options", "", "Save the current options as the default.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        '
        'ButtonItemApplyOptions
        '
        Me.ButtonItemApplyOptions.Image = My.Resources.dbTable_Publish_16x16_scale_100
        Me.ButtonItemApplyOptions.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonItemApplyOptions.Name = "ButtonItemApplyOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemApplyOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Load Default Options", "", "Load the currently saved default options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        '
        'CheckBoxItemSaveOptions
        '
        Me.CheckBoxItemSaveOptions.Checked = True
        Me.CheckBoxItemSaveOptions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxItemSaveOptions.Name = "CheckBoxItemSaveOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxItemSaveOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Save as Default Options on Close", "", "If checked, the current options are automatically saved as the default when the dial" & _
        "og is closed.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxItemSaveOptions.Text = "Save as default options on close"
        '
        'PanelBottom
        '
        Me.PanelBottom.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelBottom.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.PanelBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelBottom.Controls.Add(Me.ButtonOk)
        Me.PanelBottom.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 490)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(718, 56)
        Me.PanelBottom.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelBottom.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelBottom.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelBottom.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelBottom.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelBottom.Style.GradientAngle = 90
        Me.PanelBottom.TabIndex = 6
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(220, 55)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'FormHeaderFooter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(718, 546)
        Me.Controls.Add(Me.PanelEx2)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.ItemPanelOptions)
        Me.Controls.Add(Me.PanelPictureBox)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 500)
        Me.Name = "FormHeaderFooter"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Header"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPictureBox.ResumeLayout(False)
        Me.PanelPictureBoxBorder.ResumeLayout(False)
        Me.PanelEx2.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PanelPictureBox As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelEx2 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelPropertyGrid As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelPictureBoxBorder As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ItemPanelOptions As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemCollapseAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemExpandAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemSaveOptions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CheckBoxItemSaveOptions As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents PanelBottom As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ButtonItemApplyOptions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SuperTooltip1 As MySuperTooltip
End Class
