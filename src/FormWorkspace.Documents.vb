Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio7.Enumerations

''' <summary>
''' The main window's documents: one tab a UDocumentView, and the commands that run the active
''' document's jobs.
''' </summary>
Partial Public Class FormWorkspace

    ''' <summary>
    ''' Counts untitled documents for the DocumentN names. It only goes up, templates included, so a
    ''' name is not reused after a document is closed.
    ''' </summary>
    Private m_documentCount As Integer

    ''' <summary>
    ''' The in-program clipboard, a cloned section or element shared by all documents.
    ''' </summary>
    Public Property ClipboardItem As DocData.DocObject

    ''' <summary>
    ''' The view is found through the Tag of the selected tab's panel, which AddDocumentTab sets. It
    ''' is Nothing when no tab is selected or the Tag holds no view, which is why most commands
    ''' below use ?. or test for Nothing.
    ''' </summary>
    Friend ReadOnly Property ActiveDocument As UDocumentView
        Get
            If TabControlDocuments.SelectedTab Is Nothing Then Return Nothing
            Return TryCast(TabControlDocuments.SelectedTab.AttachedControl.Tag, UDocumentView)
        End Get
    End Property

    Private Sub FormWorkspace_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' The spelling dictionary and the menus are loaded before the first document exists. A
        ' path given at start-up opens that file; otherwise an empty document is made.
        SpellingUtilities.LoadSpellCheckDictionary()
        BuildActivityMenu()
        If OpenWithFilePath <> String.Empty Then
            OpenDocument(OpenWithFilePath, False)
        Else
            NewDocument()
        End If
    End Sub

    ''' <summary>
    ''' Puts a document in a new tab and selects it.
    ''' </summary>
    Private Function AddDocumentTab(view As UDocumentView) As SuperTabItem
        ' The Tag is set before the tab is selected because selecting raises SelectedTabChanged,
        ' and its UpdateAllButtons finds the view through that Tag.
        Dim tab = TabControlDocuments.CreateTab(view.FileName)
        tab.AttachedControl.Tag = view
        view.Dock = DockStyle.Fill
        tab.AttachedControl.Controls.Add(view)
        TabControlDocuments.SelectedTab = tab
        Return tab
    End Function

    ''' <summary>
    ''' The view is placed in its tab before SetupNewDocument runs.
    ''' </summary>
    Friend Sub NewDocument()
        m_documentCount += 1
        ' An empty FilePath marks a document that has not been saved to disk.
        Dim view As New UDocumentView With {.FileName = "Document" & m_documentCount, .FilePath = String.Empty}
        AddDocumentTab(view)
        view.SetupNewDocument()
        ' Buttons are refreshed again here because the refresh caused by selecting the tab ran
        ' before SetupNewDocument.
        UpdateAllButtons()
    End Sub

    Friend Sub OpenDocument(path As String, isTemplate As Boolean)
        ' Templates skip the already-open check. Each opening becomes a new untitled document, so
        ' one template can be opened many times.
        If Not isTemplate AndAlso IsOpen(path) Then Exit Sub
        Dim view As New UDocumentView With {.OpeningSavedDocument = True}
        If isTemplate Then
            m_documentCount += 1
            view.FileName = "Document" & m_documentCount
            view.FilePath = String.Empty
        Else
            view.FileName = FileUtilities.GetFileNameFromPath(path)
            view.FilePath = path
        End If
        Dim tab = AddDocumentTab(view)
        ' The tooltip shows the full path, which is empty for a template copy.
        tab.Tooltip = view.FilePath
        ' The tab is added before Open reads the file. If Open fails, the tab is taken away again
        ' with its view, and only a successful non-template opening joins the recent list.
        If view.Open(path, isTemplate) Then
            view.SetupAfterOpenFromFile()
            ' Cleared after setup so the freshly opened document starts unchanged and Save stays
            ' disabled until an edit.
            view.DocumentIsChanged = False
            If Not isTemplate Then RecentDocumentUtilities.AddToRecentDocuments(path)
        Else
            RemoveDocumentTab(tab)
        End If
        UpdateAllButtons()
    End Sub

    Private Sub RemoveDocumentTab(tab As SuperTabItem)
        ' The view is read from the Tag before the panel holding it is disposed.
        Dim view = TryCast(tab.AttachedControl.Tag, UDocumentView)
        TabControlDocuments.Tabs.Remove(tab)
        ' The tab and its panel are removed from both collections before the panel is disposed.
        TabControlDocuments.Controls.Remove(tab.AttachedControl)
        tab.AttachedControl.Dispose()
        view?.Dispose()
    End Sub

    ''' <summary>
    ''' True where an open document has that path; the user is told so.
    ''' </summary>
    Public Function IsOpen(path As String) As Boolean
        For Each tab As SuperTabItem In TabControlDocuments.Tabs
            Dim view = TryCast(tab.AttachedControl.Tag, UDocumentView)
            ' Paths are compared without regard to case. A match also selects that tab and tells
            ' the user, so callers need only return.
            If view IsNot Nothing AndAlso String.Equals(view.FilePath, path, StringComparison.OrdinalIgnoreCase) Then
                TabControlDocuments.SelectedTab = tab
                Utilities.ShowInfoMessage(IO.Path.GetFileName(path) & " is already open.")
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub CloseActiveDocument()
        Dim view = ActiveDocument
        ' If IsOkToClose returns Cancel, the document stays open. Any other answer closes it and
        ' removes the selected tab, which is still the one holding the view.
        If view Is Nothing OrElse view.IsOkToClose() = DialogResult.Cancel Then Exit Sub
        view.Close()
        RemoveDocumentTab(TabControlDocuments.SelectedTab)
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' Asks each document in turn; False when one is to stay open.
    ''' </summary>
    Private Function CloseAllDocuments() As Boolean
        ' Walks a copy of the tab list. Each tab is selected before its question so the user sees
        ' which document is being asked about, and the first Cancel stops the walk with False.
        For Each tab As SuperTabItem In TabControlDocuments.Tabs.Cast(Of SuperTabItem).ToList()
            Dim view = TryCast(tab.AttachedControl.Tag, UDocumentView)
            If view Is Nothing Then Continue For
            TabControlDocuments.SelectedTab = tab
            If view.IsOkToClose() = DialogResult.Cancel Then Return False
            view.Close()
        Next
        Return True
    End Function

    ''' <summary>
    ''' This helper and the next do nothing when no document is open.
    ''' </summary>
    Public Sub RefreshDocumentPropertyGrid()
        ActiveDocument?.RefreshPropertyGrid()
    End Sub

    Public Sub OpenHeaderFooterDialog(isHeader As Boolean)
        ActiveDocument?.OpenHeaderFooterDialog(isHeader)
    End Sub

#Region "Buttons follow the document"

    Private Sub UpdateAllButtons()
        ' Every button group is refreshed together; call this after any change of the active
        ' document or its content.
        UpdateQatSaveButtons()
        UpdateQatUndoButtons()
        UpdateEditButtons()
        UpdateMoveButtons()
        Dim hasDocument = ActiveDocument IsNot Nothing
        ' These menus and items are usable only while a document is open.
        For Each item As ToolStripItem In {MenuDocument, MenuInsert, MenuView, MenuItemSaveAs, MenuItemSaveAsTemplate, MenuItemClose, MenuItemPrint, MenuItemQuickPrint, MenuItemPageSetup}
            item.Enabled = hasDocument
        Next
        If hasDocument Then
            ' The tab text follows FileName, so a changed name shows on the tab.
            TabControlDocuments.SelectedTab.Text = ActiveDocument.FileName
            ' The document's zoom is clamped to the slider's range; for example, a zoom of 600 on
            ' a slider with maximum 400 shows 400. If the slider raises ValueChanged, the handler
            ' below rezooms the document only when the clamped value differs from its zoom.
            SliderItemZoom.Value = Math.Max(SliderItemZoom.Minimum, Math.Min(SliderItemZoom.Maximum, ActiveDocument.Zoom))
        End If
    End Sub

    Public Sub UpdateQatSaveButtons()
        ' Save is enabled only for an open document with unsaved changes.
        Dim changed = ActiveDocument IsNot Nothing AndAlso ActiveDocument.DocumentIsChanged
        ButtonSave.Enabled = changed
        MenuItemSave.Enabled = changed
    End Sub

    Public Sub UpdateQatUndoButtons()
        Dim view = ActiveDocument
        ' Undo and redo follow the sizes of the view's undo and redo stacks, and the menu items
        ' copy the buttons' state.
        ButtonUndo.Enabled = view IsNot Nothing AndAlso view.UndoRedo.UndoStack.Count > 0
        ButtonRedo.Enabled = view IsNot Nothing AndAlso view.UndoRedo.RedoStack.Count > 0
        MenuItemUndo.Enabled = ButtonUndo.Enabled
        MenuItemRedo.Enabled = ButtonRedo.Enabled
    End Sub

    Public Sub UpdateEditButtons()
        Dim view = ActiveDocument
        ' Cut, copy and delete need at least one section. Paste needs only a document and
        ' something on the shared clipboard, so an item copied in one document can be pasted into
        ' another.
        Dim hasSections = view IsNot Nothing AndAlso view.DocumentData.Sections.Count > 0
        Dim canPaste = view IsNot Nothing AndAlso ClipboardItem IsNot Nothing
        For Each item As ToolStripItem In {ButtonCut, ButtonCopy, ButtonDelete, MenuItemCut, MenuItemCopy, MenuItemDelete}
            item.Enabled = hasSections
        Next
        For Each item As ToolStripItem In {ButtonPaste, MenuItemPasteAfter, MenuItemPasteBefore}
            item.Enabled = canPaste
        Next
    End Sub

    Public Sub UpdateMoveButtons()
        ' Index is the element's place within its section; with three elements, index 0 disables
        ' Up and index 2 disables Down. section is not Nothing whenever element is not, because
        ' element came from it.
        Dim section = ActiveDocument?.AcquireActiveDataSection()
        Dim element = section?.AcquireActiveDataElement()
        ButtonMoveUp.Enabled = element IsNot Nothing AndAlso element.Index > 0
        ButtonMoveDown.Enabled = element IsNot Nothing AndAlso element.Index < section.DataElements.Count - 1
    End Sub

    ''' <summary>
    ''' Switching tabs brings every button into line with the newly selected document.
    ''' </summary>
    Private Sub TabControlDocuments_SelectedTabChanged(sender As Object, e As System.EventArgs) Handles TabControlDocuments.SelectedTabChanged
        UpdateAllButtons()
    End Sub

