Namespace ConsumerMath
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompoundInterestTemplateEditor
    Inherits ProblemTemplatesEditor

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
        Me.components = New System.ComponentModel.Container()
        Dim BorderPattern1 As DevComponents.DotNetBar.SuperGrid.Style.BorderPattern = New DevComponents.DotNetBar.SuperGrid.Style.BorderPattern()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CompoundInterestTemplateEditor))
        Me.CheckBoxSelect = New System.Windows.Forms.CheckBox()
        Me.SuperGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.GridColumn2 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn4 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn3 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RadRibbonBar1 = New Telerik.WinControls.UI.RadRibbonBar()
        Me.RibbonTab1 = New Telerik.WinControls.UI.RibbonTab()
        Me.RadRibbonBarGroup1 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementNew = New MyRibbonButtonElement()
        Me.RadButtonElementOpen = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup2 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementSave = New MyRibbonButtonElement()
        Me.RadButtonElementSaveAs = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup4 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementRemoveRow = New MyRibbonButtonElement()
        Me.MyRadPanel2 = New MyRadPanel()
        Me.RadButtonCancel = New MyRadButton()
        Me.RadButtonOK = New MyRadButton()
        Me.MyRadPanel1 = New MyRadPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonAdd = New DevComponents.DotNetBar.ButtonX()
        Me.TextBoxTemplate = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ButtonCheckTemplate = New DevComponents.DotNetBar.ButtonX()
        Me.ComboBoxSolveFor = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.ComboItem3 = New DevComponents.Editors.ComboItem()
        Me.ComboItem4 = New DevComponents.Editors.ComboItem()
        Me.ComboItem5 = New DevComponents.Editors.ComboItem()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.FlowLayoutTemplateTags = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonInterest = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonPrincipal = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonTime = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonRate = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonBalance = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonCompoundPeriod = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.ButtonClear = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTooltip1 = New MySuperTooltip()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel2.SuspendLayout()
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.FlowLayoutTemplateTags.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxSelect
        '
        Me.CheckBoxSelect.AutoSize = True
        Me.CheckBoxSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckBoxSelect.Location = New System.Drawing.Point(0, 262)
        Me.CheckBoxSelect.Name = "CheckBoxSelect"
        Me.CheckBoxSelect.Padding = New System.Windows.Forms.Padding(12, 0, 0, 4)
        Me.CheckBoxSelect.Size = New System.Drawing.Size(584, 23)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxSelect, New DevComponents.DotNetBar.SuperTooltipInfo("Activate All", "", "Make all problem templates active or inactive.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxSelect.TabIndex = 30
        Me.CheckBoxSelect.Text = "Activate all"
        Me.CheckBoxSelect.UseVisualStyleBackColor = True
        '
        'SuperGridControl1
        '
        Me.SuperGridControl1.BackColor = System.Drawing.Color.White
        Me.SuperGridControl1.DefaultVisualStyles.CellStyles.Default.AllowWrap = DevComponents.DotNetBar.SuperGrid.Style.Tbool.True
        BorderPattern1.Left = DevComponents.DotNetBar.SuperGrid.Style.LinePattern.Inherit
        BorderPattern1.Right = DevComponents.DotNetBar.SuperGrid.Style.LinePattern.Inherit
        Me.SuperGridControl1.DefaultVisualStyles.GridPanelStyle.BorderPattern = BorderPattern1
        Me.SuperGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperGridControl1.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.SuperGridControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperGridControl1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperGridControl1.Location = New System.Drawing.Point(0, 285)
        Me.SuperGridControl1.Name = "SuperGridControl1"
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn2)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn4)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn3)
        Me.SuperGridControl1.PrimaryGrid.DefaultRowHeight = 0
        Me.SuperGridControl1.PrimaryGrid.ShowRowDirtyMarker = False
        Me.SuperGridControl1.Size = New System.Drawing.Size(584, 119)
        Me.SuperGridControl1.TabIndex = 50
        Me.SuperGridControl1.TabSelection = DevComponents.DotNetBar.SuperGrid.TabSelection.Cell
        Me.SuperGridControl1.Text = "SuperGridControl1"
        '
        'GridColumn2
        '
        Me.GridColumn2.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn2.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridCheckBoxXEditControl)
        Me.GridColumn2.HeaderText = "Active"
        Me.GridColumn2.Name = "GridColumnActive"
        Me.GridColumn2.Width = 75
        '
        'GridColumn1
        '
        Me.GridColumn1.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.CellStyles.Default.Image = My.Resources.TickGreen16
        Me.GridColumn1.CellStyles.Default.ImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.HeaderText = "Preview"
        Me.GridColumn1.Name = "GridColumnPreview"
        Me.GridColumn1.Width = 75
        '
        'GridColumn4
        '
        Me.GridColumn4.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridComboBoxExEditControl)
        Me.GridColumn4.HeaderText = "Solve For"
        Me.GridColumn4.Name = "GridColumnSolveFor"
        '
        'GridColumn3
        '
        Me.GridColumn3.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn3.HeaderText = "Problem Template"
        Me.GridColumn3.Name = "GridColumnTemplate"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(145, 98)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Enabled = False
        Me.UndoToolStripMenuItem.Image = My.Resources.Undo16
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.UndoToolStripMenuItem.Text = "&Undo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Enabled = False
        Me.CutToolStripMenuItem.Image = My.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CutToolStripMenuItem.Text = "Cu&t"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Enabled = False
        Me.CopyToolStripMenuItem.Image = My.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Enabled = False
        Me.PasteToolStripMenuItem.Image = My.Resources.Paste16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.PasteToolStripMenuItem.Text = "&Paste"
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
        Me.RadRibbonBar1.Size = New System.Drawing.Size(584, 103)
        Me.RadRibbonBar1.StartButtonImage = CType(resources.GetObject("RadRibbonBar1.StartButtonImage"), System.Drawing.Image)
        Me.RadRibbonBar1.TabIndex = 38
        Me.RadRibbonBar1.TabStop = False
        Me.RadRibbonBar1.Text = "Compound Interest Problem Templates"
        CType(CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.UI.RadRibbonBarElement), Telerik.WinControls.RadItem).Text = "Compound Interest Problem Templates"
        CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2).GetChildAt(1), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(3), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(0), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopWidth = 1.0!
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(182, Byte), Integer))
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopShadowColor = System.Drawing.Color.Transparent
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.RadItem).Text = "Home"
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.UI.RadApplicationMenuButtonElement).Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(6).GetChildAt(2), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        '
        'RibbonTab1
        '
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
        Me.RadButtonElementRemoveRow.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementRemoveRow.Name = "RadButtonElementRemoveRow"
        Me.RadButtonElementRemoveRow.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementRemoveRow.Tag = ""
        Me.RadButtonElementRemoveRow.Text = "Remove Row(s)"
        Me.RadButtonElementRemoveRow.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementRemoveRow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementRemoveRow.UseCompatibleTextRendering = False
        '
        'MyRadPanel2
        '
        Me.MyRadPanel2.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel2.Controls.Add(Me.RadButtonCancel)
        Me.MyRadPanel2.Controls.Add(Me.RadButtonOK)
        Me.MyRadPanel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MyRadPanel2.Location = New System.Drawing.Point(0, 404)
        Me.MyRadPanel2.Name = "MyRadPanel2"
        Me.MyRadPanel2.RootElement.EnableElementShadow = False
        Me.MyRadPanel2.Size = New System.Drawing.Size(584, 57)
        Me.MyRadPanel2.TabIndex = 43
        Me.MyRadPanel2.TabStop = False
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
        Me.RadButtonCancel.Location = New System.Drawing.Point(452, 17)
        Me.RadButtonCancel.Name = "RadButtonCancel"
        Me.RadButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonCancel.TabIndex = 41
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
        Me.RadButtonOK.Location = New System.Drawing.Point(336, 17)
        Me.RadButtonOK.Name = "RadButtonOK"
        Me.RadButtonOK.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonOK.TabIndex = 40
        Me.RadButtonOK.Text = "&OK"
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel1.Controls.Add(Me.TableLayoutPanel2)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 103)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.Padding = New System.Windows.Forms.Padding(10, 10, 10, 0)
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(584, 159)
        Me.MyRadPanel1.TabIndex = 39
        Me.MyRadPanel1.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonAdd, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.TextBoxTemplate, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonCheckTemplate, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.ComboBoxSolveFor, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelX5, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutTemplateTags, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelX1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonClear, 3, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(10, 10)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(564, 149)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'ButtonAdd
        '
        Me.ButtonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonAdd.Image = My.Resources.Plus_32x32_scale_100
        Me.ButtonAdd.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonAdd.Location = New System.Drawing.Point(467, 53)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(44, 44)
        Me.ButtonAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonAdd, New DevComponents.DotNetBar.SuperTooltipInfo("Add", "", "Adds a completed template to the current template collection.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAdd.TabIndex = 12
        '
        'TextBoxTemplate
        '
        Me.TextBoxTemplate.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxTemplate.Border.Class = "TextBoxBorder"
        Me.TextBoxTemplate.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxTemplate.DisabledBackColor = System.Drawing.Color.White
        Me.TextBoxTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxTemplate.ForeColor = System.Drawing.Color.Black
        Me.TextBoxTemplate.Location = New System.Drawing.Point(3, 23)
        Me.TextBoxTemplate.MaxLength = 1000
        Me.TextBoxTemplate.Multiline = True
        Me.TextBoxTemplate.Name = "TextBoxTemplate"
        Me.TextBoxTemplate.PreventEnterBeep = True
        Me.TableLayoutPanel2.SetRowSpan(Me.TextBoxTemplate, 2)
        Me.TextBoxTemplate.Size = New System.Drawing.Size(408, 74)
        Me.TextBoxTemplate.TabIndex = 1
        '
        'ButtonCheckTemplate
        '
        Me.ButtonCheckTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCheckTemplate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCheckTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonCheckTemplate.Image = My.Resources.Tick_32x32_scale_100
        Me.ButtonCheckTemplate.Location = New System.Drawing.Point(417, 53)
        Me.ButtonCheckTemplate.Name = "ButtonCheckTemplate"
        Me.ButtonCheckTemplate.Size = New System.Drawing.Size(44, 44)
        Me.ButtonCheckTemplate.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonCheckTemplate, New DevComponents.DotNetBar.SuperTooltipInfo("Check and Preview", "", "Checks the template for errors and displays a preview of the results using the c" & _
                    "urrent value ranges and name collection as set in the exercise set options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonCheckTemplate.TabIndex = 11
        '
        'ComboBoxSolveFor
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.ComboBoxSolveFor, 3)
        Me.ComboBoxSolveFor.DisplayMember = "Text"
        Me.ComboBoxSolveFor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxSolveFor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxSolveFor.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxSolveFor.FormattingEnabled = True
        Me.ComboBoxSolveFor.ItemHeight = 18
        Me.ComboBoxSolveFor.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5})
        Me.ComboBoxSolveFor.Location = New System.Drawing.Point(417, 23)
        Me.ComboBoxSolveFor.Name = "ComboBoxSolveFor"
        Me.ComboBoxSolveFor.Size = New System.Drawing.Size(144, 24)
        Me.ComboBoxSolveFor.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ComboBoxSolveFor.TabIndex = 10
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "Interest"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "Principal"
        '
        'ComboItem3
        '
        Me.ComboItem3.Text = "Time"
        '
        'ComboItem4
        '
        Me.ComboItem4.Text = "Rate"
        '
        'ComboItem5
        '
        Me.ComboItem5.Text = "Balance"
        '
        'LabelX5
        '
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX5.Location = New System.Drawing.Point(3, 3)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(408, 14)
        Me.LabelX5.TabIndex = 0
        Me.LabelX5.Text = "Template"
        '
        'FlowLayoutTemplateTags
        '
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonInterest)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonPrincipal)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonTime)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonRate)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonBalance)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonCompoundPeriod)
        Me.FlowLayoutTemplateTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutTemplateTags.Location = New System.Drawing.Point(0, 103)
        Me.FlowLayoutTemplateTags.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.FlowLayoutTemplateTags.Name = "FlowLayoutTemplateTags"
        Me.FlowLayoutTemplateTags.Size = New System.Drawing.Size(414, 46)
        Me.FlowLayoutTemplateTags.TabIndex = 2
        '
        'ButtonInterest
        '
        Me.ButtonInterest.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonInterest.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonInterest.Location = New System.Drawing.Point(3, 3)
        Me.ButtonInterest.Name = "ButtonInterest"
        Me.ButtonInterest.Size = New System.Drawing.Size(50, 30)
        Me.ButtonInterest.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonInterest, New DevComponents.DotNetBar.SuperTooltipInfo("Interest", "", "Represents the interest value in the problem.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonInterest.TabIndex = 20
        Me.ButtonInterest.Text = "<i>"
        '
        'ButtonPrincipal
        '
        Me.ButtonPrincipal.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonPrincipal.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonPrincipal.Location = New System.Drawing.Point(59, 3)
        Me.ButtonPrincipal.Name = "ButtonPrincipal"
        Me.ButtonPrincipal.Size = New System.Drawing.Size(50, 30)
        Me.ButtonPrincipal.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonPrincipal, New DevComponents.DotNetBar.SuperTooltipInfo("Principal", "", "Represents the principal value in the problem. The value for principal is genera" & _
                    "ted from the range for principal as set in the exercise set options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonPrincipal.TabIndex = 21
        Me.ButtonPrincipal.Text = "<p>"
        '
        'ButtonTime
        '
        Me.ButtonTime.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonTime.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonTime.Location = New System.Drawing.Point(115, 3)
        Me.ButtonTime.Name = "ButtonTime"
        Me.ButtonTime.Size = New System.Drawing.Size(50, 30)
        Me.ButtonTime.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonTime, New DevComponents.DotNetBar.SuperTooltipInfo("Time", "", "Represents the time value in the problem. The value for time is generated from t" & _
                    "he range for time as set in the exercise set options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonTime.TabIndex = 22
        Me.ButtonTime.Text = "<t>"
        '
        'ButtonRate
        '
        Me.ButtonRate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonRate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonRate.Location = New System.Drawing.Point(171, 3)
        Me.ButtonRate.Name = "ButtonRate"
        Me.ButtonRate.Size = New System.Drawing.Size(50, 30)
        Me.ButtonRate.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonRate, New DevComponents.DotNetBar.SuperTooltipInfo("Rate", "", "Represents the rate value in the problem. The value for rate is generated from " & _
                    "the range for rate as set in the exercise set options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonRate.TabIndex = 23
        Me.ButtonRate.Text = "<r>"
        '
        'ButtonBalance
        '
        Me.ButtonBalance.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonBalance.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonBalance.Location = New System.Drawing.Point(227, 3)
        Me.ButtonBalance.Name = "ButtonBalance"
        Me.ButtonBalance.Size = New System.Drawing.Size(50, 30)
        Me.ButtonBalance.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonBalance, New DevComponents.DotNetBar.SuperTooltipInfo("Balance", "", "Represents the balance value in the problem.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonBalance.TabIndex = 24
        Me.ButtonBalance.Text = "<b>"
        '
        'ButtonCompoundPeriod
        '
        Me.ButtonCompoundPeriod.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCompoundPeriod.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCompoundPeriod.Location = New System.Drawing.Point(283, 3)
        Me.ButtonCompoundPeriod.Name = "ButtonCompoundPeriod"
        Me.ButtonCompoundPeriod.Size = New System.Drawing.Size(50, 30)
        Me.ButtonCompoundPeriod.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonCompoundPeriod, New DevComponents.DotNetBar.SuperTooltipInfo("Compound Period", "", "Represents the compound period in the problem. The compound period is drawn rand" & _
                    "omly from the selected compound periods as set in the exercise set options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonCompoundPeriod.TabIndex = 25
        Me.ButtonCompoundPeriod.Text = "<cp>"
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TableLayoutPanel2.SetColumnSpan(Me.LabelX1, 3)
        Me.LabelX1.Location = New System.Drawing.Point(417, 3)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(130, 14)
        Me.LabelX1.TabIndex = 3
        Me.LabelX1.Text = "Solve for"
        '
        'ButtonClear
        '
        Me.ButtonClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonClear.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonClear.Image = My.Resources.Clear_32x32_scale_100
        Me.ButtonClear.Location = New System.Drawing.Point(517, 53)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(44, 44)
        Me.ButtonClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonClear, New DevComponents.DotNetBar.SuperTooltipInfo("Clear", "", "Clears the question template text box in preparation for a new word problem temp" & _
                    "late.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonClear.TabIndex = 13
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(250, 55)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'CompoundInterestTemplateEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(584, 461)
        Me.Controls.Add(Me.SuperGridControl1)
        Me.Controls.Add(Me.MyRadPanel2)
        Me.Controls.Add(Me.CheckBoxSelect)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.RadRibbonBar1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 500)
        Me.Name = "CompoundInterestTemplateEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Compound Interest Problem Templates"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel2.ResumeLayout(False)
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutTemplateTags.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxSelect As CheckBox
    Friend WithEvents SuperGridControl1 As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn2 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn3 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents FlowLayoutTemplateTags As FlowLayoutPanel
    Friend WithEvents ButtonInterest As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonPrincipal As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonTime As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonRate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonCheckTemplate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SuperTooltip1 As MySuperTooltip
    Friend WithEvents GridColumn4 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents ComboBoxSolveFor As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ButtonBalance As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonCompoundPeriod As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TextBoxTemplate As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents UndoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ButtonClear As DevComponents.DotNetBar.ButtonX
    Friend WithEvents RadRibbonBar1 As Telerik.WinControls.UI.RadRibbonBar
    Friend WithEvents RibbonTab1 As Telerik.WinControls.UI.RibbonTab
    Friend WithEvents RadRibbonBarGroup1 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementNew As MyRibbonButtonElement
    Friend WithEvents RadButtonElementOpen As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup2 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementSave As MyRibbonButtonElement
    Friend WithEvents RadButtonElementSaveAs As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup4 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementRemoveRow As MyRibbonButtonElement
    Friend WithEvents MyRadPanel1 As MyRadPanel
    Friend WithEvents MyRadPanel2 As MyRadPanel
    Friend WithEvents RadButtonCancel As MyRadButton
    Friend WithEvents RadButtonOK As MyRadButton
End Class
End Namespace
