Namespace Fractions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatternsEditor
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatternsEditor))
        Dim BorderPattern1 As DevComponents.DotNetBar.SuperGrid.Style.BorderPattern = New DevComponents.DotNetBar.SuperGrid.Style.BorderPattern()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.MyRadPanel2 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.SuperGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.GridColumn2 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn3 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.CheckBoxSelect = New System.Windows.Forms.CheckBox()
        Me.MyRadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TextBoxPattern = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.ButtonAdd = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonPreview = New DevComponents.DotNetBar.ButtonX()
        Me.FlowLayoutFormulaTags = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonFraction1 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonFraction2 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonIntegerNumber = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAddition = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonSubtraction = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonMultiplication = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonDivision = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonParenthesisLeft = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonParenthesisRight = New DevComponents.DotNetBar.ButtonX()
        Me.RadPanel3 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.RadButtonCancel = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.RadButtonOK = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.SuperTooltip1 = New ZallaLor.MathResourceStudio7.MySuperTooltip()
        Me.SuperTooltipButtons = New ZallaLor.MathResourceStudio7.MySuperTooltip()
        Me.ButtonClear = New DevComponents.DotNetBar.ButtonX()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel2.SuspendLayout()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.FlowLayoutFormulaTags.SuspendLayout()
        CType(Me.RadPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadPanel3.SuspendLayout()
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.UndoToolStripMenuItem.Image = My.Resources.Resources.Undo16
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
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CutToolStripMenuItem.Text = "Cu&t"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Enabled = False
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Enabled = False
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.Paste16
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
        Me.RadRibbonBar1.Size = New System.Drawing.Size(594, 103)
        Me.RadRibbonBar1.StartButtonImage = CType(resources.GetObject("RadRibbonBar1.StartButtonImage"), System.Drawing.Image)
        Me.RadRibbonBar1.TabIndex = 38
        Me.RadRibbonBar1.TabStop = False
        Me.RadRibbonBar1.Text = "Pattern Collection"
        CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.UI.RadRibbonBarElement).Text = "Pattern Collection"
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
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.UI.RadDropDownButtonElement).Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(6).GetChildAt(2), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        '
        'RibbonTab1
        '
        Me.RibbonTab1.AutoEllipsis = False
        Me.RibbonTab1.DisabledTextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Me.RibbonTab1.IsSelected = True
        Me.RibbonTab1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarGroup1, Me.RadRibbonBarGroup2, Me.RadRibbonBarGroup4})
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Home"
        Me.RibbonTab1.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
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
        Me.RadButtonElementNew.Image = My.Resources.Resources.Document_Green_32x32_scale_100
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
        Me.RadButtonElementOpen.Image = My.Resources.Resources.Folder_Open_32x32_scale_100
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
        Me.RadButtonElementSave.EnabledImage = My.Resources.Resources.Save_32x32_scale_100
        Me.RadButtonElementSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSave.Image = My.Resources.Resources.Save_32x32_scale_100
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
        Me.RadButtonElementSaveAs.Image = My.Resources.Resources.Save_As_32x32_scale_100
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
        Me.RadButtonElementRemoveRow.Image = My.Resources.Resources.Row_Delete_32x32_scale_100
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
        Me.MyRadPanel2.Controls.Add(Me.SuperGridControl1)
        Me.MyRadPanel2.Controls.Add(Me.CheckBoxSelect)
        Me.MyRadPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyRadPanel2.Location = New System.Drawing.Point(0, 235)
        Me.MyRadPanel2.Name = "MyRadPanel2"
        Me.MyRadPanel2.RootElement.EnableElementShadow = False
        Me.MyRadPanel2.Size = New System.Drawing.Size(594, 285)
        Me.MyRadPanel2.TabIndex = 43
        '
        'SuperGridControl1
        '
        Me.SuperGridControl1.BackColor = System.Drawing.Color.White
        Me.SuperGridControl1.DefaultVisualStyles.CellStyles.Default.AllowWrap = DevComponents.DotNetBar.SuperGrid.Style.Tbool.True
        BorderPattern1.Left = DevComponents.DotNetBar.SuperGrid.Style.LinePattern.Empty
        BorderPattern1.Right = DevComponents.DotNetBar.SuperGrid.Style.LinePattern.Empty
        Me.SuperGridControl1.DefaultVisualStyles.GridPanelStyle.BorderPattern = BorderPattern1
        Me.SuperGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperGridControl1.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.SuperGridControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperGridControl1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperGridControl1.Location = New System.Drawing.Point(0, 21)
        Me.SuperGridControl1.Name = "SuperGridControl1"
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn2)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn3)
        Me.SuperGridControl1.PrimaryGrid.DefaultRowHeight = 0
        Me.SuperGridControl1.PrimaryGrid.ShowRowDirtyMarker = False
        Me.SuperGridControl1.Size = New System.Drawing.Size(594, 264)
        Me.SuperGridControl1.TabIndex = 4
        Me.SuperGridControl1.TabSelection = DevComponents.DotNetBar.SuperGrid.TabSelection.Control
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
        Me.GridColumn1.CellStyles.Default.Image = My.Resources.Resources.Tick_16x16_scale_100
        Me.GridColumn1.CellStyles.Default.ImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn1.HeaderText = "Preview"
        Me.GridColumn1.Name = "GridColumnPreview"
        Me.GridColumn1.Width = 75
        '
        'GridColumn3
        '
        Me.GridColumn3.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn3.HeaderText = "Problem Template"
        Me.GridColumn3.Name = "GridColumnTemplate"
        '
        'CheckBoxSelect
        '
        Me.CheckBoxSelect.AutoSize = True
        Me.CheckBoxSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckBoxSelect.Location = New System.Drawing.Point(0, 0)
        Me.CheckBoxSelect.Name = "CheckBoxSelect"
        Me.CheckBoxSelect.Padding = New System.Windows.Forms.Padding(12, 0, 0, 4)
        Me.CheckBoxSelect.Size = New System.Drawing.Size(594, 21)
        Me.CheckBoxSelect.TabIndex = 2
        Me.CheckBoxSelect.Text = "Activate items"
        Me.CheckBoxSelect.UseVisualStyleBackColor = True
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel1.Controls.Add(Me.TableLayoutPanel2)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 103)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.Padding = New System.Windows.Forms.Padding(8, 8, 8, 12)
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(594, 132)
        Me.MyRadPanel1.TabIndex = 42
        Me.MyRadPanel1.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TextBoxPattern, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelX5, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutFormulaTags, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonPreview, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonAdd, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonClear, 3, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(8, 8)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(578, 112)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'TextBoxPattern
        '
        Me.TextBoxPattern.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxPattern.Border.Class = "TextBoxBorder"
        Me.TextBoxPattern.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxPattern.DisabledBackColor = System.Drawing.Color.White
        Me.TextBoxPattern.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxPattern.ForeColor = System.Drawing.Color.Black
        Me.TextBoxPattern.Location = New System.Drawing.Point(3, 23)
        Me.TextBoxPattern.MaxLength = 100
        Me.TextBoxPattern.Multiline = True
        Me.TextBoxPattern.Name = "TextBoxPattern"
        Me.TextBoxPattern.PreventEnterBeep = True
        Me.TextBoxPattern.Size = New System.Drawing.Size(422, 44)
        Me.TextBoxPattern.TabIndex = 1
        Me.TextBoxPattern.WordWrap = False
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
        Me.LabelX5.Size = New System.Drawing.Size(422, 14)
        Me.LabelX5.TabIndex = 0
        Me.LabelX5.Text = "Pattern"
        '
        'ButtonAdd
        '
        Me.ButtonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonAdd.Image = My.Resources.Resources.Plus_32x32_scale_100
        Me.ButtonAdd.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonAdd.Location = New System.Drawing.Point(481, 23)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(44, 44)
        Me.ButtonAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonAdd, New DevComponents.DotNetBar.SuperTooltipInfo("Add", "", "Adds a completed pattern to the current pattern collection.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAdd.TabIndex = 1
        '
        'ButtonPreview
        '
        Me.ButtonPreview.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonPreview.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonPreview.Image = My.Resources.Resources.Tick_32x32_scale_100
        Me.ButtonPreview.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonPreview.Location = New System.Drawing.Point(431, 23)
        Me.ButtonPreview.Name = "ButtonPreview"
        Me.ButtonPreview.Size = New System.Drawing.Size(44, 44)
        Me.ButtonPreview.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonPreview, New DevComponents.DotNetBar.SuperTooltipInfo("Preview", "", "Checks the pattern for errors and displays a preview of the results using the" & _
                    " current options for the exercise set.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonPreview.TabIndex = 0
        '
        'FlowLayoutFormulaTags
        '
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonFraction1)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonFraction2)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonIntegerNumber)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonAddition)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonSubtraction)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonMultiplication)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonDivision)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonParenthesisLeft)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonParenthesisRight)
        Me.FlowLayoutFormulaTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutFormulaTags.Location = New System.Drawing.Point(0, 70)
        Me.FlowLayoutFormulaTags.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutFormulaTags.Name = "FlowLayoutFormulaTags"
        Me.FlowLayoutFormulaTags.Size = New System.Drawing.Size(428, 42)
        Me.FlowLayoutFormulaTags.TabIndex = 2
        '
        'ButtonFraction1
        '
        Me.ButtonFraction1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonFraction1.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonFraction1.Location = New System.Drawing.Point(3, 3)
        Me.ButtonFraction1.Name = "ButtonFraction1"
        Me.ButtonFraction1.Size = New System.Drawing.Size(40, 30)
        Me.ButtonFraction1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonFraction1, New DevComponents.DotNetBar.SuperTooltipInfo("Fraction 1", "", "Generated from parameters set in activity options for fraction 1.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonFraction1.TabIndex = 0
        Me.ButtonFraction1.Text = "f1"
        '
        'ButtonFraction2
        '
        Me.ButtonFraction2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonFraction2.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonFraction2.Location = New System.Drawing.Point(49, 3)
        Me.ButtonFraction2.Name = "ButtonFraction2"
        Me.ButtonFraction2.Size = New System.Drawing.Size(40, 30)
        Me.ButtonFraction2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonFraction2, New DevComponents.DotNetBar.SuperTooltipInfo("Fraction 2", "", "Generated from parameters set in activity options for fraction 2.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonFraction2.TabIndex = 2
        Me.ButtonFraction2.Text = "f2"
        '
        'ButtonIntegerNumber
        '
        Me.ButtonIntegerNumber.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonIntegerNumber.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonIntegerNumber.Location = New System.Drawing.Point(95, 3)
        Me.ButtonIntegerNumber.Name = "ButtonIntegerNumber"
        Me.ButtonIntegerNumber.Size = New System.Drawing.Size(40, 30)
        Me.ButtonIntegerNumber.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonIntegerNumber, New DevComponents.DotNetBar.SuperTooltipInfo("Integer Number", "", "Generated from parameters set in activity options for number.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonIntegerNumber.TabIndex = 1
        Me.ButtonIntegerNumber.Text = "n"
        '
        'ButtonAddition
        '
        Me.ButtonAddition.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddition.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAddition.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddition.Location = New System.Drawing.Point(141, 3)
        Me.ButtonAddition.Name = "ButtonAddition"
        Me.ButtonAddition.Size = New System.Drawing.Size(40, 30)
        Me.ButtonAddition.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAddition, New DevComponents.DotNetBar.SuperTooltipInfo("Addition", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAddition.TabIndex = 4
        Me.ButtonAddition.Text = "+"
        '
        'ButtonSubtraction
        '
        Me.ButtonSubtraction.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSubtraction.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonSubtraction.Location = New System.Drawing.Point(187, 3)
        Me.ButtonSubtraction.Name = "ButtonSubtraction"
        Me.ButtonSubtraction.Size = New System.Drawing.Size(40, 30)
        Me.ButtonSubtraction.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonSubtraction, New DevComponents.DotNetBar.SuperTooltipInfo("Subtraction", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonSubtraction.TabIndex = 5
        Me.ButtonSubtraction.Text = "-"
        '
        'ButtonMultiplication
        '
        Me.ButtonMultiplication.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMultiplication.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonMultiplication.Location = New System.Drawing.Point(233, 3)
        Me.ButtonMultiplication.Name = "ButtonMultiplication"
        Me.ButtonMultiplication.Size = New System.Drawing.Size(40, 30)
        Me.ButtonMultiplication.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonMultiplication, New DevComponents.DotNetBar.SuperTooltipInfo("Multiplication", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonMultiplication.TabIndex = 6
        Me.ButtonMultiplication.Text = "*"
        '
        'ButtonDivision
        '
        Me.ButtonDivision.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDivision.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonDivision.Location = New System.Drawing.Point(279, 3)
        Me.ButtonDivision.Name = "ButtonDivision"
        Me.ButtonDivision.Size = New System.Drawing.Size(40, 30)
        Me.ButtonDivision.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonDivision, New DevComponents.DotNetBar.SuperTooltipInfo("Division", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonDivision.TabIndex = 7
        Me.ButtonDivision.Text = "/"
        '
        'ButtonParenthesisLeft
        '
        Me.ButtonParenthesisLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonParenthesisLeft.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonParenthesisLeft.Location = New System.Drawing.Point(325, 3)
        Me.ButtonParenthesisLeft.Name = "ButtonParenthesisLeft"
        Me.ButtonParenthesisLeft.Size = New System.Drawing.Size(40, 30)
        Me.ButtonParenthesisLeft.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonParenthesisLeft, New DevComponents.DotNetBar.SuperTooltipInfo("Parenthesis Left", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonParenthesisLeft.TabIndex = 8
        Me.ButtonParenthesisLeft.Text = "("
        '
        'ButtonParenthesisRight
        '
        Me.ButtonParenthesisRight.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonParenthesisRight.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonParenthesisRight.Location = New System.Drawing.Point(371, 3)
        Me.ButtonParenthesisRight.Name = "ButtonParenthesisRight"
        Me.ButtonParenthesisRight.Size = New System.Drawing.Size(40, 30)
        Me.ButtonParenthesisRight.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonParenthesisRight, New DevComponents.DotNetBar.SuperTooltipInfo("Parenthesis Right", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonParenthesisRight.TabIndex = 9
        Me.ButtonParenthesisRight.Text = ")"
        '
        'RadPanel3
        '
        Me.RadPanel3.BackColor = System.Drawing.Color.Transparent
        Me.RadPanel3.Controls.Add(Me.RadButtonCancel)
        Me.RadPanel3.Controls.Add(Me.RadButtonOK)
        Me.RadPanel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RadPanel3.Location = New System.Drawing.Point(0, 520)
        Me.RadPanel3.Name = "RadPanel3"
        Me.RadPanel3.RootElement.EnableElementShadow = False
        Me.RadPanel3.Size = New System.Drawing.Size(594, 60)
        Me.RadPanel3.TabIndex = 41
        Me.RadPanel3.TabStop = False
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.VisualElement).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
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
        Me.RadButtonCancel.Location = New System.Drawing.Point(456, 19)
        Me.RadButtonCancel.Name = "RadButtonCancel"
        Me.RadButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonCancel.TabIndex = 45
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
        Me.RadButtonOK.Location = New System.Drawing.Point(340, 19)
        Me.RadButtonOK.Name = "RadButtonOK"
        Me.RadButtonOK.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonOK.TabIndex = 44
        Me.RadButtonOK.Text = "&OK"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(250, 55)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'SuperTooltipButtons
        '
        Me.SuperTooltipButtons.CheckTooltipPosition = False
        Me.SuperTooltipButtons.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltipButtons.DelayTooltipHideDuration = 500
        Me.SuperTooltipButtons.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltipButtons.MinimumTooltipSize = New System.Drawing.Size(250, 55)
        Me.SuperTooltipButtons.PositionBelowControl = False
        Me.SuperTooltipButtons.ShowTooltipImmediately = True
        '
        'ButtonClear
        '
        Me.ButtonClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonClear.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonClear.Image = My.Resources.Resources.Clear_32x32_scale_100
        Me.ButtonClear.Location = New System.Drawing.Point(531, 23)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(44, 44)
        Me.ButtonClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonClear, New DevComponents.DotNetBar.SuperTooltipInfo("Clear", "", "Clears the question template text box in preparation for a new word problem tem" & _
                    "plate.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonClear.TabIndex = 14
        '
        'PatternsEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(594, 580)
        Me.Controls.Add(Me.MyRadPanel2)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.RadPanel3)
        Me.Controls.Add(Me.RadRibbonBar1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(610, 500)
        Me.Name = "PatternsEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pattern Collection"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel2.ResumeLayout(False)
        Me.MyRadPanel2.PerformLayout()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutFormulaTags.ResumeLayout(False)
        CType(Me.RadPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadPanel3.ResumeLayout(False)
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxSelect As CheckBox
    Friend WithEvents SuperTooltip1 As MySuperTooltip
    Friend WithEvents SuperTooltipButtons As MySuperTooltip
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents FlowLayoutFormulaTags As FlowLayoutPanel
    Friend WithEvents ButtonIntegerNumber As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonFraction2 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAddition As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonSubtraction As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonMultiplication As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonDivision As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonParenthesisLeft As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonParenthesisRight As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonPreview As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents UndoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TextBoxPattern As DevComponents.DotNetBar.Controls.TextBoxX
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
    Friend WithEvents RadPanel3 As MyRadPanel
    Friend WithEvents MyRadPanel1 As MyRadPanel
    Friend WithEvents MyRadPanel2 As MyRadPanel
    Friend WithEvents SuperGridControl1 As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents GridColumn2 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn3 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents ButtonFraction1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents RadButtonCancel As MyRadButton
    Friend WithEvents RadButtonOK As MyRadButton
    Friend WithEvents ButtonClear As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
