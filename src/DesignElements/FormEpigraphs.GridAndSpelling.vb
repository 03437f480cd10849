Imports DevComponents.Editors.DateTimeAdv
Imports System.IO
Imports System.Xml
Imports Telerik.WinControls.UI
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace DesignElements
    Partial Public Class FormEpigraphs
        Inherits System.Windows.Forms.Form

#Region " Fields - Private "

        'For Spell Checking

#End Region

#Region " Controls "

#End Region

#Region " Event Handlers - MyDataGridView "

        Private Sub DataGridView1_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing

            ' Only the spell-checking text editor is wired up. Other editing controls leave
            ' m_currentTextBox and the thesaurus target unchanged.
            If TypeOf e.Control Is Keyoti.RapidSpell.Grid.AYTTextEditingControl Then

                Dim mAYTTextEditingControl As Keyoti.RapidSpell.Grid.AYTTextEditingControl = CType(e.Control, Keyoti.RapidSpell.Grid.AYTTextEditingControl)

                'Set Spell Checking ContextMenuStrip
                mAYTTextEditingControl.ContextMenuStripDefault = Me.ContextMenuStrip1
                mAYTTextEditingControl = Nothing

                'Set Spell Checking Options
                If My.Forms.FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsDataGrid Then
                    'This checker is handled by DataGridView1
                    Me.RapidSpellAsYouTypeGridTextEntry.ClearAllHighlights()
                Else
                    ' When both settings are on, the grid-wide checker wins. The per-cell checker
                    ' is attached only when the grid-wide one is off, so a cell is not checked
                    ' twice.
                    If My.Forms.FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsTextEntry Then
                        Me.RapidSpellAsYouTypeGridTextEntry.TextBoxBase = CType(e.Control, TextBoxBase)
                    Else
                        'turn off spell checking
                        Me.RapidSpellAsYouTypeGridTextEntry.ClearAllHighlights()
                    End If

                End If

                'Set Thesaurus Options
                Thesaurus1.TextBoxBase = CType(e.Control, TextBoxBase)

                'Set Edit Options
                m_currentTextBox = CType(e.Control, TextBoxBase)


            End If

        End Sub

        ' Respond to user selection on the newBox
        Private Sub DataGridView1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
            Handles DataGridView1.CellBeginEdit

            If m_blockGridEvents Then Exit Sub

            UpdateEditButtonsForGridCell()

        End Sub

        Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles _
            DataGridView1.CellEndEdit
            If m_blockGridEvents Then Exit Sub

            ' Edit commands act only on a cell in edit mode, so they are disabled as soon as
            ' editing ends.
            EnableEditMenu(False)

            ' Finishes the numbering deferred by RowsAdded. The flag is cleared first so the
            ' update runs once per added row.
            If m_rowIsAdded Then
                m_rowIsAdded = False
                NewRowUpdate(m_newRowIndex)
            End If
            ' Mono raises no RowsAdded for a row typed into the new row: its edit ends while it is
            ' still the new row, so it is numbered here, with no undo snapshot of its own, as the
            ' commit has posted one.
            If e.RowIndex = DataGridView1.NewRowIndex Then m_blockGridEvents = True : NewRowUpdate(e.RowIndex + 1) : m_blockGridEvents = False
        End Sub

        Private Sub DataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) _
            Handles DataGridView1.CellValueChanged
            If m_blockGridEvents Then Exit Sub

            ' Every committed cell value pushes a full snapshot of the list onto the undo stack,
            ' once the commit has ended: AddUndo's EndEdit would commit the cell again.
            m_documentChanged = True
            BeginInvoke(New MethodInvoker(AddressOf AddUndo))
            EnableSaveMenu(True)
        End Sub

        Private Sub DataGridView1_Sorted(sender As Object, e As EventArgs) Handles DataGridView1.Sorted
            If m_blockGridEvents Then Exit Sub

            ' Sorting changes the order that gets saved, so it counts as a change, but it adds no
            ' undo snapshot.
            m_documentChanged = True
            EnableSaveMenu(True)

            Cursor.Current = Cursors.Default
        End Sub

        Private Sub DataGridView1_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles _
            DataGridView1.RowsAdded
            If m_blockGridEvents Then Exit Sub

            ' While a cell is being edited the added row is not final yet, so numbering is
            ' deferred to CellEndEdit through m_rowIsAdded and m_newRowIndex.
            If DataGridView1.CurrentCell.IsInEditMode Then
                m_rowIsAdded = True
                m_newRowIndex = e.RowIndex
            Else

                NewRowUpdate(e.RowIndex)

            End If
        End Sub

        Private Sub DataGridView1_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles _
            DataGridView1.RowsRemoved

        End Sub

        Private Sub DataGridView1_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles _
            DataGridView1.UserDeletingRow
            Dim mResponse As DialogResult

            mResponse = Utilities.ShowQuestionMessageYesNo(Me, "Remove the selected row(s)?")
            ' Cancelling keeps the row. The grid raises this event once for each row the user
            ' deletes.
            If mResponse = Windows.Forms.DialogResult.No Then e.Cancel = True

        End Sub

