Partial Class UDocumentView
    Inherits UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelDocumentViewLeftPane = New System.Windows.Forms.Panel()
        Me.PanelDocumentViewDocumentBase = New DevComponents.DotNetBar.PanelEx()
        Me.PictureBoxDocument = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStripDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GenerateActiveSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateAllSetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnswerKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsQuickDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemPanelNavigation = New DevComponents.DotNetBar.ItemPanel()
        Me.ButtonItemNavigateFirst = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNavigatePrevious = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemNavigatePosition = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemNavigateNext = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNavigateLast = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemGroupSpacing1 = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.LabelItemGoTo = New DevComponents.DotNetBar.LabelItem()
        Me.TextBoxItemGoTo = New DevComponents.DotNetBar.TextBoxItem()
        Me.ButtonItemGoTo = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemGroupSpacing2 = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItemSN = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer4 = New DevComponents.DotNetBar.ItemContainer()
        Me.LabelItemSerialNumber = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemSerialNumber = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemGroupSpacing3 = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer5 = New DevComponents.DotNetBar.ItemContainer()
        Me.LabelItemVersion = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemIncrement = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemDecrement = New DevComponents.DotNetBar.ButtonItem()
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite()
        Me.DockSiteOptions = New DevComponents.DotNetBar.DockSite()
        Me.BarOptions = New DevComponents.DotNetBar.Bar()
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.PanelExPropertyGrid = New DevComponents.DotNetBar.PanelEx()
        Me.MyPropertyGrid1 = New ZallaLor.MathResourceStudio7.MyPropertyGrid()
        Me.ItemPanelOptions = New DevComponents.DotNetBar.ItemPanel()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemCollapseAll = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemExpandAll = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemSaveOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemLoadOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.CheckBoxItemSaveOptions = New DevComponents.DotNetBar.CheckBoxItem()
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite()
        Me.DockContainerItem3 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockContainerItem2 = New DevComponents.DotNetBar.DockContainerItem()
        Me.SuperTooltip1 = New ZallaLor.MathResourceStudio7.MySuperTooltip()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PanelDocumentViewLeftPane.SuspendLayout()
        Me.PanelDocumentViewDocumentBase.SuspendLayout()
        CType(Me.PictureBoxDocument, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripDisplay.SuspendLayout()
        Me.DockSiteOptions.SuspendLayout()
        CType(Me.BarOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BarOptions.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.PanelExPropertyGrid.SuspendLayout()
        CType(Me.MyPropertyGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelDocumentViewLeftPane
        '
        Me.PanelDocumentViewLeftPane.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDocumentViewLeftPane.Controls.Add(Me.PanelDocumentViewDocumentBase)
        Me.PanelDocumentViewLeftPane.Controls.Add(Me.ItemPanelNavigation)
        Me.PanelDocumentViewLeftPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDocumentViewLeftPane.Location = New System.Drawing.Point(0, 0)
        Me.PanelDocumentViewLeftPane.Name = "PanelDocumentViewLeftPane"
        Me.PanelDocumentViewLeftPane.Size = New System.Drawing.Size(750, 1038)
        Me.PanelDocumentViewLeftPane.TabIndex = 22
        '
        'PanelDocumentViewDocumentBase
        '
        Me.PanelDocumentViewDocumentBase.AutoScroll = True
        Me.PanelDocumentViewDocumentBase.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.PanelDocumentViewDocumentBase.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelDocumentViewDocumentBase.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelDocumentViewDocumentBase.Controls.Add(Me.PictureBoxDocument)
        Me.PanelDocumentViewDocumentBase.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDocumentViewDocumentBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDocumentViewDocumentBase.Location = New System.Drawing.Point(0, 42)
        Me.PanelDocumentViewDocumentBase.Name = "PanelDocumentViewDocumentBase"
        Me.PanelDocumentViewDocumentBase.Size = New System.Drawing.Size(750, 996)
        Me.PanelDocumentViewDocumentBase.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDocumentViewDocumentBase.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDocumentViewDocumentBase.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelDocumentViewDocumentBase.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDocumentViewDocumentBase.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Right
        Me.PanelDocumentViewDocumentBase.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDocumentViewDocumentBase.Style.GradientAngle = 90
        Me.PanelDocumentViewDocumentBase.TabIndex = 20
        '
        'PictureBoxDocument
        '
        Me.PictureBoxDocument.BackColor = System.Drawing.Color.White
        Me.PictureBoxDocument.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxDocument.ContextMenuStrip = Me.ContextMenuStripDisplay
        Me.PictureBoxDocument.Location = New System.Drawing.Point(9, 9)
        Me.PictureBoxDocument.Name = "PictureBoxDocument"
        Me.PictureBoxDocument.Size = New System.Drawing.Size(694, 888)
        Me.PictureBoxDocument.TabIndex = 0
        Me.PictureBoxDocument.TabStop = False
        '
        'ContextMenuStripDisplay
        '
        Me.ContextMenuStripDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateActiveSetToolStripMenuItem, Me.GenerateAllSetsToolStripMenuItem, Me.AnswerKeyToolStripMenuItem, Me.ToolStripSeparator3, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator4, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SaveAsQuickDocumentToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator5, Me.CloseToolStripMenuItem})
        Me.ContextMenuStripDisplay.Name = "ContextMenuStripDisplay"
        Me.ContextMenuStripDisplay.Size = New System.Drawing.Size(237, 286)
        '
        'GenerateActiveSetToolStripMenuItem
        '
        Me.GenerateActiveSetToolStripMenuItem.Image = My.Resources.Resources.Execute16
        Me.GenerateActiveSetToolStripMenuItem.Name = "GenerateActiveSetToolStripMenuItem"
        Me.GenerateActiveSetToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GenerateActiveSetToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.GenerateActiveSetToolStripMenuItem.Text = "Generate Active Set"
        '
        'GenerateAllSetsToolStripMenuItem
        '
        Me.GenerateAllSetsToolStripMenuItem.Image = My.Resources.Resources.ExecuteAll16
        Me.GenerateAllSetsToolStripMenuItem.Name = "GenerateAllSetsToolStripMenuItem"
        Me.GenerateAllSetsToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GenerateAllSetsToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.GenerateAllSetsToolStripMenuItem.Text = "Generate All Sets"
        '
        'AnswerKeyToolStripMenuItem
        '
        Me.AnswerKeyToolStripMenuItem.Image = My.Resources.Resources.TickRed16
        Me.AnswerKeyToolStripMenuItem.Name = "AnswerKeyToolStripMenuItem"
        Me.AnswerKeyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.AnswerKeyToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.AnswerKeyToolStripMenuItem.Text = "Answer Key"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(233, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PasteAfterToolStripMenuItem, Me.PasteBeforeToolStripMenuItem})
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.Paste16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'PasteAfterToolStripMenuItem
        '
        Me.PasteAfterToolStripMenuItem.Name = "PasteAfterToolStripMenuItem"
        Me.PasteAfterToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteAfterToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.PasteAfterToolStripMenuItem.Text = "Paste After"
        '
        'PasteBeforeToolStripMenuItem
        '
        Me.PasteBeforeToolStripMenuItem.Name = "PasteBeforeToolStripMenuItem"
        Me.PasteBeforeToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteBeforeToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.PasteBeforeToolStripMenuItem.Text = "Paste Before"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.Delete_Red16
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(233, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = My.Resources.Resources.Save161
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Image = My.Resources.Resources.SaveAs16
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        '
        'SaveAsQuickDocumentToolStripMenuItem
        '
        Me.SaveAsQuickDocumentToolStripMenuItem.Image = My.Resources.Resources.Save_As_Template16
        Me.SaveAsQuickDocumentToolStripMenuItem.Name = "SaveAsQuickDocumentToolStripMenuItem"
        Me.SaveAsQuickDocumentToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveAsQuickDocumentToolStripMenuItem.Text = "Save As Template"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = My.Resources.Resources.Print161
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.PrintToolStripMenuItem.Text = "Print"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(233, 6)
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ItemPanelNavigation
        '
        Me.ItemPanelNavigation.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelNavigation.BackgroundStyle.BorderBottomColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ItemPanelNavigation.BackgroundStyle.BorderLeftWidth = -1
        Me.ItemPanelNavigation.BackgroundStyle.BorderRightWidth = -1
        Me.ItemPanelNavigation.BackgroundStyle.BorderTopWidth = -1
        Me.ItemPanelNavigation.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanelNavigation.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelNavigation.BackgroundStyle.PaddingTop = 2
        Me.ItemPanelNavigation.ContainerControlProcessDialogKey = True
        Me.ItemPanelNavigation.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelNavigation.DragDropSupport = True
        Me.ItemPanelNavigation.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNavigateFirst, Me.ButtonItemNavigatePrevious, Me.LabelItemNavigatePosition, Me.ButtonItemNavigateNext, Me.ButtonItemNavigateLast, Me.LabelItemGroupSpacing1, Me.ItemContainer1, Me.ButtonItemGoTo, Me.LabelItemGroupSpacing2, Me.LabelItemSN, Me.ItemContainer4, Me.LabelItemGroupSpacing3, Me.ItemContainer5})
        Me.ItemPanelNavigation.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelNavigation.Location = New System.Drawing.Point(0, 0)
        Me.ItemPanelNavigation.Name = "ItemPanelNavigation"
        Me.ItemPanelNavigation.Size = New System.Drawing.Size(750, 42)
        Me.ItemPanelNavigation.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ItemPanelNavigation.TabIndex = 21
        Me.ItemPanelNavigation.Text = "ItemPanel1"
        '
        'ButtonItemNavigateFirst
        '
        Me.ButtonItemNavigateFirst.Image = My.Resources.Resources.DB_First_32x32_scale_100
        Me.ButtonItemNavigateFirst.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigateFirst.Name = "ButtonItemNavigateFirst"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemNavigateFirst, New DevComponents.DotNetBar.SuperTooltipInfo("First (Alt+Home)", "", "Move to the first page.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'ButtonItemNavigatePrevious
        '
        Me.ButtonItemNavigatePrevious.Image = My.Resources.Resources.DB_Previous_32x32_scale_100
        Me.ButtonItemNavigatePrevious.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigatePrevious.Name = "ButtonItemNavigatePrevious"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemNavigatePrevious, New DevComponents.DotNetBar.SuperTooltipInfo("Previous (Alt+Left)", "", "Move to the previous page.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'LabelItemNavigatePosition
        '
        Me.LabelItemNavigatePosition.Name = "LabelItemNavigatePosition"
        Me.LabelItemNavigatePosition.Text = "1 of 1"
        Me.LabelItemNavigatePosition.Tooltip = "Position"
        '
        'ButtonItemNavigateNext
        '
        Me.ButtonItemNavigateNext.Image = My.Resources.Resources.DB_Next_32x32_scale_100
        Me.ButtonItemNavigateNext.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigateNext.Name = "ButtonItemNavigateNext"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemNavigateNext, New DevComponents.DotNetBar.SuperTooltipInfo("Next (Alt+Right)", "", "Move to the next page.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'ButtonItemNavigateLast
        '
        Me.ButtonItemNavigateLast.Image = My.Resources.Resources.DB_Last_32x32_scale_100
        Me.ButtonItemNavigateLast.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigateLast.Name = "ButtonItemNavigateLast"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemNavigateLast, New DevComponents.DotNetBar.SuperTooltipInfo("Last (Alt+End)", "", "Move to the last page.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'LabelItemGroupSpacing1
        '
        Me.LabelItemGroupSpacing1.BeginGroup = True
        Me.LabelItemGroupSpacing1.Name = "LabelItemGroupSpacing1"
        Me.LabelItemGroupSpacing1.PaddingRight = 10
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemGoTo, Me.TextBoxItemGoTo})
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'LabelItemGoTo
        '
        Me.LabelItemGoTo.Name = "LabelItemGoTo"
        Me.LabelItemGoTo.Text = "Go to page:"
        '
        'TextBoxItemGoTo
        '
        Me.TextBoxItemGoTo.MaxLength = 5
        Me.TextBoxItemGoTo.Name = "TextBoxItemGoTo"
        Me.TextBoxItemGoTo.TextBoxWidth = 48
        Me.TextBoxItemGoTo.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'ButtonItemGoTo
        '
        Me.ButtonItemGoTo.Image = My.Resources.Resources.Arrow_Right_Blue_24x24_scale_100
        Me.ButtonItemGoTo.ImagePaddingHorizontal = 16
        Me.ButtonItemGoTo.Name = "ButtonItemGoTo"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemGoTo, New DevComponents.DotNetBar.SuperTooltipInfo("Go To", "", "Go to the selected page, question, or item.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'LabelItemGroupSpacing2
        '
        Me.LabelItemGroupSpacing2.BeginGroup = True
        Me.LabelItemGroupSpacing2.Name = "LabelItemGroupSpacing2"
        Me.LabelItemGroupSpacing2.PaddingRight = 8
        '
        'LabelItemSN
        '
        Me.LabelItemSN.Name = "LabelItemSN"
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelItemSN, New DevComponents.DotNetBar.SuperTooltipInfo("Serial Number", "", "Serial number is based on the current number of seconds that have passed since t" &
        "he year 2015. The SN can be displayed in the header, footer, and title group usin" &
        "g the <sn> tag.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelItemSN.Text = "SN:"
        '
        'ItemContainer4
        '
        Me.ItemContainer4.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemContainer4.BackgroundStyle.BorderRightWidth = 1
        Me.ItemContainer4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer4.Name = "ItemContainer4"
        Me.ItemContainer4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemSerialNumber, Me.ButtonItemSerialNumber})
        Me.ItemContainer4.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer4.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'LabelItemSerialNumber
        '
        Me.LabelItemSerialNumber.Name = "LabelItemSerialNumber"
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelItemSerialNumber, New DevComponents.DotNetBar.SuperTooltipInfo("Serial Number", "", "Serial number is based on the current number of seconds that have passed since t" &
        "he year 2015. The SN can be displayed in the header, footer, and title group usin" &
        "g the <sn> tag.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'ButtonItemSerialNumber
        '
        Me.ButtonItemSerialNumber.Name = "ButtonItemSerialNumber"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemSerialNumber, New DevComponents.DotNetBar.SuperTooltipInfo("Get New Serial Number", "", "Get a new serial number based on the current number of seconds that have passed si" &
        "nce the year 2015.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonItemSerialNumber.Symbol = ChrW(&HF106)
        Me.ButtonItemSerialNumber.SymbolSize = 12.0!
        Me.ButtonItemSerialNumber.Text = "ButtonItem1"
        '
        'LabelItemGroupSpacing3
        '
        Me.LabelItemGroupSpacing3.BeginGroup = True
        Me.LabelItemGroupSpacing3.Name = "LabelItemGroupSpacing3"
        Me.LabelItemGroupSpacing3.PaddingRight = 8
        '
        'ItemContainer5
        '
        Me.ItemContainer5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer5.Name = "ItemContainer5"
        Me.ItemContainer5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemVersion, Me.ItemContainer6})
        Me.ItemContainer5.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer5.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'LabelItemVersion
        '
        Me.LabelItemVersion.Name = "LabelItemVersion"
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelItemVersion, New DevComponents.DotNetBar.SuperTooltipInfo("Version Number", "", "The version number for the current document. The version number can be displayed " &
        "in the header, footer, and title group using the <v> tag.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelItemVersion.Text = "Version: 1"
        Me.LabelItemVersion.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'ItemContainer6
        '
        Me.ItemContainer6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemIncrement, Me.ButtonItemDecrement})
        Me.SuperTooltip1.SetSuperTooltip(Me.ItemContainer6, New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.ItemContainer6.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemIncrement
        '
        Me.ButtonItemIncrement.Name = "ButtonItemIncrement"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemIncrement, New DevComponents.DotNetBar.SuperTooltipInfo("Increment Version", "", "Increment the current document version number by one.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonItemIncrement.Symbol = ChrW(&HF106)
        Me.ButtonItemIncrement.SymbolSize = 12.0!
        Me.ButtonItemIncrement.Text = "ButtonItem1"
        '
        'ButtonItemDecrement
        '
        Me.ButtonItemDecrement.Name = "ButtonItemDecrement"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemDecrement, New DevComponents.DotNetBar.SuperTooltipInfo("Decrement Version", "", "Decrement the current document version number by one.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonItemDecrement.Symbol = ChrW(&HF107)
        Me.ButtonItemDecrement.SymbolSize = 12.0!
        Me.ButtonItemDecrement.Text = "ButtonItem2"
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlY)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.DockSite4
        Me.DotNetBarManager1.EnableFullSizeDock = False
        Me.DotNetBarManager1.LeftDockSite = Me.DockSite1
        Me.DotNetBarManager1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.DotNetBarManager1.MinimumClientSize = New System.Drawing.Size(300, 200)
        Me.DotNetBarManager1.ParentForm = Nothing
        Me.DotNetBarManager1.ParentUserControl = Me
        Me.DotNetBarManager1.RightDockSite = Me.DockSiteOptions
        Me.DotNetBarManager1.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManager1.TopDockSite = Me.DockSite3
        '
        'DockSite4
        '
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite4.Location = New System.Drawing.Point(0, 1038)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite4.TabIndex = 27
        Me.DockSite4.TabStop = False
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite1.Location = New System.Drawing.Point(0, 0)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(0, 1038)
        Me.DockSite1.TabIndex = 24
        Me.DockSite1.TabStop = False
        '
        'DockSiteOptions
        '
        Me.DockSiteOptions.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSiteOptions.Controls.Add(Me.BarOptions)
        Me.DockSiteOptions.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSiteOptions.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.BarOptions, 297, 1038)}, DevComponents.DotNetBar.eOrientation.Horizontal)
        Me.DockSiteOptions.Location = New System.Drawing.Point(750, 0)
        Me.DockSiteOptions.Name = "DockSiteOptions"
        Me.DockSiteOptions.Size = New System.Drawing.Size(300, 1038)
        Me.DockSiteOptions.TabIndex = 25
        Me.DockSiteOptions.TabStop = False
        '
        'BarOptions
        '
        Me.BarOptions.AccessibleDescription = "DotNetBar Bar (BarOptions)"
        Me.BarOptions.AccessibleName = "DotNetBar Bar"
        Me.BarOptions.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.BarOptions.AutoCreateCaptionMenu = False
        Me.BarOptions.AutoSyncBarCaption = True
        Me.BarOptions.CanCustomize = False
        Me.BarOptions.CanDockBottom = False
        Me.BarOptions.CanDockLeft = False
        Me.BarOptions.CanDockRight = False
        Me.BarOptions.CanDockTab = False
        Me.BarOptions.CanDockTop = False
        Me.BarOptions.CanReorderTabs = False
        Me.BarOptions.CanUndock = False
        Me.BarOptions.Controls.Add(Me.PanelDockContainer1)
        Me.BarOptions.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarOptions.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.BarOptions.IsMaximized = False
        Me.BarOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem1})
        Me.BarOptions.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarOptions.Location = New System.Drawing.Point(3, 0)
        Me.BarOptions.Name = "BarOptions"
        Me.BarOptions.Size = New System.Drawing.Size(297, 1038)
        Me.BarOptions.Stretch = True
        Me.BarOptions.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.BarOptions.TabIndex = 0
        Me.BarOptions.TabStop = False
        Me.BarOptions.Text = "Document Options"
        '
        'PanelDockContainer1
        '
        Me.PanelDockContainer1.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelDockContainer1.Controls.Add(Me.PanelExPropertyGrid)
        Me.PanelDockContainer1.Controls.Add(Me.ItemPanelOptions)
        Me.PanelDockContainer1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer1.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        Me.PanelDockContainer1.Size = New System.Drawing.Size(291, 1012)
        Me.PanelDockContainer1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelDockContainer1.Style.GradientAngle = 90
        Me.PanelDockContainer1.TabIndex = 0
        '
        'PanelExPropertyGrid
        '
        Me.PanelExPropertyGrid.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExPropertyGrid.ColorSchemeStyle = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PanelExPropertyGrid.Controls.Add(Me.MyPropertyGrid1)
        Me.PanelExPropertyGrid.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelExPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExPropertyGrid.Location = New System.Drawing.Point(0, 30)
        Me.PanelExPropertyGrid.Name = "PanelExPropertyGrid"
        Me.PanelExPropertyGrid.Size = New System.Drawing.Size(291, 982)
        Me.PanelExPropertyGrid.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExPropertyGrid.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExPropertyGrid.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExPropertyGrid.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExPropertyGrid.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExPropertyGrid.Style.GradientAngle = 90
        Me.PanelExPropertyGrid.TabIndex = 25
        '
        'MyPropertyGrid1
        '
        Me.MyPropertyGrid1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MyPropertyGrid1.CurrentObject = Nothing
        Me.MyPropertyGrid1.Location = New System.Drawing.Point(29, 28)
        Me.MyPropertyGrid1.Name = "MyPropertyGrid1"
        Me.MyPropertyGrid1.Size = New System.Drawing.Size(150, 200)
        Me.MyPropertyGrid1.TabIndex = 0
        Me.MyPropertyGrid1.Text = "MyPropertyGrid1"
        '
        'ItemPanelOptions
        '
        Me.ItemPanelOptions.BackgroundStyle.BorderBottomWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderLeftWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderRightWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderTopWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanelOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelOptions.ContainerControlProcessDialogKey = True
        Me.ItemPanelOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelOptions.DragDropSupport = True
        Me.ItemPanelOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2, Me.ItemContainer3})
        Me.ItemPanelOptions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelOptions.Location = New System.Drawing.Point(0, 0)
        Me.ItemPanelOptions.Name = "ItemPanelOptions"
        Me.ItemPanelOptions.Size = New System.Drawing.Size(291, 30)
        Me.ItemPanelOptions.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ItemPanelOptions.TabIndex = 26
        Me.ItemPanelOptions.Text = "ItemPanel1"
        '
        'ItemContainer2
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCollapseAll, Me.ButtonItemExpandAll})
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemCollapseAll
        '
        Me.ButtonItemCollapseAll.Image = My.Resources.Resources.Collapse_16x16_scale_100
        Me.ButtonItemCollapseAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCollapseAll.Name = "ButtonItemCollapseAll"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemCollapseAll, New DevComponents.DotNetBar.SuperTooltipInfo("Collapse All", "", "Collapse all the options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'ButtonItemExpandAll
        '
        Me.ButtonItemExpandAll.Image = My.Resources.Resources.Expand_16x16_scale_100
        Me.ButtonItemExpandAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemExpandAll.Name = "ButtonItemExpandAll"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemExpandAll, New DevComponents.DotNetBar.SuperTooltipInfo("Expand All", "", "Expand all the options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'ItemContainer3
        '
        Me.ItemContainer3.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemContainer3.BackgroundStyle.BorderLeftColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ItemContainer3.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.BackgroundStyle.MarginLeft = 8
        Me.ItemContainer3.BackgroundStyle.PaddingLeft = 8
        Me.ItemContainer3.ItemSpacing = 4
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSaveOptions, Me.ButtonItemLoadOptions, Me.CheckBoxItemSaveOptions})
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemSaveOptions
        '
        Me.ButtonItemSaveOptions.Image = My.Resources.Resources.dbTable_Save_16x16_scale_100
        Me.ButtonItemSaveOptions.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSaveOptions.Name = "ButtonItemSaveOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemSaveOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Save Options", "", "Save the current option settings.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'ButtonItemLoadOptions
        '
        Me.ButtonItemLoadOptions.Image = My.Resources.Resources.dbTable_Download_16x16_scale_100
        Me.ButtonItemLoadOptions.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemLoadOptions.Name = "ButtonItemLoadOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemLoadOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Load Options", "", "Load the currently saved options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        '
        'CheckBoxItemSaveOptions
        '
        Me.CheckBoxItemSaveOptions.Checked = True
        Me.CheckBoxItemSaveOptions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxItemSaveOptions.Name = "CheckBoxItemSaveOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxItemSaveOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Save Options on Close", "", "If checked, the current option settings are automatically saved when options are c" &
        "losed.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxItemSaveOptions.Text = "Save options on close"
        '
        'DockContainerItem1
        '
        Me.DockContainerItem1.Control = Me.PanelDockContainer1
        Me.DockContainerItem1.Name = "DockContainerItem1"
        Me.DockContainerItem1.Text = "Document Options"
        '
        'DockSite8
        '
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Location = New System.Drawing.Point(0, 1038)
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite8.TabIndex = 31
        Me.DockSite8.TabStop = False
        '
        'DockSite5
        '
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Location = New System.Drawing.Point(0, 0)
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 1038)
        Me.DockSite5.TabIndex = 28
        Me.DockSite5.TabStop = False
        '
        'DockSite6
        '
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Location = New System.Drawing.Point(1050, 0)
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 1038)
        Me.DockSite6.TabIndex = 29
        Me.DockSite6.TabStop = False
        '
        'DockSite7
        '
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Location = New System.Drawing.Point(0, 0)
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite7.TabIndex = 30
        Me.DockSite7.TabStop = False
        '
        'DockSite3
        '
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite3.Location = New System.Drawing.Point(0, 0)
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite3.TabIndex = 26
        Me.DockSite3.TabStop = False
        '
        'DockContainerItem3
        '
        Me.DockContainerItem3.Name = "DockContainerItem3"
        Me.DockContainerItem3.Text = "DockContainerItem3"
        '
        'DockContainerItem2
        '
        Me.DockContainerItem2.Name = "DockContainerItem2"
        Me.DockContainerItem2.Text = "Exercise Sets"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(220, 55)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'UDocumentView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.PanelDocumentViewLeftPane)
        Me.Controls.Add(Me.DockSiteOptions)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "UDocumentView"
        Me.Size = New System.Drawing.Size(1050, 1038)
        Me.PanelDocumentViewLeftPane.ResumeLayout(False)
        Me.PanelDocumentViewDocumentBase.ResumeLayout(False)
        CType(Me.PictureBoxDocument, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripDisplay.ResumeLayout(False)
        Me.DockSiteOptions.ResumeLayout(False)
        CType(Me.BarOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BarOptions.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.PanelExPropertyGrid.ResumeLayout(False)
        CType(Me.MyPropertyGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
