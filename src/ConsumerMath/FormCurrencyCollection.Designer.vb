Namespace ConsumerMath
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCurrencyCollection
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
        Me.components = New System.ComponentModel.Container()
        Dim BorderPattern1 As DevComponents.DotNetBar.SuperGrid.Style.BorderPattern = New DevComponents.DotNetBar.SuperGrid.Style.BorderPattern()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCurrencyCollection))
        Me.SuperGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GridColumn5 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn2 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn4 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn3 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn6 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.SuperTooltip1 = New ZallaLor.MathResourceStudio7.MySuperTooltip()
        Me.MyRadPanel2 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.RadButtonCancel = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.RadButtonOK = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.RadRibbonBar1 = New Telerik.WinControls.UI.RadRibbonBar()
        Me.RibbonTab1 = New Telerik.WinControls.UI.RibbonTab()
        Me.RadRibbonBarGroup1 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementNew = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadButtonElementOpen = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadRibbonBarGroup2 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementSave = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadButtonElementSaveAs = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadRibbonBarGroup4 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementRemoveRow = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.MyRadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel2.SuspendLayout()
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SuperGridControl1
        '
        Me.SuperGridControl1.BackColor = System.Drawing.Color.White
        Me.SuperGridControl1.ContextMenuStrip = Me.ContextMenuStrip1
        BorderPattern1.Left = CType(-2, DevComponents.DotNetBar.SuperGrid.Style.LinePattern)
        BorderPattern1.Right = CType(-2, DevComponents.DotNetBar.SuperGrid.Style.LinePattern)
        BorderPattern1.Top = CType(-2, DevComponents.DotNetBar.SuperGrid.Style.LinePattern)
        Me.SuperGridControl1.DefaultVisualStyles.GridPanelStyle.BorderPattern = BorderPattern1
        Me.SuperGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperGridControl1.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.SuperGridControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperGridControl1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperGridControl1.Location = New System.Drawing.Point(0, 1)
        Me.SuperGridControl1.Name = "SuperGridControl1"
        Me.SuperGridControl1.PrimaryGrid.ColumnAutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn5)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn2)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn4)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn3)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn6)
        Me.SuperGridControl1.PrimaryGrid.InitialActiveRow = DevComponents.DotNetBar.SuperGrid.RelativeRow.None
        Me.SuperGridControl1.PrimaryGrid.InitialSelection = DevComponents.DotNetBar.SuperGrid.RelativeSelection.None
        Me.SuperGridControl1.PrimaryGrid.KeepRowsSorted = False
        Me.SuperGridControl1.PrimaryGrid.MinRowHeight = 36
        Me.SuperGridControl1.PrimaryGrid.ShowInsertRow = True
        Me.SuperGridControl1.PrimaryGrid.ShowInsertRowImage = False
        Me.SuperGridControl1.PrimaryGrid.ShowRowDirtyMarker = False
        Me.SuperGridControl1.PrimaryGrid.TopLeftHeaderSelectBehavior = CType(3, DevComponents.DotNetBar.SuperGrid.TopLeftHeaderSelectBehavior)
        Me.SuperGridControl1.Size = New System.Drawing.Size(521, 290)
        Me.SuperGridControl1.TabIndex = 0
        Me.SuperGridControl1.TabSelection = CType(2, DevComponents.DotNetBar.SuperGrid.TabSelection)
        Me.SuperGridControl1.Text = "SuperGridControl1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'GridColumn5
        '
        Me.GridColumn5.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn5.DefaultNewRowCellValue = True
        Me.GridColumn5.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridCheckBoxXEditControl)
        Me.GridColumn5.HeaderText = "Active"
        Me.GridColumn5.MarkRowDirtyOnCellValueChange = False
        Me.GridColumn5.Name = "ColumnActive"
        '
        'GridColumn2
        '
        Me.GridColumn2.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn2.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridDoubleInputEditControl)
        Me.GridColumn2.HeaderText = "Value"
        Me.GridColumn2.MinimumWidth = 100
        Me.GridColumn2.Name = "ColumnValue"
        Me.GridColumn2.Width = 120
        '
        'GridColumn4
        '
        Me.GridColumn4.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn4.CellStyles.Default.Image = My.Resources.Image
        Me.GridColumn4.CellStyles.Default.ImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn4.ColumnSortMode = DevComponents.DotNetBar.SuperGrid.ColumnSortMode.None
        Me.GridColumn4.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn4.HeaderText = "Obverse Image"
        Me.GridColumn4.MinimumWidth = 150
        Me.GridColumn4.Name = "ColumnObverseImage"
        Me.GridColumn4.Width = 150
        '
        'GridColumn1
        '
        Me.GridColumn1.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.CellStyles.Default.Image = My.Resources.Image
        Me.GridColumn1.CellStyles.Default.ImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.ColumnSortMode = DevComponents.DotNetBar.SuperGrid.ColumnSortMode.None
        Me.GridColumn1.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn1.HeaderText = "Reverse Image"
        Me.GridColumn1.MinimumWidth = 150
        Me.GridColumn1.Name = "ColumnReverseImage"
        Me.GridColumn1.Width = 150
        '
        'GridColumn3
        '
        Me.GridColumn3.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn3.Name = "ColumnObverseImageOriginal"
        Me.GridColumn3.Visible = False
        '
        'GridColumn6
        '
        Me.GridColumn6.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn6.Name = "ColumnReverseImageOriginal"
        Me.GridColumn6.Visible = False
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(250, 55)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'MyRadPanel2
        '
        Me.MyRadPanel2.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel2.Controls.Add(Me.RadButtonCancel)
        Me.MyRadPanel2.Controls.Add(Me.RadButtonOK)
        Me.MyRadPanel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MyRadPanel2.Location = New System.Drawing.Point(0, 394)
        Me.MyRadPanel2.Name = "MyRadPanel2"
        Me.MyRadPanel2.RootElement.EnableElementShadow = False
        Me.MyRadPanel2.Size = New System.Drawing.Size(521, 57)
        Me.MyRadPanel2.TabIndex = 109
        '
        'RadButtonCancel
        '
        Me.RadButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.RadButtonCancel.DisabledImage = Nothing
        Me.RadButtonCancel.EnabledImage = Nothing
        Me.RadButtonCancel.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonCancel.ImageName = ""
        Me.RadButtonCancel.ImageSize = 16
        Me.RadButtonCancel.IsDisabled = False
        Me.RadButtonCancel.Location = New System.Drawing.Point(390, 17)
        Me.RadButtonCancel.Name = "RadButtonCancel"
        Me.RadButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonCancel.TabIndex = 43
        Me.RadButtonCancel.Text = "&Cancel"
        '
        'RadButtonOK
        '
        Me.RadButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.RadButtonOK.DisabledImage = Nothing
        Me.RadButtonOK.EnabledImage = Nothing
        Me.RadButtonOK.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonOK.ImageName = ""
        Me.RadButtonOK.ImageSize = 16
        Me.RadButtonOK.IsDisabled = False
        Me.RadButtonOK.Location = New System.Drawing.Point(274, 17)
        Me.RadButtonOK.Name = "RadButtonOK"
        Me.RadButtonOK.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonOK.TabIndex = 42
        Me.RadButtonOK.Text = "&OK"
        '
        'RadRibbonBar1
        '
        Me.RadRibbonBar1.CommandTabs.AddRange(New Telerik.WinControls.RadItem() {Me.RibbonTab1})
        Me.RadRibbonBar1.ExitButton.Text = "Exit"
        Me.RadRibbonBar1.LocalizationSettings.LayoutModeText = "Simplified Layout"
        Me.RadRibbonBar1.Location = New System.Drawing.Point(0, 0)
        Me.RadRibbonBar1.Name = "RadRibbonBar1"
        Me.RadRibbonBar1.OptionsButton.Text = "Options"
        Me.RadRibbonBar1.ShowExpandButton = False
        Me.RadRibbonBar1.Size = New System.Drawing.Size(521, 103)
        Me.RadRibbonBar1.StartButtonImage = CType(resources.GetObject("RadRibbonBar1.StartButtonImage"), System.Drawing.Image)
        Me.RadRibbonBar1.TabIndex = 110
        Me.RadRibbonBar1.TabStop = False
        Me.RadRibbonBar1.Text = "Currency Collection"
        Me.RadRibbonBar1.GetChildAt(0).Text = "Currency Collection"
        Me.RadRibbonBar1.GetChildAt(0).Visibility = Telerik.WinControls.ElementVisibility.Visible
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2).GetChildAt(1).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(3).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).Visibility = Telerik.WinControls.ElementVisibility.Visible
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(0).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopWidth = CType(1, Single)
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(182, Byte), Integer))
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopShadowColor = System.Drawing.Color.Transparent
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3).Text = "Home"
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.UI.RadDropDownButtonElement).Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        Me.RadRibbonBar1.GetChildAt(0).GetChildAt(6).GetChildAt(2).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RibbonTab1, Telerik.WinControls.UI.LightVisualElement).AutoEllipsis = False
        CType(Me.RibbonTab1, Telerik.WinControls.UI.LightVisualElement).DisabledTextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Me.RibbonTab1.IsSelected = True
        Me.RibbonTab1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarGroup1, Me.RadRibbonBarGroup2, Me.RadRibbonBarGroup4})
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Home"
        CType(Me.RibbonTab1, Telerik.WinControls.UI.LightVisualElement).TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Me.RibbonTab1.UseCompatibleTextRendering = False
        Me.RibbonTab1.UseMnemonic = False
        '
        'RadRibbonBarGroup1
        '
        Me.RadRibbonBarGroup1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementNew, Me.RadButtonElementOpen})
        Me.RadRibbonBarGroup1.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup1.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup1.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup1.Name = "RadRibbonBarGroup1"
        Me.RadRibbonBarGroup1.Text = ""
        Me.RadRibbonBarGroup1.UseCompatibleTextRendering = False
        '
        'RadButtonElementNew
        '
        Me.RadButtonElementNew.DisabledImage = Nothing
        Me.RadButtonElementNew.EnabledImage = Nothing
        Me.RadButtonElementNew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementNew.Image = My.Resources.Document_Green_32x32_scale_100
        Me.RadButtonElementNew.IsEnabled = True
        Me.RadButtonElementNew.Name = "RadButtonElementNew"
        Me.RadButtonElementNew.Text = "New"
        Me.RadButtonElementNew.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementNew.UseCompatibleTextRendering = False
        '
        'RadButtonElementOpen
        '
        Me.RadButtonElementOpen.DisabledImage = Nothing
        Me.RadButtonElementOpen.EnabledImage = Nothing
        Me.RadButtonElementOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementOpen.Image = My.Resources.Folder_Open_32x32_scale_100
        Me.RadButtonElementOpen.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementOpen.IsEnabled = True
        Me.RadButtonElementOpen.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementOpen.Name = "RadButtonElementOpen"
        Me.RadButtonElementOpen.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementOpen.Tag = "FolderOpen"
        Me.RadButtonElementOpen.Text = "Open"
        Me.RadButtonElementOpen.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementOpen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementOpen.UseCompatibleTextRendering = False
        '
        'RadRibbonBarGroup2
        '
        Me.RadRibbonBarGroup2.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementSave, Me.RadButtonElementSaveAs})
        Me.RadRibbonBarGroup2.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup2.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup2.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup2.Name = "RadRibbonBarGroup2"
        Me.RadRibbonBarGroup2.Text = ""
        Me.RadRibbonBarGroup2.UseCompatibleTextRendering = False
        '
        'RadButtonElementSave
        '
        Me.RadButtonElementSave.DisabledImage = Nothing
        Me.RadButtonElementSave.EnabledImage = My.Resources.Save_32x32_scale_100
        Me.RadButtonElementSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSave.Image = My.Resources.Save_32x32_scale_100
        Me.RadButtonElementSave.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementSave.IsEnabled = True
        Me.RadButtonElementSave.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementSave.Name = "RadButtonElementSave"
        Me.RadButtonElementSave.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementSave.Tag = ""
        Me.RadButtonElementSave.Text = "Save"
        Me.RadButtonElementSave.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementSave.UseCompatibleTextRendering = False
        '
        'RadButtonElementSaveAs
        '
        Me.RadButtonElementSaveAs.DisabledImage = Nothing
        Me.RadButtonElementSaveAs.EnabledImage = Nothing
        Me.RadButtonElementSaveAs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSaveAs.Image = My.Resources.Save_As_32x32_scale_100
        Me.RadButtonElementSaveAs.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementSaveAs.IsEnabled = True
        Me.RadButtonElementSaveAs.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementSaveAs.Name = "RadButtonElementSaveAs"
        Me.RadButtonElementSaveAs.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementSaveAs.Tag = ""
        Me.RadButtonElementSaveAs.Text = "Save As"
        Me.RadButtonElementSaveAs.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementSaveAs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementSaveAs.UseCompatibleTextRendering = False
        '
        'RadRibbonBarGroup4
        '
        Me.RadRibbonBarGroup4.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementRemoveRow})
        Me.RadRibbonBarGroup4.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup4.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.Name = "RadRibbonBarGroup4"
        Me.RadRibbonBarGroup4.Text = ""
        Me.RadRibbonBarGroup4.UseCompatibleTextRendering = False
        '
        'RadButtonElementRemoveRow
        '
        Me.RadButtonElementRemoveRow.DisabledImage = Nothing
        Me.RadButtonElementRemoveRow.EnabledImage = Nothing
        Me.RadButtonElementRemoveRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementRemoveRow.Image = My.Resources.Row_Delete_32x32_scale_100
        Me.RadButtonElementRemoveRow.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementRemoveRow.IsEnabled = True
        Me.RadButtonElementRemoveRow.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementRemoveRow.Name = "RadButtonElementRemoveRow"
        Me.RadButtonElementRemoveRow.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementRemoveRow.Tag = ""
        Me.RadButtonElementRemoveRow.Text = "Remove Row(s)"
        Me.RadButtonElementRemoveRow.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementRemoveRow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementRemoveRow.UseCompatibleTextRendering = False
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel1.Controls.Add(Me.SuperGridControl1)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 103)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(521, 291)
        Me.MyRadPanel1.TabIndex = 111
        CType(Me.MyRadPanel1.GetChildAt(0), Telerik.WinControls.UI.RadPanelElement).Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 1.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.VisualElement).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
        '
        'FormCurrencyCollection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(521, 451)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.RadRibbonBar1)
        Me.Controls.Add(Me.MyRadPanel2)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCurrencyCollection"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Currency Collection"
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel2.ResumeLayout(False)
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SuperGridControl1 As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn2 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn4 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn5 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn3 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn6 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents SuperTooltip1 As ZallaLor.MathResourceStudio7.MySuperTooltip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MyRadPanel2 As ZallaLor.MathResourceStudio7.MyRadPanel
    Friend WithEvents RadButtonCancel As ZallaLor.MathResourceStudio7.MyRadButton
    Friend WithEvents RadButtonOK As ZallaLor.MathResourceStudio7.MyRadButton
    Friend WithEvents RadRibbonBar1 As Telerik.WinControls.UI.RadRibbonBar
    Friend WithEvents RibbonTab1 As Telerik.WinControls.UI.RibbonTab
    Friend WithEvents RadRibbonBarGroup1 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementNew As ZallaLor.MathResourceStudio7.MyRibbonButtonElement
    Friend WithEvents RadButtonElementOpen As ZallaLor.MathResourceStudio7.MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup2 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementSave As ZallaLor.MathResourceStudio7.MyRibbonButtonElement
    Friend WithEvents RadButtonElementSaveAs As ZallaLor.MathResourceStudio7.MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup4 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementRemoveRow As ZallaLor.MathResourceStudio7.MyRibbonButtonElement
    Friend WithEvents MyRadPanel1 As ZallaLor.MathResourceStudio7.MyRadPanel
End Class
End Namespace