#End Region

#Region "Zoom"

    Private Sub SliderItemZoom_ValueChanged(sender As Object, e As System.EventArgs) Handles SliderItemZoom.ValueChanged
        ' The label follows the slider on every change. The equality test stops the work when the
        ' slider was only set to the document's own zoom; a real change is stored as the default
        ' zoom in AppSettings and applied to the view.
        LabelZoom.Text = SliderItemZoom.Value & "%"
        Dim view = ActiveDocument
        If view Is Nothing OrElse view.Zoom = SliderItemZoom.Value Then Exit Sub
        AppSettings.DocumentZoom = SliderItemZoom.Value
        view.ProcessDocumentZoom(SliderItemZoom.Value)
    End Sub

    Private Sub ZoomTo(kind As String)
        If ActiveDocument Is Nothing Then Exit Sub
        ' kind is "width" or "page" from the menu handlers. The clamped result goes to the slider,
        ' whose ValueChanged handler applies it to the document.
        Dim value = ActiveDocument.CalculateDocumentZoom(kind)
        SliderItemZoom.Value = Math.Max(SliderItemZoom.Minimum, Math.Min(SliderItemZoom.Maximum, value))
    End Sub

#End Region

#Region "Design groups"

    ''' <summary>
    ''' The design-group gallery: the saved groups to add to the worksheet, the save command, and
    ''' the groups to delete.
    ''' </summary>
    Private Sub ButtonItemDesignGallery_Click(sender As Object, e As System.EventArgs) Handles ButtonItemDesignGallery.Click
        If ActiveDocument Is Nothing Then Exit Sub
        ' The gallery is rebuilt on each click from the .dsg files in the Design Objects folder. A
        ' missing folder gives no groups, which disables Delete and leaves out the separator.
        Dim folder = FileUtilities.AcquireZallaLornologiesDocumentsFolder() & "\Design Objects"
        Dim paths = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder, "*.dsg"), New String() {})
        Dim gallery As New ContextMenuStrip
        Dim deleteItem As New ToolStripMenuItem("Delete") With {.Enabled = paths.Length > 0}
        For Each path In paths
            ' Each pass copies the path so every lambda keeps its own file.
            Dim filePath = path
            Dim name = IO.Path.GetFileNameWithoutExtension(filePath)
            ' The lambdas look up ActiveDocument when clicked, not when the menu was built.
            gallery.Items.Add(name, Nothing, Sub() ActiveDocument?.LoadDesignGroup(filePath))
            deleteItem.DropDownItems.Add(name, Nothing, Sub() ActiveDocument?.DeleteDesignGroup(filePath))
        Next
        If paths.Length > 0 Then gallery.Items.Add(New ToolStripSeparator)
        gallery.Items.Add("Save Design Group...", Nothing, Sub() ActiveDocument?.SaveDesignGroup())
        gallery.Items.Add(deleteItem)
        ' The button shows as expanded while the menu is open and is reset when the menu closes.
        AddHandler gallery.Closed, Sub() ButtonItemDesignGallery.Expanded = False
        ButtonItemDesignGallery.Expanded = True
        ' The menu opens above the gallery panel, starting at its top-left corner.
        gallery.Show(ItemPanelDesignGallery, New Point(0, 0), ToolStripDropDownDirection.AboveRight)
    End Sub

