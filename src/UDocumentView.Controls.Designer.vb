Partial Class UDocumentView
	Inherits System.Windows.Forms.UserControl

    Friend WithEvents PanelDocumentViewLeftPane As System.Windows.Forms.Panel
    Friend WithEvents PictureBoxDocument As System.Windows.Forms.PictureBox
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSiteOptions As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
    Friend WithEvents BarOptions As DevComponents.DotNetBar.Bar
    Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents PanelExPropertyGrid As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelDocumentViewDocumentBase As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ContextMenuStripDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents GenerateActiveSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateAllSetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnswerKeyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsQuickDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteAfterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemPanelOptions As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemCollapseAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemExpandAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemSaveOptions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CheckBoxItemSaveOptions As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents ItemPanelNavigation As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ButtonItemNavigateFirst As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemNavigatePrevious As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelItemNavigatePosition As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ButtonItemNavigateNext As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemNavigateLast As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemLoadOptions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SuperTooltip1 As MySuperTooltip
    Friend WithEvents DockContainerItem2 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents DockContainerItem3 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents LabelItemGroupSpacing1 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer

End Class