#End Region

#Region " Event Handlers - Text Boxes "

        Private Sub m_currentTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles m_currentTextBox.KeyDown
            UpdateEditButtonsForGridCell()

        End Sub

        Private Sub m_currentTextBox_MouseClick(sender As Object, e As MouseEventArgs) Handles m_currentTextBox.MouseClick
            UpdateEditButtonsForGridCell()
        End Sub

        Private Sub m_currentTextBox_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles m_currentTextBox.MouseDoubleClick
            UpdateEditButtonsForGridCell()
        End Sub

#End Region

#Region " Private Methods "

        ' Perform additional actions for a new row
        Private Sub NewRowUpdate(rowIndex As Integer)
            'Add an item to the epigraph row index column
            If rowIndex > 0 Then
                ' The new-row placeholder appears right after the row just committed, so the
                ' committed row at rowIndex - 1 gets the 1-based number rowIndex. Committing row 2
                ' adds a placeholder at 3, and row 2 is numbered 3. A number already in the cell
                ' is kept.
                If DataGridView1.Rows(rowIndex - 1).Cells(0).Value Is Nothing Then
                    DataGridView1.Rows(rowIndex - 1).Cells(0).Value = rowIndex
                End If
            End If

            ' update doc changed flag
            m_documentChanged = True
            EnableGeneralMenu(True)
            EnableSaveMenu(True)

        End Sub

        ''' <summary>
        ''' Removes the selected whole rows. If none are selected, it removes every row that has a
        ''' selected cell, or else the current row. One confirmation covers all of them.
        ''' </summary>
        Private Sub DeleteSelectedRows()
            Dim mResponse As DialogResult
            Dim mRowsToDelete As ArrayList
            Dim mCurrentRow As DataGridViewRow
            Dim mInArray As Boolean

            If DataGridView1.CurrentRow Is Nothing Then
                Exit Sub
            End If

            ' Ensure user wants to delete rows.
            mResponse = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
            If mResponse = Windows.Forms.DialogResult.Yes Then

                Cursor.Current = Cursors.WaitCursor
                ' Events stay blocked during removal, so the whole deletion yields a single undo
                ' snapshot.
                m_blockGridEvents = True

                mRowsToDelete = New ArrayList

                If DataGridView1.SelectedRows.Count > 0 Then

                    ' Remove selected rows from DataGridView1.
                    For i = DataGridView1.SelectedRows.Count - 1 To 0 Step -1
                        ' SelectedRows is walked backwards, and the uncommitted new row is skipped
                        ' because the grid refuses to remove it.
                        mCurrentRow = DataGridView1.SelectedRows(i)
                        If mCurrentRow.IsNewRow = False Then
                            DataGridView1.Rows.Remove(mCurrentRow)
                        End If
                    Next

                Else

                    ' Remove selected cell(s) from DataGridView1.
                    If DataGridView1.SelectedCells.Count > 0 Then
                        For i = 0 To DataGridView1.SelectedCells.Count - 1
                            mInArray = False
                            ' This linear scan records each row index once, so a row with several
                            ' selected cells is removed only once.
                            For j = 0 To mRowsToDelete.Count - 1
                                If DataGridView1.SelectedCells(i).RowIndex = CType(mRowsToDelete(j), Integer) Then
                                    mInArray = True
                                End If
                            Next
                            If Not mInArray Then mRowsToDelete.Add(DataGridView1.SelectedCells(i).RowIndex)
                        Next
                    Else
                        mRowsToDelete.Add(DataGridView1.CurrentRow.Index)
                    End If

                    'Must delete the largest index values first
                    mRowsToDelete.Sort()

                    ' Remove selected cells from DataGridView1.
                    For i = mRowsToDelete.Count - 1 To 0 Step -1
                        ' The indices were sorted ascending and are walked from the end, so
                        ' removing one row never shifts an index still waiting to be removed. For
                        ' rows 2 and 5, removing 2 first would turn the old row 5 into row 4.
                        If DataGridView1.Rows(CType(mRowsToDelete(i), Integer)).IsNewRow = False Then
                            DataGridView1.Rows.RemoveAt(CType(mRowsToDelete(i), Integer))
                        End If
                    Next

                End If

                ' UpdateIndexing runs before AddUndo, so the snapshot is taken from the grid in
                ' its final state.
                UpdateIndexing()

                AddUndo()

                m_documentChanged = True
                EnableSaveMenu(True)
                If DataGridView1.Rows.Count = 0 Then
                    EnableGeneralMenu(False)
                End If

                m_blockGridEvents = False
                Cursor.Current = Cursors.Default
            End If
        End Sub

        ''' <summary>
        ''' Inserts a blank row at the current row's index, pushing that row down by one. With
        ''' events blocked, RowsAdded neither numbers the row nor takes an undo snapshot.
        ''' </summary>
        Private Sub InsertRow()
            Dim mNewRow As DataGridViewRow

            If DataGridView1.CurrentRow Is Nothing Then
                Exit Sub
            End If

            mNewRow = Nothing
            Try

                m_blockGridEvents = True
                mNewRow = New DataGridViewRow

                mNewRow.CreateCells(DataGridView1)
                DataGridView1.Rows.Insert(DataGridView1.CurrentRow.Index, mNewRow) ' newRowIndex created from user input.
                DataGridView1.Refresh()

                m_documentChanged = True

            Finally

                m_blockGridEvents = False
                If mNewRow IsNot Nothing Then mNewRow.Dispose()

            End Try
        End Sub

        ' Perform the specified text edit on the TextBoxBase control of TextBoxSelection.
        Private Sub TextEditForSelection(edit As String)

            ' The edit name must match one of these strings exactly. Any other value only
            ' refreshes the buttons.
            Select Case edit

                Case "Undo"
                    TextBoxSelection.Undo()

                Case "Cut"
                    TextBoxSelection.Cut()

                Case "Copy"
                    TextBoxSelection.Copy()

                Case "Paste"
                    TextBoxSelection.Paste()
            End Select

            UpdateEditButtonsForGridCell()
        End Sub

        ' Update the edit buttons to represent the state of the TextBoxBase control of TextBoxSelection.
        Private Sub UpdateEditButtonsForSelection()
            ' Everything is disabled first and then re-enabled from the box's state, so no button
            ' keeps a stale state.
            UndoToolStripMenuItem.Enabled = False
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
            RadButtonElementCopy.IsEnabled = False
            RadButtonElementCut.IsEnabled = False
            PasteToolStripMenuItem.Enabled = False
            RadButtonElementPaste.IsEnabled = False

            If TextBoxSelection.CanUndo = True Then
                UndoToolStripMenuItem.Enabled = True
            End If
            If TextBoxSelection.SelectionLength <> 0 Then
                CutToolStripMenuItem.Enabled = True
                CopyToolStripMenuItem.Enabled = True
                RadButtonElementCopy.IsEnabled = True
                RadButtonElementCut.IsEnabled = True

            End If
            If ClipboardWrapper.ContainsAnyText Then
                PasteToolStripMenuItem.Enabled = True
                RadButtonElementPaste.IsEnabled = True
            End If
        End Sub

        ' Perform the specified text edit on the TextBoxBase control of DataGridView1.
        Private Sub TextEditForGridCell(edit As String)
            Dim mCurrentCell As DataGridViewCell = DataGridView1.CurrentCell

            If mCurrentCell IsNot Nothing Then

                If mCurrentCell.IsInEditMode Then

                    Select Case edit

                        Case "Undo"
                            m_currentTextBox.Undo()

                        Case "Cut"
                            m_currentTextBox.Cut()

                        Case "Copy"
                            m_currentTextBox.Copy()

                        Case "Paste"
                            m_currentTextBox.Paste()
                    End Select

                    UpdateEditButtonsForGridCell()
                End If
            End If
        End Sub

        ' Update the edit buttons to represent the state of the TextBoxBase control of DataGridView1.
        Private Sub UpdateEditButtonsForGridCell()
            Dim mCurrentCell As DataGridViewCell

            ' All commands start disabled. They are re-enabled only while the current cell is in
            ' edit mode, since m_currentTextBox refers to the active editor only then.
            UndoToolStripMenuItem.Enabled = False
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
            RadButtonElementCopy.IsEnabled = False
            RadButtonElementCut.IsEnabled = False
            PasteToolStripMenuItem.Enabled = False
            RadButtonElementPaste.IsEnabled = False

            mCurrentCell = DataGridView1.CurrentCell

            If mCurrentCell IsNot Nothing Then

                If mCurrentCell.IsInEditMode Then
                    If m_currentTextBox.CanUndo = True Then
                        UndoToolStripMenuItem.Enabled = True
                    End If
                    If m_currentTextBox.SelectionLength <> 0 Then
                        CutToolStripMenuItem.Enabled = True
                        CopyToolStripMenuItem.Enabled = True
                        RadButtonElementCopy.IsEnabled = True
                        RadButtonElementCut.IsEnabled = True
                    End If
                    ' Paste depends on text being on the clipboard, not on the cell's selection.
                    If ClipboardWrapper.ContainsAnyText Then
                        PasteToolStripMenuItem.Enabled = True
                        RadButtonElementPaste.IsEnabled = True
                    End If
                End If
            End If
        End Sub

        ' Spell checking custom ui
        Private Sub RapidSpellDialog1_CreateDialogView(sender As Object, e As Keyoti.RapidSpell.Event.CreateDialogViewEventArgs) Handles RapidSpellDialog1.CreateDialogView
            ' Supplies CustomGuiView as the window each time the spell dialog is created.
            e.NewView = New CustomGuiView()
        End Sub

        ' Spell check the text box.
        Private Sub CheckTextBoxSpelling()

            'load dictionary
            RapidSpellDialog1 = SpellingUtilities.LoadRapidSpellDialogDictionary(RapidSpellDialog1)

            RapidSpellDialog1.ShowContextSentence = True
            RapidSpellDialog1.Modal = True
            RapidSpellDialog1.ShowFinishedBoxAtEnd = False
            RapidSpellDialog1.TextBoxBaseToCheck = Me.TextBoxSelection
            ' m_spellCheckLocation starts at (0,0). After the first check it holds where the
            ' dialog was when that check finished.
            RapidSpellDialog1.Location = m_spellCheckLocation
            RapidSpellDialog1.Check()

            Utilities.ShowInfoMessage("Spelling check is complete.")


        End Sub


        ' Spell check the data grid.
        Private Sub CheckGridSpelling()

            'load dictionary
            RapidSpellDialog1 = SpellingUtilities.LoadRapidSpellDialogDictionary(RapidSpellDialog1)

            RapidSpellDialog1.ShowContextSentence = True
            RapidSpellDialog1.Modal = True
            RapidSpellDialog1.ShowFinishedBoxAtEnd = False
            CheckLargeGridSpelling()
            Utilities.ShowInfoMessage("Spelling check is complete.")
        End Sub

        ' Spell check a data grid that may contain a large amount of data.
        Private Sub CheckLargeGridSpelling()
            ' Checks column 1 of every row once, starting at the row of the first selected cell
            ' and wrapping around to the top. With 10 rows and row 4 selected, rows 4 to 8 are
            ' checked first, then rows 0 to 3.
            Dim mcurrentRowIndex As Integer
            Dim mCurrentRow As DataGridViewRow
            Dim mCurrentText As String = String.Empty

            ' One row or fewer means at most the new-row placeholder, which the loops never check,
            ' so there is nothing to do.
            If DataGridView1.Rows.Count <= 1 Then Exit Sub


            ' Ensure grid and its elements are current.
            DataGridView1.Update()

            ' Index of current row
            mcurrentRowIndex = DataGridView1.SelectedCells(0).RowIndex

            ' Spell check selected row to the end.
            For i = mcurrentRowIndex To DataGridView1.Rows.Count - 2
                mCurrentRow = DataGridView1.Rows(i)
                mCurrentText = CStr(mCurrentRow.Cells(1).Value)


                ' Rows rejected by SpellingUtilities.PreSpellCheck are never opened for editing.
                If SpellingUtilities.PreSpellCheck(mCurrentText) Then

                    ' The grid must be in edit mode for the spell check control to display.
                    DataGridView1.CurrentCell = mCurrentRow.Cells(1)
                    ' Moving here commits the cell checked before, whose undo snapshot is posted;
                    ' it is taken now, as its EndEdit would end the edit of this cell in the dialog.
                    Application.DoEvents()
                    ' BeginEdit(False) opens the cell without selecting its text, so the dialog
                    ' has an editing control to check.
                    DataGridView1.BeginEdit(False)

                    ' When in edit mode, DataGridView1.EditingControl turns to a TextBoxBase control.
                    ' To use a RapidSpell control you must reference its .TextBoxBase property.
                    If TypeOf DataGridView1.EditingControl Is TextBoxBase Then

                        RapidSpellDialog1.TextBoxBaseToCheck = CType(DataGridView1.EditingControl, TextBoxBase)
                        RapidSpellDialog1.Location = m_spellCheckLocation
                        RapidSpellDialog1.Check()

                        ' Cancelling in the dialog stops the whole check, including the second
                        ' pass from the top.
                        If RapidSpellDialog1.UserInterfaceFormPresenter.Cancelled = True Then Exit Sub

                    End If
                End If
            Next

            ' Spell check from the top to the last selected row.
            For i = 0 To mcurrentRowIndex - 1
                mCurrentRow = DataGridView1.Rows(i)
                mCurrentText = CStr(mCurrentRow.Cells(1).Value)


                If SpellingUtilities.PreSpellCheck(mCurrentText) Then

                    ' The grid must be in edit mode for the spell check control to display.
                    DataGridView1.CurrentCell = mCurrentRow.Cells(1)
                    Application.DoEvents()
                    DataGridView1.BeginEdit(False)

                    ' When in edit mode, DataGridView1.EditingControl turns to a TextBoxBase control.
                    ' To use a RapidSpell control you must reference its .TextBoxBase property.
                    If TypeOf DataGridView1.EditingControl Is TextBoxBase Then

                        RapidSpellDialog1.TextBoxBaseToCheck = CType(DataGridView1.EditingControl, TextBoxBase)
                        RapidSpellDialog1.Location = m_spellCheckLocation
                        RapidSpellDialog1.Check()

                        If RapidSpellDialog1.UserInterfaceFormPresenter.Cancelled = True Then Exit Sub

                    End If
                End If
            Next
        End Sub

        ' Setup spell check
        Private Sub SpellingSetup()

            'try to clear out highlights first
            Me.RapidSpellAsYouTypeSelectionTextBox.ClearAllHighlights()
            ' The load call returns the checker to use, so the field is reassigned. Highlights are
            ' cleared on the old instance first.
            Me.RapidSpellAsYouTypeSelectionTextBox = SpellingUtilities.LoadRapidSpellAsYouTypeDictionary(RapidSpellAsYouTypeSelectionTextBox)

            If My.Forms.FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsTextEntry Then
                Me.RapidSpellAsYouTypeSelectionTextBox.CheckAsYouType = True
                'attach to the edit text box
                Me.RapidSpellAsYouTypeSelectionTextBox.TextBoxBase = Me.TextBoxSelection
                'get it activated
                Me.TextBoxSelection.Refresh()

            Else
                'turn off spell checking
                Me.RapidSpellAsYouTypeSelectionTextBox.ClearAllHighlights()
                Me.RapidSpellAsYouTypeSelectionTextBox.CheckAsYouType = False
                Me.TextBoxSelection.Refresh()

            End If


            Me.RapidSpellAsYouTypeGridTextEntry.ClearAllHighlights()
            Me.RapidSpellAsYouTypeGridTextEntry = SpellingUtilities.LoadRapidSpellAsYouTypeDictionary(RapidSpellAsYouTypeGridTextEntry)
            ' Spell checking controls and settings.
            If My.Forms.FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsTextEntry Then
                Me.RapidSpellAsYouTypeGridTextEntry.CheckAsYouType = True
                ' This control is enabled in the IsCurrentCellInEditMode event (DataGridView1_EditingControlShowing).
            Else
                'turn off spell checking
                Me.RapidSpellAsYouTypeGridTextEntry.ClearAllHighlights()
                Me.RapidSpellAsYouTypeGridTextEntry.CheckAsYouType = False
            End If

            Me.RapidSpellAsYouTypeGrid.ClearAllHighlights()
            Me.RapidSpellAsYouTypeGrid = SpellingUtilities.LoadRapidSpellAsYouTypeDictionary(RapidSpellAsYouTypeGrid)
            ' When this setting is on, ForceCheckAll highlights the existing grid text at once
            ' instead of waiting for edits.
            If My.Forms.FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsDataGrid Then
                Me.RapidSpellAsYouTypeGrid.CheckAsYouType = True
                ' automatically turn it on via DataGridView1.Refresh. This control handles spell checking the DataGridView1.
                Me.DataGridView1.Refresh()
                'spell check the table
                Me.RapidSpellAsYouTypeGrid.ForceCheckAll()
            Else
                'turn it off
                Me.RapidSpellAsYouTypeGrid.ClearAllHighlights()
                ' Detaches the checker from the grid's text so no highlights come back on the next
                ' refresh.
                Me.RapidSpellAsYouTypeGrid.RemoveAllTextComponents()
                Me.RapidSpellAsYouTypeGrid.CheckAsYouType = False

                ' have to refresh to get immediate effect
                Me.DataGridView1.Refresh()
            End If

        End Sub


        Private Sub RapidSpellDialog1_SpellCheckFinished(sender As Object, e As Keyoti.RapidSpell.Event.SpellCheckEventArgs) Handles RapidSpellDialog1.SpellCheckFinished
            ' Remembers where the user left the dialog, so the next check of the grid or the text
            ' box opens there.
            m_spellCheckLocation = New Point(RapidSpellDialog1.Location.X, RapidSpellDialog1.Location.Y)
        End Sub

        ' Show the thesaurus for the TextBox control.
        Private Sub ShowThesaurus()
            Dim mSelectedTextBox As TextBox

            ' EditingControl is Nothing when no cell is being edited, and in that case the
            ' standalone thesaurus form is shown.
            mSelectedTextBox = CType(DataGridView1.EditingControl, TextBox)

            If mSelectedTextBox IsNot Nothing Then
                Thesaurus1.DialogForm.StartPosition = FormStartPosition.CenterParent
                ' Cloning gives the dialog its own Font instance instead of sharing the form's
                ' Font object.
                Thesaurus1.DialogForm.Font = CType(Font.Clone, Font)

                Thesaurus1.ShowDialog()

            Else
                Using mThesaurusForm As New ThesaurusDialogForm
                    mThesaurusForm.ShowDialog()
                End Using

            End If
        End Sub