#End Region

#Region "Menus"

    ''' <summary>
    ''' The activity picker: one submenu a ListCategory, one item an activity.
    ''' </summary>
    Private Sub BuildActivityMenu()
        ' Builds one submenu per ListCategory, in the order the categories first appear in
        ' SetReferences.Items, with each activity in its source order.
        MenuItemActivity.DropDownItems.Clear()
        For Each category In SetReferences.Items.GroupBy(Function(s) s.ListCategory)
            Dim categoryItem As New ToolStripMenuItem(category.Key)
            For Each reference In category
                Dim listName = reference.ListName
                ' Whether the element is active is worked out here, once, and captured with the
                ' list name for the click.
                Dim isActive = GetElementIsActive(reference)
                categoryItem.DropDownItems.Add(listName, Nothing, Sub() ActiveDocument?.AddExerciseSetElement(listName, False, isActive))
            Next
            MenuItemActivity.DropDownItems.Add(categoryItem)
        Next
        For Each name As String In {"Horizontal Line", "Text Block", "Title", "Vertical Space", "Epigraph", "Picture", "Title Group", "Number Line", "Fraction Line", "Answer Bank"}
            Dim elementName = name
            MenuItemDesignElement.DropDownItems.Add(elementName, Nothing, Sub() ActiveDocument?.AddDesignElement(elementName))
        Next
        ' Each pair is an Object array of caption and section type, cast back to String and to the
        ' enum when its item is built.
        For Each pair In {({"One Column", SectionTypeEnumeration.OneColumn}), ({"Two Columns", SectionTypeEnumeration.TwoColumn}), ({"Auto Columns", SectionTypeEnumeration.AutoColumn}), ({"Answer Block", SectionTypeEnumeration.AnswerBlock})}
            Dim sectionType = CType(pair(1), SectionTypeEnumeration)
            MenuItemSection.DropDownItems.Add(CStr(pair(0)), Nothing, Sub() ActiveDocument?.AddSection(sectionType))
        Next
        BuildRecentDocumentsMenu()
    End Sub

    Private Sub BuildRecentDocumentsMenu()
        MenuItemRecent.DropDownItems.Clear()
        ' The recent list is checked before it is read. The menu is rebuilt each time the File
        ' menu opens and is disabled when empty.
        RecentDocumentUtilities.CheckRecentDocuments()
        For Each recent As RecentDocument In AppSettings.RecentDocuments
            Dim filePath = recent.FilePath
            ' A recent file always opens as a document, never as a template, so the already-open
            ' check applies.
            MenuItemRecent.DropDownItems.Add(filePath, Nothing, Sub() OpenDocument(filePath, False))
        Next
        MenuItemRecent.Enabled = MenuItemRecent.DropDownItems.Count > 0
    End Sub

    Private Function AskForFile(filter As String, folder As String) As String
        Using dialog As New OpenFileDialog With {.Filter = filter, .InitialDirectory = folder}
            ' An empty string means the user cancelled; every caller tests for it.
            If dialog.ShowDialog(Me) = DialogResult.OK Then Return dialog.FileName
        End Using
        Return String.Empty
    End Function

    Private Sub MenuFile_DropDownOpening(sender As Object, e As System.EventArgs) Handles MenuFile.DropDownOpening
        BuildRecentDocumentsMenu()
    End Sub

    Private Sub MenuItemNew_Click(sender As Object, e As System.EventArgs) Handles MenuItemNew.Click, ButtonNew.Click
        NewDocument()
    End Sub

    Private Sub MenuItemOpen_Click(sender As Object, e As System.EventArgs) Handles MenuItemOpen.Click, ButtonOpen.Click
        Dim path = AskForFile("Documents (*.mrd)|*.mrd", FileUtilities.AcquireDocumentsDirectory())
        ' Opening a path that is already open only selects its tab, through IsOpen.
        If path <> String.Empty Then OpenDocument(path, False)
    End Sub

    Private Sub MenuItemNewFromTemplate_Click(sender As Object, e As System.EventArgs) Handles MenuItemNewFromTemplate.Click
        Dim path = AskForFile("Templates (*.mrd)|*.mrd", FileUtilities.AcquireTemplatesFolder())
        If path <> String.Empty Then OpenDocument(path, True)
    End Sub

    Private Sub MenuItemSave_Click(sender As Object, e As System.EventArgs) Handles MenuItemSave.Click, ButtonSave.Click
        ActiveDocument?.Save()
    End Sub

    Private Sub MenuItemSaveAs_Click(sender As Object, e As System.EventArgs) Handles MenuItemSaveAs.Click
        ActiveDocument?.SaveAs()
    End Sub

    Private Sub MenuItemSaveAsTemplate_Click(sender As Object, e As System.EventArgs) Handles MenuItemSaveAsTemplate.Click
        ActiveDocument?.SaveAsTemplate()
    End Sub

    Private Sub MenuItemClose_Click(sender As Object, e As System.EventArgs) Handles MenuItemClose.Click
        CloseActiveDocument()
    End Sub

    Private Sub MenuItemPageSetup_Click(sender As Object, e As System.EventArgs) Handles MenuItemPageSetup.Click
        ActiveDocument?.PageSetup()
    End Sub

    Private Sub MenuItemPrint_Click(sender As Object, e As System.EventArgs) Handles MenuItemPrint.Click
        ActiveDocument?.Print()
    End Sub

    Private Sub MenuItemQuickPrint_Click(sender As Object, e As System.EventArgs) Handles MenuItemQuickPrint.Click
        ActiveDocument?.QuickPrint()
    End Sub

    Private Sub MenuItemExit_Click(sender As Object, e As System.EventArgs) Handles MenuItemExit.Click
        Close()
    End Sub

    Private Sub MenuItemUndo_Click(sender As Object, e As System.EventArgs) Handles MenuItemUndo.Click, ButtonUndo.Click
        ' All buttons are refreshed because undo and redo can change the stacks, the changed flag
        ' and the sections.
        ActiveDocument?.Undo()
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemRedo_Click(sender As Object, e As System.EventArgs) Handles MenuItemRedo.Click, ButtonRedo.Click
        ActiveDocument?.Redo()
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemCut_Click(sender As Object, e As System.EventArgs) Handles MenuItemCut.Click, ButtonCut.Click
        If ActiveDocument Is Nothing Then Exit Sub
        ' The cut or copied object becomes the shared clipboard item, and the edit buttons are
        ' refreshed so paste turns on.
        ClipboardItem = ActiveDocument.CutSelectedObject()
        UpdateEditButtons()
    End Sub

    Private Sub MenuItemCopy_Click(sender As Object, e As System.EventArgs) Handles MenuItemCopy.Click, ButtonCopy.Click
        If ActiveDocument Is Nothing Then Exit Sub
        ClipboardItem = ActiveDocument.CopyActiveObject()
        UpdateEditButtons()
    End Sub

    Private Sub MenuItemPasteAfter_Click(sender As Object, e As System.EventArgs) Handles MenuItemPasteAfter.Click, ButtonPaste.Click
        ' The quick-access Paste button pastes after the current object.
        ActiveDocument?.PasteObject(ClipboardItem, PastePositionEnumeration.PasteAfter)
    End Sub

    Private Sub MenuItemPasteBefore_Click(sender As Object, e As System.EventArgs) Handles MenuItemPasteBefore.Click
        ActiveDocument?.PasteObject(ClipboardItem, PastePositionEnumeration.PasteBefore)
    End Sub

    Private Sub MenuItemDelete_Click(sender As Object, e As System.EventArgs) Handles MenuItemDelete.Click, ButtonDelete.Click
        ActiveDocument?.DeleteObject()
    End Sub

    Private Sub ButtonMoveUp_Click(sender As Object, e As System.EventArgs) Handles ButtonMoveUp.Click
        ActiveDocument?.MoveItemUp()
    End Sub

    Private Sub ButtonMoveDown_Click(sender As Object, e As System.EventArgs) Handles ButtonMoveDown.Click
        ActiveDocument?.MoveItemDown()
    End Sub

    Private Sub MenuItemAnswerBlock_Click(sender As Object, e As System.EventArgs) Handles MenuItemAnswerBlock.Click
        If ActiveDocument Is Nothing Then Exit Sub
        ' A document with no sections gets an answer-block section first, so there is a section to
        ' hold the answer block.
        If ActiveDocument.DocumentData.Sections.Count < 1 Then ActiveDocument.AddSection(SectionTypeEnumeration.AnswerBlock)
        ActiveDocument.AddAnswerBlock()
    End Sub

    Private Sub MenuItemSaveDesignGroup_Click(sender As Object, e As System.EventArgs) Handles MenuItemSaveDesignGroup.Click
        ActiveDocument?.SaveDesignGroup()
    End Sub

    Private Sub MenuItemLoadDesignGroup_Click(sender As Object, e As System.EventArgs) Handles MenuItemLoadDesignGroup.Click
        If ActiveDocument Is Nothing Then Exit Sub
        ' Starts in the same Design Objects folder that the gallery lists.
        Dim path = AskForFile("Design groups (*.dsg)|*.dsg", FileUtilities.AcquireZallaLornologiesDocumentsFolder() & "\Design Objects")
        If path <> String.Empty Then ActiveDocument.LoadDesignGroup(path)
    End Sub

    Private Sub MenuItemGenerate_Click(sender As Object, e As System.EventArgs) Handles MenuItemGenerate.Click
        ActiveDocument?.GenerateSet()
    End Sub

    Private Sub MenuItemGenerateAll_Click(sender As Object, e As System.EventArgs) Handles MenuItemGenerateAll.Click
        ActiveDocument?.GenerateSets()
    End Sub

    Private Sub MenuItemShuffle_Click(sender As Object, e As System.EventArgs) Handles MenuItemShuffle.Click
        ActiveDocument?.ShuffleSet()
    End Sub

    Private Sub MenuItemShuffleAll_Click(sender As Object, e As System.EventArgs) Handles MenuItemShuffleAll.Click
        ActiveDocument?.ShuffleSets()
    End Sub

    Private Sub MenuItemAnswerKey_Click(sender As Object, e As System.EventArgs) Handles MenuItemAnswerKey.Click
        ActiveDocument?.ShowKey()
    End Sub

    Private Sub MenuItemShowAnswerBanks_Click(sender As Object, e As System.EventArgs) Handles MenuItemShowAnswerBanks.Click
        ActiveDocument?.ShowAnswerBanks()
    End Sub

    Private Sub MenuItemHideAnswerBanks_Click(sender As Object, e As System.EventArgs) Handles MenuItemHideAnswerBanks.Click
        ActiveDocument?.HideAnswerBanks()
    End Sub

    Private Sub MenuItemShowTitles_Click(sender As Object, e As System.EventArgs) Handles MenuItemShowTitles.Click
        ActiveDocument?.ShowTitles()
    End Sub

    Private Sub MenuItemHideTitles_Click(sender As Object, e As System.EventArgs) Handles MenuItemHideTitles.Click
        ActiveDocument?.HideTitles()
    End Sub

    Private Sub MenuItemGlobalOptions_Click(sender As Object, e As System.EventArgs) Handles MenuItemGlobalOptions.Click
        If ActiveDocument Is Nothing Then Exit Sub
        ' The global options apply only after OK; Cancel leaves the document as it was.
        Using options As New FormGlobalMisc
            If options.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' Each checked radio button applies its choice; if neither button of a pair is
            ' checked, that setting is left alone.
            If options.MyRadRadioButtonAnswerBanksShow.Checked Then ActiveDocument.ShowAnswerBanks()
            If options.MyRadRadioButtonAnswerBanksHide.Checked Then ActiveDocument.HideAnswerBanks()
            If options.MyRadRadioButtonTitlesShow.Checked Then ActiveDocument.ShowTitles()
            If options.MyRadRadioButtonTitlesHide.Checked Then ActiveDocument.HideTitles()
        End Using
    End Sub

    Private Sub MenuItemAnswerLines_Click(sender As Object, e As System.EventArgs) Handles MenuItemAnswerLines.Click
        If ActiveDocument Is Nothing Then Exit Sub
        Using lines As New FormAnswerLines
            If lines.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        End Using
        ' The document takes the default answer-line values from AppSettings after the dialog
        ' closes with OK; any other result leaves the document unchanged.
        ActiveDocument.ApplyAnswerLineChange(AppSettings.DefaultAnswerLineVisibility, AppSettings.DefaultAnswerLineColor, AppSettings.DefaultAnswerLineWidth, AppSettings.DefaultAnswerLineDashStyle)
    End Sub

    Private Sub MenuItemKeyColor_Click(sender As Object, e As System.EventArgs) Handles MenuItemKeyColor.Click
        If ActiveDocument Is Nothing Then Exit Sub
        ' The dialog opens on the document's key color. On OK the color is stored in the document
        ' properties and then applied.
        Using colorDialog As New FormColorDialog With {.MyColor = ActiveDocument.DocumentData.Properties.MyKeyColor}
            If colorDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ActiveDocument.DocumentData.Properties.MyKeyColor = colorDialog.MyColor
            ActiveDocument.ApplyKeyColorChange(colorDialog.MyColor)
        End Using
    End Sub

    Private Sub MenuItemNumbering_Click(sender As Object, e As System.EventArgs) Handles MenuItemNumbering.Click
        ActiveDocument?.EditNumbering()
    End Sub

    Private Sub MenuItemBackground_Click(sender As Object, e As System.EventArgs) Handles MenuItemBackground.Click
        ActiveDocument?.EditBackground()
    End Sub

    Private Sub MenuItemHeader_Click(sender As Object, e As System.EventArgs) Handles MenuItemHeader.Click
        OpenHeaderFooterDialog(True)
    End Sub

    Private Sub MenuItemFooter_Click(sender As Object, e As System.EventArgs) Handles MenuItemFooter.Click
        OpenHeaderFooterDialog(False)
    End Sub

    Private Sub MenuItemGlobalFonts_Click(sender As Object, e As System.EventArgs) Handles MenuItemGlobalFonts.Click
        ActiveDocument?.EditGlobalFonts()
    End Sub

    Private Sub MenuItemGlobalColors_Click(sender As Object, e As System.EventArgs) Handles MenuItemGlobalColors.Click
        ActiveDocument?.EditGlobalColors()
    End Sub

    Private Sub MenuItemSerialNumber_Click(sender As Object, e As System.EventArgs) Handles MenuItemSerialNumber.Click
        ActiveDocument?.AddSerialNumber()
    End Sub

    Private Sub MenuItemIncrementVersion_Click(sender As Object, e As System.EventArgs) Handles MenuItemIncrementVersion.Click
        ' The version is stepped by 1.
        ActiveDocument?.IncrementVersioning(1)
    End Sub

    Private Sub MenuItemSaveItemOptions_Click(sender As Object, e As System.EventArgs) Handles MenuItemSaveItemOptions.Click
        ActiveDocument?.SaveItemOptions()
    End Sub

    Private Sub MenuItemZoomWidth_Click(sender As Object, e As System.EventArgs) Handles MenuItemZoomWidth.Click
        ' "width" and "page" are the two zoom kinds sent to CalculateDocumentZoom.
        ZoomTo("width")
    End Sub

    Private Sub MenuItemZoomPage_Click(sender As Object, e As System.EventArgs) Handles MenuItemZoomPage.Click
        ZoomTo("page")
    End Sub

    Private Sub MenuItemFirstPage_Click(sender As Object, e As System.EventArgs) Handles MenuItemFirstPage.Click
        ActiveDocument?.NavigateFirst()
    End Sub

    Private Sub MenuItemPreviousPage_Click(sender As Object, e As System.EventArgs) Handles MenuItemPreviousPage.Click
        ActiveDocument?.NavigatePrevious()
    End Sub

    Private Sub MenuItemNextPage_Click(sender As Object, e As System.EventArgs) Handles MenuItemNextPage.Click
        ActiveDocument?.NavigateNext()
    End Sub

    Private Sub MenuItemLastPage_Click(sender As Object, e As System.EventArgs) Handles MenuItemLastPage.Click
        ActiveDocument?.NavigateLast()
    End Sub

#End Region

End Class
