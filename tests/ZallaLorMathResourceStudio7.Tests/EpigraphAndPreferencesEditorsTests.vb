Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' The epigraph editor's default-set question, Preferences' Cancel, and the thesaurus in a cell of
''' the epigraph grid being edited.
''' </summary>
Public Class EpigraphAndPreferencesEditorsTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub OpeningAFileThatIsNotAnEpigraphCollectionAsksOnce_AndNoKeepsTheCollectionAndTitle()
        ' A temporary file whose text is not an epigraph collection, so opening it must fail and
        ' fall back.
        Dim notEpigraphs = IO.Path.GetTempFileName()
        IO.File.WriteAllText(notEpigraphs, "not an epigraphs file")
        ' Counts only the two-button question (No without Cancel). The test expects it to be asked
        ' exactly once.
        Dim questions As Integer
        Dim title As String = Nothing
        Dim rows As Integer
        EditNewEpigraph(Sub(editor)
                            ' "Close the current collection?" Yes; "load a default set?" No.
                            Answer("MessageBoxForm", Sub(m)
                                                         Dim buttons = AllControls(m).OfType(Of Button).Select(Function(b) b.Text.Replace("&", "")).ToList()
                                                         If buttons.Contains("No") AndAlso Not buttons.Contains("Cancel") Then questions += 1
                                                         ' The three-button box, the one with Cancel, is the
                                                         ' close question and gets Yes. Every two-button box
                                                         ' gets No.
                                                         m.DialogResult = If(buttons.Contains("Cancel"), DialogResult.Yes, DialogResult.No)
                                                     End Sub, True)
                            Answer("DialogForm", Sub(d)
                                                     Dim all = AllControls(d).ToList()
                                                     ' The file name box is a ComboBox of exactly that
                                                     ' type whose text holds no "(*." filter pattern.
                                                     ' That excludes the file-type filter box and any
                                                     ' derived combo box.
                                                     all.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("(*.")).Text = notEpigraphs
                                                     Dim open = all.OfType(Of Button).First(Function(b) b.Text = "Open")
                                                     ' BeginInvoke queues the Open click, so it runs
                                                     ' after this handler returns, inside the file
                                                     ' dialog's own message loop.
                                                     d.BeginInvoke(New MethodInvoker(AddressOf open.PerformClick))
                                                 End Sub)
                            editor.RadButtonElementOpen.PerformClick()
                            ' Title and row count are read inside the callback, while the editor
                            ' is still open.
                            title = editor.Text
                            rows = editor.DataGridView1.Rows.Count
                        End Sub)
        IO.File.Delete(notEpigraphs)
        Assert.Equal(1, questions)
        ' Answering No to the default-set question must still leave the editor titled with the
        ' default collection.
        Assert.Equal("Epigraphs:  Default", title)
        ' Seven rows: the six default epigraphs plus the grid's new row, since Rows.Count includes
        ' it.
        Assert.Equal(7, rows)
    End Sub

    <Fact>
    Public Sub AFileAppendedToTheCurrentCollectionLeavesItChangedUnderItsOwnName()
        ' A fresh file name from a GUID in "N" format (32 hex digits, no hyphens) with the .vqr
        ' extension, so no earlier file is reused.
        Dim saved = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vqr")
        Dim title As String = Nothing
        Dim saveEnabled As Boolean
        Dim rows As Integer
        ' The save and open dialogs both need the same steps: type the path into the name box,
        ' then click the named button after the handler returns.
        Dim inFileDialog = Sub(d As Form, button As String)
                               Dim all = AllControls(d).ToList()
                               all.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("(*.")).Text = saved
                               Dim click = all.OfType(Of Button).First(Function(b) b.Text = button)
                               d.BeginInvoke(New MethodInvoker(AddressOf click.PerformClick))
                           End Sub
        ' "Close the current collection?" No, to append; "save the changes?" No.
        Answer("MessageBoxForm", DialogResult.No, True)
        EditNewEpigraph(Sub(editor)
                            ' The answer is registered before the click, because Save As blocks in
                            ' its dialog until that answer runs.
                            Answer("DialogForm", Sub(d) inFileDialog(d, "Save"))
                            editor.RadButtonElementSaveAs.PerformClick()
                            ' Save As has written the current collection to the file. New then
                            ' starts an empty collection to append it to.
                            editor.RadButtonElementNew.PerformClick()
                            editor.DataGridView1.CurrentCell = editor.DataGridView1.Rows(editor.DataGridView1.NewRowIndex).Cells(1)
                            editor.DataGridView1.BeginEdit(True)
                            ' Setting SelectedText inserts at the caret, as typing into the new
                            ' row would.
                            DirectCast(editor.DataGridView1.EditingControl, TextBoxBase).SelectedText = "Well begun is half done."
                            editor.DataGridView1.EndEdit()
                            Answer("DialogForm", Sub(d) inFileDialog(d, "Open"))
                            editor.RadButtonElementOpen.PerformClick()
                            title = editor.Text
                            saveEnabled = editor.RadButtonElementSave.IsEnabled
                            ' Minus one leaves out the new row. The result is 1 typed row plus the
                            ' 6 rows appended from the saved file, which gives the 7 asserted
                            ' below.
                            rows = editor.DataGridView1.Rows.Count - 1
                        End Sub)
        IO.File.Delete(saved)
        Assert.Equal(7, rows)
        ' Appending keeps the collection's own name, and the appended rows leave it changed, so
        ' Save stays enabled.
        Assert.Equal("Epigraphs:  New", title)
        Assert.True(saveEnabled)
    End Sub

    <Fact>
    Public Sub PreferencesCancelGivesBackTheValuesTheDialogOpenedWith()
        ' The values are kept before the dialog opens, so Cancel can be checked against them
        ' afterwards.
        Dim settings = Workspace.AppSettings
        Dim alert = settings.AlertOnlyIfUpdateAvailable
        Dim format = settings.MultiplicationOfFormat
        Dim typed As String = Nothing
        Answer("FormPreferences",
               Sub(f)
                   Dim grid = DirectCast(f, FormPreferences).PropertyGridSettings
                   ' Walks up from the selected row to the root item, so every category can be
                   ' reached.
                   Dim root = grid.SelectedGridItem
                   While root.Parent IsNot Nothing
                       root = root.Parent
                   End While
                   ' Rows sit two levels below the root, under their categories, so one SelectMany
                   ' flattens them into a single list.
                   Dim rows = root.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem)).ToList()
                   ' As Mono's grid sets a row: a double click on a True/False row, a typed value.
                   Dim alertRow = rows.First(Function(r) r.PropertyDescriptor.Name = "AlertOnlyIfUpdateAvailable")
                   ' ToggleValue and SetValue are looked up as public instance methods on the
                   ' row's runtime type.
                   alertRow.GetType().GetMethod("ToggleValue").Invoke(alertRow, Nothing)
                   Dim formatRow = rows.First(Function(r) r.PropertyDescriptor.Name = "MultiplicationOfFormat")
                   formatRow.GetType().GetMethod("SetValue").Invoke(formatRow, {"times", Nothing})
                   ' Read before Cancel. "times" here shows the grid writes straight into the
                   ' settings object, so Cancel must restore the values.
                   typed = settings.MultiplicationOfFormat
                   f.DialogResult = DialogResult.Cancel
               End Sub)
        ' Opened modally, the Answer handler runs while the dialog is showing, and this call
        ' returns after Cancel.
        Workspace.ShowPreferences(False)
        Assert.Equal("times", typed)
        Assert.Equal(alert, settings.AlertOnlyIfUpdateAvailable)
        Assert.Equal(format, settings.MultiplicationOfFormat)
    End Sub

    <Fact>
    Public Sub ThesaurusReplacesTheWordAtTheCaretOfACellBeingEdited_WhoseRightClickIsTheSpellingMenu()
        Dim edited As String = Nothing
        Dim menu As ContextMenuStrip = Nothing, spellingMenu As ContextMenuStrip = Nothing
        EditNewEpigraph(Sub(editor)
                            Dim grid = editor.DataGridView1
                            ' Column 1 of the first row holds an epigraph's text.
                            grid.CurrentCell = grid.Rows(0).Cells(1)
                            ' Edited a second time.
                            grid.BeginEdit(True)
                            grid.EndEdit()
                            grid.BeginEdit(True)
                            Dim box = DirectCast(grid.EditingControl, TextBox)
                            box.Text = "A big dog barks."
                            ' Index 3 puts the caret between "b" and "i" in "A big dog barks.", so
                            ' the word at the caret is "big".
                            box.Select(3, 0)
                            ' Replace with the first synonym, "large"; "save the changes?" No.
                            Answer("ThesaurusDialogForm", DialogResult.OK)
                            Answer("MessageBoxForm", DialogResult.No)
                            editor.RadButtonElementThesaurus.PerformClick()
                            edited = box.Text
                            ' A right click shows Mono's own menu of a text box (its context_menu) before the strip.
                            Dim monoMenu = GetType(Control).GetField("context_menu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                            ' The strip counts only when the box has no menu of its own. Otherwise
                            ' menu stays Nothing and Assert.Same fails.
                            menu = If(monoMenu Is Nothing, box.ContextMenuStrip, Nothing)
                            spellingMenu = editor.ContextMenuStrip1
                        End Sub)
        Assert.Equal("A large dog barks.", edited)
        Assert.Same(spellingMenu, menu)
    End Sub

End Class