#End Region

#Region " Methods - General "

        ' Create a new epigraph collection.
        Private Sub NewCollection()
            ' OkToClose may save first. If it is cancelled or the save fails, the current list is
            ' left untouched.
            If OkToClose() = False Then
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            ' Blocked so clearing the rows adds no undo entries. ResetUndoRedo then records the
            ' empty grid as the base state.
            m_blockGridEvents = True

            ' Clear the data grid.
            DataGridView1.Rows.Clear()
            RadButtonElementSave.IsEnabled = False

            UpdateFileInfo("New")

            ResetUndoRedo()

            TextBoxSelection.Text = String.Empty
            m_documentChanged = False

            m_blockGridEvents = False
            Me.Cursor = Cursors.Default
        End Sub

        ' Open an epigraph collection.
        Private Sub Open()
            Dim mResponse As DialogResult
            Dim append As Boolean
            Dim mFilePath As String = String.Empty

            ' If the user wants to save changes ...
            ' Prompt to append imported collection or close current collection.
            If DataGridView1.Rows.Count > 1 Then

                ' Rows.Count > 1 means at least one row besides the new-row placeholder. Yes
                ' replaces the list, No appends to it, and Cancel aborts.
                mResponse = Utilities.ShowQuestionMessageYesNoCancel(Me, "Close the current epigraph collection?" + ControlChars.CrLf +
                                                           ControlChars.CrLf + ControlChars.CrLf +
                                                           "(Select No to append new collection to current collection.)")
                Select Case mResponse
                    Case Windows.Forms.DialogResult.Yes ' Do nothing, default action is to close
                    Case Windows.Forms.DialogResult.No : append = True
                    Case Windows.Forms.DialogResult.Cancel : Exit Sub
                End Select

            End If

            ' OkToClose is skipped when appending, since the current rows stay in the grid.
            If append = False AndAlso OkToClose() = False Then
                Exit Sub
            End If

            Using mOpenFileDialog As New OpenFileDialog

                mOpenFileDialog.ValidateNames = True
                mOpenFileDialog.InitialDirectory = FileUtilities.AcquireEpigraphsFolder()
                mOpenFileDialog.Filter = "Epigraphs (*.vqr)|*.vqr;*.xml"

                If mOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    mFilePath = mOpenFileDialog.FileName
                    If mFilePath Is Nothing Then Exit Sub
                Else
                    Exit Sub
                End If
            End Using

            ' Open the new collection and update the document information.
            Utilities.PauseForEvents(100)
            Cursor.Current = Cursors.WaitCursor

            ' OpenEpigraphs has asked about an unreadable file: declining keeps the open collection.
            Dim openedEpigraphs As TCollection(Of Epigraph) = OpenEpigraphs(mFilePath)
            If openedEpigraphs Is Nothing Then Cursor.Current = Cursors.Default : Exit Sub
            m_epigraphs = openedEpigraphs

            If m_epigraphs Is Nothing OrElse m_epigraphs.Count = 0 Then
                ' An empty file falls back to the default list only if the user answers Yes.
                If FileCannotBeOpened() = Windows.Forms.DialogResult.Yes Then m_epigraphs = GetDefaultEpigraphs()
            End If

            CollectionToGrid(m_epigraphs, append)

            ' The opened list becomes the new undo base, so earlier edits can no longer be undone.
            ' An appended list is a change to the current collection, which keeps its own file.
            ResetUndoRedo()
            m_documentChanged = append
            RadButtonElementSave.IsEnabled = append
            If Not append Then UpdateFileInfo(mFilePath)

            My.Forms.FormWorkspace.AppSettings.MyDefaultFolders.Epigraphs = Path.GetDirectoryName(mFilePath)
            Cursor.Current = Cursors.Default
        End Sub

        ' Determine whether it is OK to close the open collection, and save changes if requested.
        Private Function OkToClose() As Boolean
            ' Returns True when nothing changed, when the user declines to save, or when the save
            ' succeeds. Returns False on Cancel, a closed prompt or a failed save.
            Dim mResponse As DialogResult

            ' If there is no open document or the document has no changes ...
            If m_documentChanged = False Then
                Return True
            End If

            mResponse = Utilities.ShowQuestionMessageYesNoCancel(Me, "Do you want to save changes to the current epigraph collection?")
            Select Case mResponse
                Case Windows.Forms.DialogResult.Yes
                    If Save() = True Then Return True
                Case Windows.Forms.DialogResult.No : Return True
                Case Windows.Forms.DialogResult.Cancel : Return False
            End Select

            Return False
        End Function

        ' Save changes to a previously saved collection.
        Private Function Save() As Boolean
            ' If there is no data to save ...
            If CheckForData() = False Then Return False

            ' If the file has not been saved ...
            If FilePath = String.Empty Then
                ' An empty FilePath means the list has never been saved, so the user picks a file.
                If SaveAs() = True Then
                    m_documentChanged = False
                    Return True
                Else
                    Return False
                End If
            End If

            ' Save the collection.
            If SaveCollection(FilePath) = True Then
                m_documentChanged = False
                Return True
            Else
                Return False
            End If
        End Function

        ' Save the open collection with a new file name.
        Private Function SaveAs() As Boolean
            Dim mFilePath As String = String.Empty

            ' If there is no data to save ...
            If CheckForData() = False Then Return False

            ' Allow the user to change the default file name for saving.
            Using mSaveFileDialog As New SaveFileDialog
                mSaveFileDialog.AddExtension = True
                mSaveFileDialog.ValidateNames = True
                mSaveFileDialog.OverwritePrompt = True
                ' With AddExtension set, a name typed without an extension gets .vqr appended.
                mSaveFileDialog.DefaultExt = ".vqr"
                mSaveFileDialog.FileName = "epigraphs 1"
                mSaveFileDialog.Filter = "Epigraphs (*.vqr)|*.vqr; *.xml"
                mSaveFileDialog.InitialDirectory = FileUtilities.AcquireEpigraphsFolder()

                ' Save file.
                If mSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If mSaveFileDialog.FileName Is Nothing Then Return False
                    mFilePath = mSaveFileDialog.FileName
                Else
                    Return False
                End If
            End Using

            ' Save the collection and update the document information.
            Utilities.PauseForEvents(100)

            If SaveCollection(mFilePath) = True Then
                m_documentChanged = False
                UpdateFileInfo(mFilePath)
                My.Forms.FormWorkspace.AppSettings.MyDefaultFolders.Epigraphs = Path.GetDirectoryName(mFilePath)
                Return True
            Else
                Return False
            End If
        End Function

        ' Write an epigraph collection to disk.
        Private Function SaveCollection(filePath As String) As Boolean
            Dim mFileStream As FileStream = Nothing
            Try
                ' Refreshes m_epigraphs from the grid first, because the file is written from the
                ' collection, not from the grid.
                GridToCollection()

                Dim mXmlWriterSettings As New XmlWriterSettings
                mXmlWriterSettings.NewLineOnAttributes = True
                mXmlWriterSettings.Indent = True
                mFileStream = FileUtilities.OpenFileStreamWrite(filePath, True)
                ' A Nothing stream makes the save return False without showing a message here.
                If mFileStream Is Nothing Then Return False

                ' XmlWriterSettings.CloseOutput defaults to False, so disposing the writer leaves
                ' the stream open; the Finally block disposes the stream.
                Using mXmlWriter As XmlWriter = XmlWriter.Create(mFileStream, mXmlWriterSettings)
                    mXmlWriter.WriteStartDocument()
                    XmlUtilities.WriteComments(mXmlWriter)
                    mXmlWriter.WriteStartElement("Epigraphs", "http://www.zallalor.com")
                    For Each mEpigraph As Epigraph In m_epigraphs
                        ' Each epigraph becomes one Item element in the Epigraphs namespace.
                        ' WriteElementString escapes XML special characters in the text.
                        mXmlWriter.WriteElementString("Item", mEpigraph.Text)
                    Next
                    mXmlWriter.WriteEndElement()
                    mXmlWriter.WriteEndDocument()
                    mXmlWriter.Flush()
                End Using

                Return True

            Catch mException As IOException
                ' Only IOException is reported here. Other exceptions reach the caller after the
                ' Finally block has run.
                Utilities.ShowWarningMessage("File could not be saved. Reason: " & mException.Message)
                Return False
            Finally
                Try
                    If mFileStream IsNot Nothing Then mFileStream.Dispose()
                Catch mException As IOException
                    'do nothing here
                End Try

                ' The save button is disabled whether or not the write succeeded.
                RadButtonElementSave.IsEnabled = False
            End Try
        End Function

        ' Verify that there is data to save.
        Private Function CheckForData() As Boolean
            Dim mDataExists As Boolean
            ' Ensure the user enters some information before saving.
            If DataGridView1.Rows.Count < 1 Then
                Utilities.ShowInfoMessage("There are no items to save.")
                Return False
            End If

            ' Verify that the grid contains some data to save.
            For Each gridRow As DataGridViewRow In DataGridView1.Rows
                ' CStr(Nothing) gives an empty string, so cells that were never filled count as
                ' empty. One non-empty text cell is enough to allow saving.
                If CStr(gridRow.Cells(1).Value) <> String.Empty Then
                    mDataExists = True
                    Exit For
                End If
            Next

            If mDataExists = True Then
                Return True
            Else
                Utilities.ShowInfoMessage("There are no items to save.")
                Return False
            End If
        End Function

        ' Import a text file and populate a data grid with its information.
        Private Sub ImportTextFile()
            Dim mResponse As DialogResult
            Dim append As Boolean
            Dim mFilePath As String = String.Empty
            Dim mCollection As TCollection(Of Epigraph)

            ' If the user wants to save changes ...
            ' Prompt to append imported collection or close current collection.
            If DataGridView1.Rows.Count > 1 Then

                mResponse = Utilities.ShowQuestionMessageYesNoCancel(Me, "Close the current epigraph collection?" + ControlChars.CrLf +
                                                           ControlChars.CrLf + ControlChars.CrLf +
                                                           "(Select No to append imported collection to current collection.)")
                Select Case mResponse
                    Case Windows.Forms.DialogResult.Yes ' Do nothing, default action is to close
                    Case Windows.Forms.DialogResult.No : append = True
                    Case Windows.Forms.DialogResult.Cancel : Exit Sub
                End Select
            End If

            If append = False Then If OkToClose() = False Then Exit Sub

            Using mOpenFileDialog As New OpenFileDialog
                mOpenFileDialog.ValidateNames = True
                mOpenFileDialog.InitialDirectory = FileUtilities.AcquireImportFolderEpigraphs()
                mOpenFileDialog.Filter = "Text (*.txt)|*.txt"

                If mOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    mFilePath = mOpenFileDialog.FileName
                    If mFilePath Is Nothing Then Exit Sub
                Else
                    Exit Sub
                End If
            End Using
            ' The import folder is remembered as soon as a file is picked, even if the import then
            ' fails.
            My.Forms.FormWorkspace.AppSettings.MyDefaultFolders.ImportEpigraphs = Path.GetDirectoryName(mFilePath)

            Utilities.PauseForEvents(100)
            ' Import the collection and update the document information.
            mCollection = FileUtilities.ImportEpigraphs(mFilePath)

            ' A Nothing result leaves the grid and document state unchanged, with no message.
            If mCollection IsNot Nothing Then
                CollectionToGrid(mCollection, append)
                UpdateFileInfo("Imported")
                ' Imported text counts as unsaved, so the save button is enabled.
                m_documentChanged = True
                EnableSaveMenu(True)
                EnableGeneralMenu(True)
            End If

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Takes a snapshot of the grid. The first snapshot after a Clear becomes the current state
        ''' rather than an undo step, so the starting list itself cannot be undone.
        ''' </summary>
        Private Sub AddUndo()
            Me.GridToCollection()
            If Me.UndoRedo.CurrentData IsNot Nothing Then
                Me.UndoRedo.AddToStack(m_epigraphs)
            Else
                Me.UndoRedo.SetCurrent(m_epigraphs)
            End If
            Me.UpdateUndoButtons()
        End Sub

        Private Sub ResetUndoRedo()
            Me.UndoRedo.Clear()
            Me.AddUndo()
            Me.UpdateUndoButtons()
        End Sub

        Private Sub Undo()
            ' The selected row is captured before the grid is reloaded, then selected again
            ' afterwards, or the last row where the reloaded grid holds fewer.
            Dim rowIndex As Integer = Me.GetFirstSelectedGridRowIndex()

            m_epigraphs = Me.UndoRedo.UndoPull()
            ' False replaces the grid contents instead of appending the snapshot to them.
            Me.CollectionToGrid(m_epigraphs, False)

            Me.DataGridView1.Rows(Math.Min(rowIndex, Me.DataGridView1.Rows.Count - 1)).Selected = True

            Me.UpdateUndoButtons()
        End Sub

        Private Sub Redo()
            Dim rowIndex As Integer = Me.GetFirstSelectedGridRowIndex()

            m_epigraphs = Me.UndoRedo.RedoPull()
            Me.CollectionToGrid(m_epigraphs, False)

            Me.DataGridView1.Rows(Math.Min(rowIndex, Me.DataGridView1.Rows.Count - 1)).Selected = True

            Me.UpdateUndoButtons()
        End Sub

        ''' <summary>
        ''' Each button is enabled exactly when its stack holds at least one entry.
        ''' </summary>
        Private Sub UpdateUndoButtons()
            If Me.UndoRedo.RedoStack.Count = 0 Then Me.RadButtonElementRedo.IsEnabled = False Else Me.RadButtonElementRedo.IsEnabled = True
            If Me.UndoRedo.UndoStack.Count = 0 Then Me.RadButtonElementUndo.IsEnabled = False Else Me.RadButtonElementUndo.IsEnabled = True

        End Sub

#End Region

    End Class
End Namespace
