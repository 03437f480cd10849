' Wires the editor form's ribbon, context menus and grid together. The ribbon buttons get Office
' 2007-style screen tips and keyboard shortcuts, and their click handlers hand off to the form's
' Open, Save, Undo, Print and similar routines. Cut, Copy, Paste and Undo go to the grid cell
' editor when a cell is being edited, and to the selection text otherwise. The text context menu
' is rebuilt each time it opens, with thesaurus synonyms and spelling suggestions.
' CollectionToGrid and GridToCollection move epigraph text between the grid and m_epigraphs, and
' m_blockGridEvents mutes the grid's cell handlers while the grid is being filled.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports Telerik.WinControls
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking
Imports Keyoti.RapidSpell
Imports Keyoti.Thesaurus.Windows
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DesignElements
Partial Public Class FormEpigraphs
    Inherits System.Windows.Forms.Form

#Region "Ribbon Bar and Help Tool Tips"

    ''' <summary>
    ''' Gives each ribbon button a caption and a description tip, and gives most of them a keyboard
    ''' shortcut. Save As, Random Selection, Insert Row, Delete Row, Import, Print Preview and
    ''' Options get a tip but no shortcut. Each caption spells out its shortcut as plain text, so
    ''' changing a RadShortcut means editing that caption too.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()

        Dim myRadOffice2007ScreenTipElement As Telerik.WinControls.UI.RadOffice2007ScreenTipElement = Nothing

        ' A fresh tip element is created for every button because each button keeps the reference
        ' it is given; reusing one instance would make every button show the last text assigned.
        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Open (Ctrl+O)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Open an existing epigraph collection."
        Me.RadButtonElementOpen.ScreenTip = myRadOffice2007ScreenTipElement
        ' The cast to RadItem exposes the Shortcuts collection; a RadShortcut pairs one modifier
        ' with an array of keys, here Ctrl with O.
        DirectCast(Me.RadButtonElementOpen, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.O}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "New (Ctrl+N)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Create a new epigraph collection."
        Me.RadButtonElementNew.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementNew, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.N}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Save (Ctrl+S)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Save the active epigraph collection."
        Me.RadButtonElementSave.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementSave, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.S}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Save As"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Save the active epigraph collection with a specified file name."
        Me.RadButtonElementSaveAs.ScreenTip = myRadOffice2007ScreenTipElement

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Paste (Ctrl+V)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Paste the text contents of the Clipboard to the current active cell."
        Me.RadButtonElementPaste.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementPaste, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.V}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Copy (Ctrl+C)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Put a copy of the selected text on the Clipboard so you can paste it somewhere else."
        Me.RadButtonElementCopy.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementCopy, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.C}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Cut (Ctrl+X)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Remove the selected text and put it on the Clipboard so you can paste it somewhere else."
        Me.RadButtonElementCut.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementCut, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.X}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Random Selection"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Select a random epigraph."
        Me.RadButtonElementRandomSelection.ScreenTip = myRadOffice2007ScreenTipElement

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Insert Row Above"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Insert a new row above the currently selected row."
        Me.RadButtonElementInsertRow.ScreenTip = myRadOffice2007ScreenTipElement

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Delete Row(s)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Delete the currently selected rows."
        Me.RadButtonElementDeleteRow.ScreenTip = myRadOffice2007ScreenTipElement

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Import"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Import an epigraph collection from a text file. Epigraphs in the file must be one epigraph per non-wrapped line."
        Me.RadButtonElementImport.ScreenTip = myRadOffice2007ScreenTipElement

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Spelling (F7)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Check the spelling of text in the epigraph collection."
        Me.RadButtonElementSpelling.ScreenTip = myRadOffice2007ScreenTipElement
        ' Keys.None as the modifier makes F7 fire on its own, with no Ctrl or Shift held.
        DirectCast(Me.RadButtonElementSpelling, RadItem).Shortcuts.Add(New RadShortcut(Keys.None, {Keys.F7}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Thesaurus (Shift+F7)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Get suggestions for other words with similar meanings to the word you have selected."
        Me.RadButtonElementThesaurus.ScreenTip = myRadOffice2007ScreenTipElement
        ' The Shift modifier keeps this binding apart from the plain F7 bound to Spelling just
        ' above, although both use the same key.
        DirectCast(Me.RadButtonElementThesaurus, RadItem).Shortcuts.Add(New RadShortcut(Keys.Shift, {Keys.F7}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Undo (Ctrl+Z)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Reverse the last change to the epigraph collection."
        Me.RadButtonElementUndo.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementUndo, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.Z}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Redo (Ctrl+Y)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Redo the last reversed change to the epigraph collection."
        Me.RadButtonElementRedo.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementRedo, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.Y}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Print (Ctrl+P)"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Print the active epigraph collection."
        Me.RadButtonElementPrint.ScreenTip = myRadOffice2007ScreenTipElement
        DirectCast(Me.RadButtonElementPrint, RadItem).Shortcuts.Add(New RadShortcut(Keys.Control, {Keys.P}))

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Print Preview"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "View a print preview of the active epigraph collection."
        Me.RadButtonElementPrintPreview.ScreenTip = myRadOffice2007ScreenTipElement

        myRadOffice2007ScreenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        DirectCast(myRadOffice2007ScreenTipElement.CaptionLabel, RadItem).Text = "Options"
        DirectCast(myRadOffice2007ScreenTipElement.MainTextLabel, RadItem).Text = "Change optional settings for this editor."
        Me.RadButtonElementOptions.ScreenTip = myRadOffice2007ScreenTipElement

    End Sub

    ''' <summary>
    ''' Cancelling every KeyTipShowing event means the ribbon never shows its Alt-key access tips,
    ''' so only the shortcuts registered in AddScreenTipsAndShortcuts act as keyboard access.
    ''' </summary>
    Private Sub RadRibbonBar1_KeyTipShowing(sender As Object, e As CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing
        e.Cancel = True
    End Sub

    Private Sub RadRibbonBar1_ScreenTipNeeded(sender As Object, e As ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded

        ' The tip appears only after the pointer has rested on an item for 800 milliseconds.
        e.Delay = 800

        ' TryCast yields Nothing for items whose tip is not an Office 2007 screen tip, and those
        ' items are shown without any adjustment.
        Dim toolTip As RadOffice2007ScreenTipElement = TryCast(e.Item.ScreenTip, RadOffice2007ScreenTipElement)

        If toolTip IsNot Nothing Then
            ' The form's own font is passed in so the tip can be adjusted to match the rest of the
            ' form.
            RadExtensions.PrepareRadScreenTip(toolTip, Me.Font)
        End If

    End Sub

    ''' <summary>
    ''' Visits each group on every command tab and sets the bottom width of its border to zero.
    ''' Items that are not RadRibbonBarGroup are skipped. The code assumes child 2 of each group is
    ''' a BorderPrimitive; if the element tree differs, DirectCast throws InvalidCastException.
    ''' </summary>
    Private Sub RemoveRibbonGroupBorders()
        For Each ribbonTab As RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In ribbonTab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    Dim group As RadRibbonBarGroup = DirectCast(item, RadRibbonBarGroup)
                    DirectCast(group.GetChildAt(2), BorderPrimitive).BottomWidth = 0
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Assumes child 1 of each group is the caption layout panel. Turning off ShowCaption hides the
    ''' caption text, while setting Visibility to Visible keeps the panel itself shown.
    ''' </summary>
    Private Sub RemoveRibbonGroupCaptions()
        For Each ribbonTab As RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In ribbonTab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    Dim group As RadRibbonBarGroup = DirectCast(item, RadRibbonBarGroup)
                    CType(group.GetChildAt(1), ElementWithCaptionLayoutPanel).ShowCaption = False
                    CType(group.GetChildAt(1), ElementWithCaptionLayoutPanel).Visibility = ElementVisibility.Visible
                End If
            Next
        Next
    End Sub

    Private Sub RadButtonElementOpen_Click(sender As Object, e As EventArgs) Handles RadButtonElementOpen.Click
        Open()
    End Sub

    Private Sub RadButtonElementNew_Click(sender As Object, e As EventArgs) Handles RadButtonElementNew.Click
        NewCollection()
    End Sub

    Private Sub RadButtonElementSave_Click(sender As Object, e As EventArgs) Handles RadButtonElementSave.Click
        Save()
    End Sub

    Private Sub RadButtonElementSaveAs_Click(sender As Object, e As EventArgs) Handles RadButtonElementSaveAs.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' In-cell editing takes priority. If the current cell is in edit mode, the text action goes to
    ''' TextEditForGridCell; otherwise it goes to TextEditForSelection. The action names "Paste",
    ''' "Copy", "Cut" and "Undo" are the only strings this file passes to these two methods.
    ''' </summary>
    Private Sub RadButtonElementPaste_Click(sender As Object, e As EventArgs) Handles RadButtonElementPaste.Click
        If DataGridView1.IsCurrentCellInEditMode Then
            TextEditForGridCell("Paste")
        Else
            TextEditForSelection("Paste")
        End If
    End Sub

    Private Sub RadButtonElementCopy_Click(sender As Object, e As EventArgs) Handles RadButtonElementCopy.Click
        If DataGridView1.IsCurrentCellInEditMode Then
            TextEditForGridCell("Copy")
        Else
            TextEditForSelection("Copy")
        End If
    End Sub

    Private Sub RadButtonElementCut_Click(sender As Object, e As EventArgs) Handles RadButtonElementCut.Click
        If DataGridView1.IsCurrentCellInEditMode Then
            TextEditForGridCell("Cut")
        Else
            TextEditForSelection("Cut")
        End If
    End Sub

    ''' <summary>
    ''' The order matters here. The row is inserted first, then the numbers in column 0 are
    ''' rewritten, and only then is the undo point recorded, so the recorded state already includes
    ''' the new row and its numbering. Finally m_blockGridEvents is cleared so cell events resume
    ''' even if the insert left the flag set.
    ''' </summary>
    Private Sub RadButtonElementInsertRow_Click(sender As Object, e As EventArgs) Handles RadButtonElementInsertRow.Click
        InsertRow()
        UpdateIndexing()
        AddUndo()
        m_blockGridEvents = False
    End Sub

    Private Sub RadButtonElementDeleteRow_Click(sender As Object, e As EventArgs) Handles RadButtonElementDeleteRow.Click
        DeleteSelectedRows()
    End Sub

    ''' <summary>
    ''' Unlike insert, the undo point is recorded before the file is read, and m_blockGridEvents is
    ''' cleared afterwards.
    ''' </summary>
    Private Sub RadButtonElementImport_Click(sender As Object, e As EventArgs) Handles RadButtonElementImport.Click
        AddUndo()
        ImportTextFile()
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' The dialog is seeded with the grid's current font. Is compares references, so any Font
    ''' instance the dialog returns other than the original counts as a change, even one with the
    ''' same name and size. SpellingSetup runs on every OK, whether or not the font changed.
    ''' </summary>
    Private Sub RadButtonElementOptions_Click(sender As Object, e As EventArgs) Handles RadButtonElementOptions.Click
        Using myForm As New FormEpigraphEditorOptions With {.MyFont = DataGridView1.Font}
            Dim dr As DialogResult = myForm.ShowDialog()
            If dr = Windows.Forms.DialogResult.OK Then
                If Not myForm.MyFont Is DataGridView1.Font Then
                    ' Prevent Font rendering problems in the grid by creating a new instance of the Font class.
                    ' and cleaning up the Row height after the change.
                    DataGridView1.Font = New Drawing.Font(myForm.MyFont.Name, myForm.MyFont.Size, myForm.MyFont.Style)
                    ' Row heights were sized for the old font, so they are recalculated for all
                    ' cells except headers to fit the new one.
                    DataGridView1.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders)
                End If
                ' Load the Spelling and Thesaurus dictionaries.
                SpellingSetup()
            End If
        End Using
    End Sub

    Private Sub RadButtonElementRandomSelection_Click(sender As Object, e As EventArgs) Handles RadButtonElementRandomSelection.Click
        ShowRandomText()
    End Sub

    Private Sub RadButtonElementUndo_Click(sender As Object, e As EventArgs) Handles RadButtonElementUndo.Click
        Undo()
    End Sub

    Private Sub RadButtonElementRedo_Click(sender As Object, e As EventArgs) Handles RadButtonElementRedo.Click
        Redo()
    End Sub

    Private Sub RadButtonElementSpelling_Click(sender As Object, e As EventArgs) Handles RadButtonElementSpelling.Click
        ' EndEdit runs after the spelling check so that whatever the check left in the editing
        ' cell is committed to the cell value.
        CheckGridSpelling()
        DataGridView1.EndEdit()
    End Sub

    Private Sub RadButtonElementThesaurus_Click(sender As Object, e As EventArgs) Handles RadButtonElementThesaurus.Click
        ShowThesaurus()
    End Sub

    Private Sub RadButtonElementPrint_Click(sender As Object, e As EventArgs) Handles RadButtonElementPrint.Click
        Print()
    End Sub

    Private Sub RadButtonElementPrintPreview_Click(sender As Object, e As EventArgs) Handles RadButtonElementPrintPreview.Click
        PrintPreview()
    End Sub

    ''' <summary>
    ''' Only the Save button is affected; Save As stays enabled.
    ''' </summary>
    Private Sub EnableSaveMenu(ByVal enable As Boolean)
        RadButtonElementSave.IsEnabled = enable
    End Sub

    ''' <summary>
    ''' Turns Delete Row, Insert Row, Print, Print Preview and Spelling on or off together.
    ''' Thesaurus, Import, Random Selection, Undo and Redo are not touched.
    ''' </summary>
    Private Sub EnableGeneralMenu(ByVal enable As Boolean)
        RadButtonElementDeleteRow.IsEnabled = enable
        RadButtonElementInsertRow.IsEnabled = enable
        RadButtonElementPrint.IsEnabled = enable
        RadButtonElementPrintPreview.IsEnabled = enable
        RadButtonElementSpelling.IsEnabled = enable
    End Sub

    ''' <summary>
    ''' Cut, Copy and Paste are always switched on or off as a group.
    ''' </summary>
    Private Sub EnableEditMenu(ByVal enable As Boolean)
        RadButtonElementCut.IsEnabled = enable
        RadButtonElementCopy.IsEnabled = enable
        RadButtonElementPaste.IsEnabled = enable
    End Sub

