<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWorkspace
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
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.ItemPanelDesignGallery = New DevComponents.DotNetBar.ItemPanel()
        Me.ButtonItemDesignGallery = New DevComponents.DotNetBar.ButtonItem()
        Me.MenuItemAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSelfTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemCheckForUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemKeyColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemAnswerLines = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGlobalOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPreferences = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip()
        Me.TabControlDocuments = New DevComponents.DotNetBar.SuperTabControl()
        Me.PanelZoom = New System.Windows.Forms.Panel()
        Me.ItemPanelZoom = New DevComponents.DotNetBar.ItemPanel()
        Me.SliderItemZoom = New DevComponents.DotNetBar.SliderItem()
        Me.LabelZoom = New System.Windows.Forms.Label()
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemNewFromTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemRecent = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSaveAsTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSaveItemOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemPageSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemQuickPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPasteBefore = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPasteAfter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemActivity = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemDesignElement = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSection = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemAnswerBlock = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemSaveDesignGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemLoadDesignGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDocument = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGenerate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGenerateAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemShuffle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemShuffleAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemAnswerKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemShowAnswerBanks = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHideAnswerBanks = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemShowTitles = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHideTitles = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemNumbering = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemBackground = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHeader = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemFooter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGlobalFonts = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGlobalColors = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemSerialNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemIncrementVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemZoomWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemZoomPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemFirstPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPreviousPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemNextPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemLastPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonNew = New System.Windows.Forms.ToolStripButton()
        Me.ButtonOpen = New System.Windows.Forms.ToolStripButton()
        Me.ButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.Separator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ButtonUndo = New System.Windows.Forms.ToolStripButton()
        Me.ButtonRedo = New System.Windows.Forms.ToolStripButton()
        Me.Separator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ButtonCut = New System.Windows.Forms.ToolStripButton()
        Me.ButtonCopy = New System.Windows.Forms.ToolStripButton()
        Me.ButtonPaste = New System.Windows.Forms.ToolStripButton()
        Me.ButtonDelete = New System.Windows.Forms.ToolStripButton()
        Me.Separator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ButtonMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.ButtonMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.MenuStripMain.SuspendLayout()
        Me.ToolStripMain.SuspendLayout()
        Me.PanelZoom.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.MenuEdit, Me.MenuInsert, Me.MenuDocument, Me.MenuView, Me.MenuHelp})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(1184, 24)
        Me.MenuStripMain.TabIndex = 0
        Me.MenuItemNew.Name = "MenuItemNew"
        Me.MenuItemNew.Text = "&New"
        Me.MenuItemNewFromTemplate.Name = "MenuItemNewFromTemplate"
        Me.MenuItemNewFromTemplate.Text = "New from &Template..."
        Me.MenuItemOpen.Name = "MenuItemOpen"
        Me.MenuItemOpen.Text = "&Open..."
        Me.MenuItemRecent.Name = "MenuItemRecent"
        Me.MenuItemRecent.Text = "&Recent Documents"
        Me.MenuItemSave.Name = "MenuItemSave"
        Me.MenuItemSave.Text = "&Save"
        Me.MenuItemSaveAs.Name = "MenuItemSaveAs"
        Me.MenuItemSaveAs.Text = "Save &As..."
        Me.MenuItemSaveAsTemplate.Name = "MenuItemSaveAsTemplate"
        Me.MenuItemSaveAsTemplate.Text = "Save as Te&mplate..."
        Me.MenuItemSaveItemOptions.Name = "MenuItemSaveItemOptions"
        Me.MenuItemSaveItemOptions.Text = "Save Item &Options"
        Me.MenuItemClose.Name = "MenuItemClose"
        Me.MenuItemClose.Text = "&Close"
        Me.MenuItemPageSetup.Name = "MenuItemPageSetup"
        Me.MenuItemPageSetup.Text = "Page Set&up..."
        Me.MenuItemPrint.Name = "MenuItemPrint"
        Me.MenuItemPrint.Text = "&Print..."
        Me.MenuItemQuickPrint.Name = "MenuItemQuickPrint"
        Me.MenuItemQuickPrint.Text = "&Quick Print"
        Me.MenuItemExit.Name = "MenuItemExit"
        Me.MenuItemExit.Text = "E&xit"
        Me.MenuItemPreferences.Name = "MenuItemPreferences"
        Me.MenuItemPreferences.Text = "Pr&eferences..."
        Me.MenuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemNew, Me.MenuItemNewFromTemplate, Me.MenuItemOpen, Me.MenuItemRecent, Me.Separator1, Me.MenuItemSave, Me.MenuItemSaveAs, Me.MenuItemSaveAsTemplate, Me.MenuItemSaveItemOptions, Me.MenuItemClose, Me.Separator2, Me.MenuItemPageSetup, Me.MenuItemPrint, Me.MenuItemQuickPrint, Me.MenuItemPreferences, Me.Separator3, Me.MenuItemExit})
        Me.MenuFile.Name = "MenuFile"
        Me.MenuFile.Text = "&File"
        Me.MenuItemUndo.Name = "MenuItemUndo"
        Me.MenuItemUndo.Text = "&Undo"
        Me.MenuItemRedo.Name = "MenuItemRedo"
        Me.MenuItemRedo.Text = "&Redo"
        Me.MenuItemCut.Name = "MenuItemCut"
        Me.MenuItemCut.Text = "Cu&t"
        Me.MenuItemCopy.Name = "MenuItemCopy"
        Me.MenuItemCopy.Text = "&Copy"
        Me.MenuItemPasteBefore.Name = "MenuItemPasteBefore"
        Me.MenuItemPasteBefore.Text = "Paste &Before"
        Me.MenuItemPasteAfter.Name = "MenuItemPasteAfter"
        Me.MenuItemPasteAfter.Text = "&Paste After"
        Me.MenuItemDelete.Name = "MenuItemDelete"
        Me.MenuItemDelete.Text = "&Delete"
        Me.MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemUndo, Me.MenuItemRedo, Me.Separator4, Me.MenuItemCut, Me.MenuItemCopy, Me.MenuItemPasteBefore, Me.MenuItemPasteAfter, Me.MenuItemDelete})
        Me.MenuEdit.Name = "MenuEdit"
        Me.MenuEdit.Text = "&Edit"
        Me.MenuItemActivity.Name = "MenuItemActivity"
        Me.MenuItemActivity.Text = "&Activity"
        Me.MenuItemDesignElement.Name = "MenuItemDesignElement"
        Me.MenuItemDesignElement.Text = "&Design Element"
        Me.MenuItemSection.Name = "MenuItemSection"
        Me.MenuItemSection.Text = "&Section"
        Me.MenuItemAnswerBlock.Name = "MenuItemAnswerBlock"
        Me.MenuItemAnswerBlock.Text = "Cumulative Answer &Block"
        Me.MenuItemSaveDesignGroup.Name = "MenuItemSaveDesignGroup"
        Me.MenuItemSaveDesignGroup.Text = "Save Design &Group..."
        Me.MenuItemLoadDesignGroup.Name = "MenuItemLoadDesignGroup"
        Me.MenuItemLoadDesignGroup.Text = "&Load Design Group..."
        Me.MenuInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemActivity, Me.MenuItemDesignElement, Me.MenuItemSection, Me.MenuItemAnswerBlock, Me.Separator5, Me.MenuItemSaveDesignGroup, Me.MenuItemLoadDesignGroup})
        Me.MenuInsert.Name = "MenuInsert"
        Me.MenuInsert.Text = "&Insert"
        Me.MenuItemGenerate.Name = "MenuItemGenerate"
        Me.MenuItemGenerate.Text = "&Generate"
        Me.MenuItemGenerateAll.Name = "MenuItemGenerateAll"
        Me.MenuItemGenerateAll.Text = "Generate A&ll"
        Me.MenuItemShuffle.Name = "MenuItemShuffle"
        Me.MenuItemShuffle.Text = "&Shuffle"
        Me.MenuItemShuffleAll.Name = "MenuItemShuffleAll"
        Me.MenuItemShuffleAll.Text = "Shuffle All"
        Me.MenuItemAnswerKey.Name = "MenuItemAnswerKey"
        Me.MenuItemAnswerKey.Text = "Answer &Key"
        Me.MenuItemShowAnswerBanks.Name = "MenuItemShowAnswerBanks"
        Me.MenuItemShowAnswerBanks.Text = "Show Answer Banks"
        Me.MenuItemHideAnswerBanks.Name = "MenuItemHideAnswerBanks"
        Me.MenuItemHideAnswerBanks.Text = "Hide Answer Banks"
        Me.MenuItemShowTitles.Name = "MenuItemShowTitles"
        Me.MenuItemShowTitles.Text = "Show Titles"
        Me.MenuItemHideTitles.Name = "MenuItemHideTitles"
        Me.MenuItemHideTitles.Text = "Hide Titles"
        Me.MenuItemNumbering.Name = "MenuItemNumbering"
        Me.MenuItemNumbering.Text = "&Numbering..."
        Me.MenuItemBackground.Name = "MenuItemBackground"
        Me.MenuItemBackground.Text = "&Background..."
        Me.MenuItemHeader.Name = "MenuItemHeader"
        Me.MenuItemHeader.Text = "&Header..."
        Me.MenuItemFooter.Name = "MenuItemFooter"
        Me.MenuItemFooter.Text = "&Footer..."
        Me.MenuItemGlobalFonts.Name = "MenuItemGlobalFonts"
        Me.MenuItemGlobalFonts.Text = "Global &Fonts..."
        Me.MenuItemGlobalColors.Name = "MenuItemGlobalColors"
        Me.MenuItemGlobalColors.Text = "Global &Colors..."
        Me.MenuItemSerialNumber.Name = "MenuItemSerialNumber"
        Me.MenuItemSerialNumber.Text = "New Serial Number"
        Me.MenuItemIncrementVersion.Name = "MenuItemIncrementVersion"
        Me.MenuItemIncrementVersion.Text = "Increment Version Number"
        Me.MenuItemGlobalOptions.Name = "MenuItemGlobalOptions"
        Me.MenuItemGlobalOptions.Text = "Answer Banks and &Titles..."
        Me.MenuItemAnswerLines.Name = "MenuItemAnswerLines"
        Me.MenuItemAnswerLines.Text = "Answer &Lines..."
        Me.MenuItemKeyColor.Name = "MenuItemKeyColor"
        Me.MenuItemKeyColor.Text = "Answer Key C&olor..."
        Me.MenuDocument.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemGenerate, Me.MenuItemGenerateAll, Me.MenuItemShuffle, Me.MenuItemShuffleAll, Me.Separator6, Me.MenuItemAnswerKey, Me.MenuItemShowAnswerBanks, Me.MenuItemHideAnswerBanks, Me.MenuItemShowTitles, Me.MenuItemHideTitles, Me.MenuItemGlobalOptions, Me.MenuItemAnswerLines, Me.MenuItemKeyColor, Me.Separator7, Me.MenuItemNumbering, Me.MenuItemBackground, Me.MenuItemHeader, Me.MenuItemFooter, Me.MenuItemGlobalFonts, Me.MenuItemGlobalColors, Me.Separator8, Me.MenuItemSerialNumber, Me.MenuItemIncrementVersion})
        Me.MenuDocument.Name = "MenuDocument"
        Me.MenuDocument.Text = "&Document"
        Me.MenuItemZoomWidth.Name = "MenuItemZoomWidth"
        Me.MenuItemZoomWidth.Text = "Page &Width"
        Me.MenuItemZoomPage.Name = "MenuItemZoomPage"
        Me.MenuItemZoomPage.Text = "Whole &Page"
        Me.MenuItemFirstPage.Name = "MenuItemFirstPage"
        Me.MenuItemFirstPage.Text = "&First Page"
        Me.MenuItemPreviousPage.Name = "MenuItemPreviousPage"
        Me.MenuItemPreviousPage.Text = "&Previous Page"
        Me.MenuItemNextPage.Name = "MenuItemNextPage"
        Me.MenuItemNextPage.Text = "&Next Page"
        Me.MenuItemLastPage.Name = "MenuItemLastPage"
        Me.MenuItemLastPage.Text = "&Last Page"
        Me.MenuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemZoomWidth, Me.MenuItemZoomPage, Me.Separator9, Me.MenuItemFirstPage, Me.MenuItemPreviousPage, Me.MenuItemNextPage, Me.MenuItemLastPage})
        Me.MenuView.Name = "MenuView"
        Me.MenuView.Text = "&View"
        Me.ButtonNew.Name = "ButtonNew"
        Me.ButtonNew.Text = "New"
        Me.ButtonNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonNew.Image = My.Resources.Document_Green_16x16_scale_100
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Text = "Open"
        Me.ButtonOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonOpen.Image = My.Resources.Folder_Open_2_16x16_scale_100
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonSave.Image = My.Resources.Save_16x16_scale_100
        Me.ButtonUndo.Name = "ButtonUndo"
        Me.ButtonUndo.Text = "Undo"
        Me.ButtonUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonUndo.Image = My.Resources.Undo_16x16_scale_100
        Me.ButtonRedo.Name = "ButtonRedo"
        Me.ButtonRedo.Text = "Redo"
        Me.ButtonRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonRedo.Image = My.Resources.Redo_16x16_scale_100
        Me.ButtonCut.Name = "ButtonCut"
        Me.ButtonCut.Text = "Cut"
        Me.ButtonCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonCut.Image = My.Resources.Cut_16x16_scale_100
        Me.ButtonCopy.Name = "ButtonCopy"
        Me.ButtonCopy.Text = "Copy"
        Me.ButtonCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonCopy.Image = My.Resources.Copy_16x16_scale_100
        Me.ButtonPaste.Name = "ButtonPaste"
        Me.ButtonPaste.Text = "Paste"
        Me.ButtonPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonPaste.Image = My.Resources.Paste16
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Text = "Delete"
        Me.ButtonDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ButtonDelete.Image = My.Resources.Delete_16x16_scale_100
        Me.ButtonMoveUp.Name = "ButtonMoveUp"
        Me.ButtonMoveUp.Text = "Move Up"
        Me.ButtonMoveDown.Name = "ButtonMoveDown"
        Me.ButtonMoveDown.Text = "Move Down"
        Me.MenuItemHelp.Name = "MenuItemHelp"
        Me.MenuItemHelp.Text = "&Help"
        Me.MenuItemCheckForUpdates.Name = "MenuItemCheckForUpdates"
        Me.MenuItemCheckForUpdates.Text = "Check for &Updates..."
        Me.MenuItemSelfTest.Name = "MenuItemSelfTest"
        Me.MenuItemSelfTest.Text = "&Self-Test..."
        Me.MenuItemAbout.Name = "MenuItemAbout"
        Me.MenuItemAbout.Text = "&About..."
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemHelp, Me.MenuItemCheckForUpdates, Me.MenuItemSelfTest, Me.MenuItemAbout})
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Text = "&Help"
        '
        'ToolStripMain
        '
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonNew, Me.ButtonOpen, Me.ButtonSave, Me.Separator10, Me.ButtonUndo, Me.ButtonRedo, Me.Separator11, Me.ButtonCut, Me.ButtonCopy, Me.ButtonPaste, Me.ButtonDelete, Me.Separator12, Me.ButtonMoveUp, Me.ButtonMoveDown})
        Me.ToolStripMain.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripMain.Name = "ToolStripMain"
        Me.ToolStripMain.Size = New System.Drawing.Size(1184, 25)
        Me.ToolStripMain.TabIndex = 1
        '
        'TabControlDocuments
        '
        Me.TabControlDocuments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlDocuments.Location = New System.Drawing.Point(0, 49)
        Me.TabControlDocuments.Name = "TabControlDocuments"
        Me.TabControlDocuments.Size = New System.Drawing.Size(1184, 684)
        Me.TabControlDocuments.TabIndex = 2
        '
        'PanelZoom
        '
        Me.PanelZoom.Controls.Add(Me.ItemPanelDesignGallery)
        Me.PanelZoom.Controls.Add(Me.ItemPanelZoom)
        Me.PanelZoom.Controls.Add(Me.LabelZoom)
        Me.PanelZoom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelZoom.Location = New System.Drawing.Point(0, 733)
        Me.PanelZoom.Name = "PanelZoom"
        Me.PanelZoom.Size = New System.Drawing.Size(1184, 28)
        Me.PanelZoom.TabIndex = 3
        '
        'ItemPanelDesignGallery
        '
        Me.ItemPanelDesignGallery.Dock = System.Windows.Forms.DockStyle.Left
        Me.ItemPanelDesignGallery.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemDesignGallery})
        Me.ItemPanelDesignGallery.Name = "ItemPanelDesignGallery"
        Me.ItemPanelDesignGallery.Size = New System.Drawing.Size(160, 28)
        Me.ItemPanelDesignGallery.TabIndex = 2
        '
        'ButtonItemDesignGallery
        '
        Me.ButtonItemDesignGallery.Name = "ButtonItemDesignGallery"
        Me.ButtonItemDesignGallery.Text = "Design Groups"
        '
        'ItemPanelZoom
        '
        Me.ItemPanelZoom.Dock = System.Windows.Forms.DockStyle.Right
        Me.ItemPanelZoom.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SliderItemZoom})
        Me.ItemPanelZoom.Name = "ItemPanelZoom"
        Me.ItemPanelZoom.Size = New System.Drawing.Size(200, 28)
        Me.ItemPanelZoom.TabIndex = 0
        '
        'SliderItemZoom
        '
        Me.SliderItemZoom.Maximum = 400
        Me.SliderItemZoom.Minimum = 10
        Me.SliderItemZoom.Name = "SliderItemZoom"
        Me.SliderItemZoom.Value = 100
        '
        'LabelZoom
        '
        Me.LabelZoom.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelZoom.Name = "LabelZoom"
        Me.LabelZoom.Size = New System.Drawing.Size(50, 28)
        Me.LabelZoom.TabIndex = 1
        Me.LabelZoom.Text = "100%"
        Me.LabelZoom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormWorkspace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 761)
        Me.Controls.Add(Me.TabControlDocuments)
        Me.Controls.Add(Me.PanelZoom)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Controls.Add(Me.MenuStripMain)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "FormWorkspace"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Maths Worksheets"
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.PanelZoom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuItemPreferences As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGlobalOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAnswerLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemKeyColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemCheckForUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSelfTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemPanelDesignGallery As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ButtonItemDesignGallery As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents TabControlDocuments As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents PanelZoom As System.Windows.Forms.Panel
    Friend WithEvents ItemPanelZoom As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents SliderItemZoom As DevComponents.DotNetBar.SliderItem
    Friend WithEvents LabelZoom As System.Windows.Forms.Label
    Friend WithEvents MenuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemNewFromTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemRecent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSaveAsTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSaveItemOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemPageSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemQuickPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPasteBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPasteAfter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemActivity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemDesignElement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAnswerBlock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemSaveDesignGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemLoadDesignGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDocument As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGenerate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGenerateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemShuffle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemShuffleAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemAnswerKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemShowAnswerBanks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemHideAnswerBanks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemShowTitles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemHideTitles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemNumbering As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemBackground As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemHeader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemFooter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGlobalFonts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGlobalColors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemSerialNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemIncrementVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemZoomWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemZoomPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemFirstPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPreviousPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemNextPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemLastPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonMoveUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonMoveDown As System.Windows.Forms.ToolStripButton
End Class