#End Region

#Region "Context Menu"

    ''' <summary>
    ''' The dynamic items are rebuilt on every opening, so they reflect the word and caret position
    ''' at the moment of the right-click.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ContextMenuStripTextItemSetup()
    End Sub

    ''' <summary>
    ''' The first five items of ContextMenuStrip1 are fixed, and everything from index 5 onward
    ''' belongs to the Synonyms and Auto Correct menus built here. For example, after one opening
    ''' the strip holds 7 items, and the next opening removes two to get back to 5 before adding
    ''' them again. Without this trimming the two menus would pile up each time.
    ''' </summary>
    Private Sub ContextMenuStripTextItemSetup()
        If ContextMenuStrip1.Items.Count > 5 Then
            While ContextMenuStrip1.Items.Count > 5
                ContextMenuStrip1.Items.RemoveAt(5)
            End While
        End If

        ' Declare sub-level menu.
        Dim sub1 As System.Windows.Forms.ToolStripMenuItem = Nothing

        'Declare additional secondary menu.
        Dim sub2 As System.Windows.Forms.ToolStripMenuItem = Nothing
        Dim item1 As System.Windows.Forms.ToolStripMenuItem = Nothing

        'Declare additional secondary menu.
        Dim sub3 As System.Windows.Forms.ToolStripMenuItem = Nothing
        Dim menuItem1 As System.Windows.Forms.ToolStripMenuItem = Nothing

        ' Only the inner blocks catch exceptions. The outer Finally is empty, so any other
        ' exception escapes to the Opening handler.
        Try

            ' Add the main Thesaurus items to the ContextMenuStrip.
            ' Instantiate a new ToolStripMenuItem and specify the text for suggestions
            sub1 = New System.Windows.Forms.ToolStripMenuItem("Synonyms")

            ' Add the Thesaurus suggestions to sub1.
            Try

                ' A Nothing result, an ArgumentOutOfRangeException and a NullReferenceException
                ' all lead to the same single disabled-looking "No suggestions" entry. This keeps
                ' the Synonyms submenu from ever being empty.
                Dim suggestionToolStripItems() As System.Windows.Forms.ToolStripItem = Thesaurus1.GetSuggestionToolStripItems()

                If Not suggestionToolStripItems Is Nothing Then
                    sub1.DropDownItems.AddRange(suggestionToolStripItems)
                Else
                    ' Create a menu item to add for "No suggestions".
                    item1 = New System.Windows.Forms.ToolStripMenuItem("No suggestions")
                    sub1.DropDownItems.Add(item1)
                End If

            Catch ex As System.ArgumentOutOfRangeException

                ' Create a menu item to add for "No suggestions".
                item1 = New System.Windows.Forms.ToolStripMenuItem("No suggestions")
                sub1.DropDownItems.Add(item1)

            Catch ex As NullReferenceException

                ' Create a menu item to add for "No suggestions".
                item1 = New System.Windows.Forms.ToolStripMenuItem("No suggestions")
                sub1.DropDownItems.Add(item1)

            End Try

            ' Separate the Synonyms drop down from the rest of this strip's menu..
            sub1.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)

            'Create a new menu item for showing the Thesaurus dialog box.
            sub2 = New System.Windows.Forms.ToolStripMenuItem("&Thesaurus...", Nothing, AddressOf ContextMenuThesaurusClick)

            ' Add the thesaurus image to the menu item.
            sub2.Image = My.Resources.Thesaurus16

            ' Disable the item if no word is found at the cursor.
            Try
                Dim txtBox As TextBox = DirectCast(DataGridView1.EditingControl, TextBox)
                ' The word is looked up at the thesaurus text box's caret. If GetWord returns an
                ' empty first element, or the lookup throws because there is no text box or the
                ' caret is out of range, the Thesaurus... item is shown but disabled.
                Dim foundWord() As Object = Thesaurus1.GetWord(Thesaurus1.TextBoxBase.SelectionStart,
                    Thesaurus1.TextBoxBase.Text)
                If foundWord(0).ToString = String.Empty Then
                    sub2.Enabled = False
                End If
            Catch ex As System.ArgumentOutOfRangeException
                sub2.Enabled = False
            Catch ex As System.NullReferenceException
                sub2.Enabled = False
            End Try

            ' Add sub2 (a ToolStripMenuItem) to sub1.
            sub1.DropDownItems.Add(sub2)

            ' Add sub1 (a ToolStripMenuItem) to ContextMenuStrip1 (the ContextMenuStrip).
            ContextMenuStrip1.Items.Add(sub1)

            ' Add the main AutoCorrect items to the ContextMenuStrip.
            ' Instantiate a new ToolStripMenuItem and specify the text for suggestions
            sub3 = New System.Windows.Forms.ToolStripMenuItem("Auto Correct")

            Try
                ' Add the AutoCorrect suggestions to sub3.
                Dim suggestionToolStripItems() As System.Windows.Forms.ToolStripItem = RapidSpellAsYouTypeGrid.GetSuggestionsToolStripItems()

                If Not suggestionToolStripItems Is Nothing Then
                    sub3.DropDownItems.AddRange(suggestionToolStripItems)
                Else
                    ' Create a menu item to add for "No suggestions".
                    Dim menuItem8 As New System.Windows.Forms.ToolStripMenuItem("No suggestions")
                    sub3.DropDownItems.Add(menuItem8)
                End If

            Catch ex As System.NullReferenceException

                ' Create a menu item to add for "No suggestions".
                Dim menuItem8 As New System.Windows.Forms.ToolStripMenuItem("No suggestions")
                sub3.DropDownItems.Add(menuItem8)

            End Try

            ' Separate the AutoCorrect drop down from the rest of this strip's menu..
            sub3.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)

            ' Create a menu item to add for the dialog.
            menuItem1 = New System.Windows.Forms.ToolStripMenuItem("&Spelling...", Nothing, AddressOf ContextMenuSpellingClick)

            ' Add the spelling image to the menu item.
            menuItem1.Image = My.Resources.Spell_Check16

            ' Add menuItem1 to sub3.
            sub3.DropDownItems.Add(menuItem1)

            ' Add sub3 to ContextMenuStrip1 (the ContextMenuStrip).
            ContextMenuStrip1.Items.Add(sub3)

        Finally

        End Try

    End Sub

    Private Sub ContextMenuThesaurusClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The dialog is centred over this form and given a clone of the form's font, so the dialog
        ' owns its own Font instance rather than sharing the form's.
        Thesaurus1.DialogForm.StartPosition = FormStartPosition.CenterParent
        Thesaurus1.DialogForm.Font = CType(Font.Clone, Drawing.Font)
        Thesaurus1.ShowDialog()
    End Sub

    Private Sub ContextMenuSpellingClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Uses the same edit-mode test as Cut, Copy and Paste. While a cell is being edited the
        ' grid is checked; otherwise the text box is checked.
        If DataGridView1.IsCurrentCellInEditMode Then
            CheckGridSpelling()
        Else
            CheckTextBoxSpelling()
        End If
    End Sub

#End Region

#Region "Textbox Context Menu"

    ''' <summary>
    ''' This is text-level undo routed through the same helpers as Cut, Copy and Paste. It is
    ''' separate from the ribbon's collection-level Undo.
    ''' </summary>
    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        If DataGridView1.IsCurrentCellInEditMode Then
            TextEditForGridCell("Undo")
        Else
            TextEditForSelection("Undo")
        End If
    End Sub

    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click
        If DataGridView1.IsCurrentCellInEditMode Then
            TextEditForGridCell("Cut")
        Else
            TextEditForSelection("Cut")
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If DataGridView1.IsCurrentCellInEditMode Then
            TextEditForGridCell("Copy")
        Else
            TextEditForSelection("Copy")
        End If
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        If DataGridView1.IsCurrentCellInEditMode Then
            TextEditForGridCell("Paste")
        Else
            TextEditForSelection("Paste")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' A Nothing collection leaves the grid untouched. When append is False the existing rows are
    ''' cleared first; when it is True the new rows go after the existing ones.
    ''' </summary>
    Private Sub CollectionToGrid(ByVal epigraphs As TCollection(Of Epigraph), ByVal append As Boolean)
        ' Move epigraphs from the TCollection object into the grid.
        If epigraphs Is Nothing Then
            Return
        End If

        ' The flag stays set while rows are added so that CellEnter ignores the cell changes the
        ' fill causes. The Finally block clears it even if adding a row throws.
        m_blockGridEvents = True
        If Not append Then
            DataGridView1.Rows.Clear()
        End If

        Dim myRow As DataGridViewRow = Nothing

        ' Column 1 wraps its text, and rows size themselves to their displayed cells while column
        ' widths stay fixed. User resizing of rows and columns is turned off so these sizes hold.
        DataGridView1.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True

        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells

        DataGridView1.AllowUserToResizeColumns = False
        DataGridView1.AllowUserToResizeRows = False
        Try
            For i = 0 To epigraphs.Count - 1
                ' Each row is at least 36 pixels high even when its text is short. CreateCells
                ' builds the row's cells from the grid's columns.
                myRow = New Windows.Forms.DataGridViewRow With {.MinimumHeight = 36,
                                                                .Resizable = DataGridViewTriState.True}
                ' The number in column 0 is the grid's row count before this row is added, so
                ' appended rows continue the existing numbering. When the grid shows its new-row
                ' placeholder, that row is counted too, so the first epigraph on an empty grid
                ' gets 1.
                myRow.CreateCells(DataGridView1)

                ' Add the row index to the first column.
                myRow.Cells(0).Value = DataGridView1.Rows.Count

                ' Add the epigraph to the second column.
                myRow.Cells(1).Value = epigraphs(i).Text

                ' Add the new row to the grid.
                DataGridView1.Rows.Add(myRow)
            Next
        Finally
            m_blockGridEvents = False
            If Not myRow Is Nothing Then
                myRow.Dispose()
            End If
        End Try
    End Sub

    Private Sub GridToCollection()
        ' EndEdit commits any cell still being edited, so its text is included in the result. The
        ' collection is then cleared and rebuilt from the grid rows in display order.
        DataGridView1.EndEdit()
        DataGridView1.Update()
        m_epigraphs.Clear()
        Dim myEpigraph As Epigraph
        For Each row As DataGridViewRow In DataGridView1.Rows
            Try
                ' The new-row placeholder is skipped. Only column 1 is read, so the numbers in
                ' column 0 are not stored.
                If row.IsNewRow Then Continue For
                myEpigraph = New Epigraph
                ' A cell with no value still produces an Epigraph, whose Text is left at its
                ' default.
                If Not row.Cells(1).Value Is Nothing Then myEpigraph.Text = CStr(row.Cells(1).Value)
                m_epigraphs.Add(myEpigraph)
            Catch ex As NullReferenceException
                ' Do nothing.
            End Try
        Next
    End Sub

    Private Sub UpdateIndexing()
        ' Ensure that all rows numbers are consecutive.
        DataGridView1.SuspendLayout()

        ' The upper bound of Count - 2 leaves the last row unnumbered. For example, with 4 rows,
        ' indices 0 to 2 receive 1, 2 and 3.
        For i = 0 To DataGridView1.Rows.Count - 2
            DataGridView1.Rows(i).Cells(0).Value = i + 1
        Next

        DataGridView1.ResumeLayout()
    End Sub

    Private Sub ShowRandomText()
        ' Show a random text from the active grid view.
        If DataGridView1.Rows.Count > 0 Then
            ' Random.Next excludes its upper bound, so Count - 1 gives an index from 0 to Count -
            ' 2. With 5 rows the choice is among indices 0 to 3, and the last row is never picked,
            ' which matches UpdateIndexing skipping that row. With exactly 1 row, Next(0) returns
            ' 0.
            Dim index As Integer = m_myRandom.Next(DataGridView1.Rows.Count - 1)
            TextBoxSelection.Text = CStr(DataGridView1.Rows(index).Cells(1).Value)
        End If
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If m_blockGridEvents Then Return
    End Sub

    Private Sub DataGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        If m_blockGridEvents Then Return
        ' Entering a cell in the text column copies that row's epigraph into TextBoxSelection.
        ' Entering the number column leaves TextBoxSelection unchanged, and nothing happens while
        ' CollectionToGrid is filling the grid.
        If e.ColumnIndex = 1 Then
            TextBoxSelection.Text = CStr(DataGridView1.Rows(e.RowIndex).Cells(1).Value)
        End If
    End Sub

End Class
End Namespace
