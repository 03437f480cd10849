Imports ZallaLor.MathResourceStudio7

''' <summary>
''' The epigraph editor's grid: Spelling over rows typed into it, and the number of a row typed into
''' its new row.
''' </summary>
Public Class EpigraphEditorTests
    Inherits DialogAnsweringTests

    ''' <summary>Types the text into the grid's new row and commits it.</summary>
    Private Shared Sub TypeIntoNewRow(ByVal grid As DataGridView, ByVal text As String)
        grid.CurrentCell = grid.Rows(grid.NewRowIndex).Cells(1)
        grid.BeginEdit(True)
        DirectCast(grid.EditingControl, TextBoxBase).SelectedText = text
        grid.NotifyCurrentCellDirty(True)
        grid.EndEdit()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub SpellingKeepsTheChangeMadeInEachOfThreeTypedRows()
        Dim texts As List(Of String) = Nothing
        ' As the main window's first showing loads it.
        SpellingUtilities.LoadSpellCheckDictionary()
        ' "Spelling check is complete." and "save the changes?" No.
        Answer("MessageBoxForm", DialogResult.No, True)
        EditNewEpigraph(Sub(editor)
                            Dim grid = editor.DataGridView1
                            editor.RadButtonElementNew.PerformClick()
                            TypeIntoNewRow(grid, "A perfectt day.")
                            TypeIntoNewRow(grid, "A good freind.")
                            TypeIntoNewRow(grid, "See you tommorow.")
                            grid.CurrentCell = grid.Rows(0).Cells(1)
                            ' Each word is changed to its first suggestion.
                            Answer("CustomGuiView", Sub(d) AllControls(d).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Change").PerformClick(), True)
                            editor.RadButtonElementSpelling.PerformClick()
                            Application.DoEvents()
                            texts = grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToList()
                        End Sub)
        Assert.Equal({"A perfect day.", "A good friend.", "See you tomorrow."}, texts)
    End Sub

    <Fact>
    Public Sub ARowTypedIntoTheNewRowIsNumberedAtOnce_AndOneUndoTakesItBack()
        Dim numbers As List(Of Object) = Nothing
        Dim rowsAfterUndo As Integer
        ' "save the changes?" No.
        Answer("MessageBoxForm", DialogResult.No, True)
        EditNewEpigraph(Sub(editor)
                            Dim grid = editor.DataGridView1
                            ' The six default epigraphs, numbered 1 to 6.
                            TypeIntoNewRow(grid, "Well begun is half done.")
                            TypeIntoNewRow(grid, "Practice makes perfect.")
                            numbers = grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(0).Value).ToList()
                            grid.CurrentCell = grid.Rows(0).Cells(1)
                            editor.RadButtonElementUndo.PerformClick()
                            rowsAfterUndo = grid.Rows.Count - 1
                        End Sub)
        Assert.Equal(New Object() {1, 2, 3, 4, 5, 6, 7, 8}, numbers.ToArray())
        Assert.Equal(7, rowsAfterUndo)
    End Sub

    <Fact>
    Public Sub UndoAndRedoSelectARowTheReloadedGridHolds()
        Dim rows As New List(Of Integer)
        ' "delete the selected rows?" Yes, then "save the changes?" No.
        Answer("MessageBoxForm", DialogResult.Yes, False)
        EditNewEpigraph(Sub(editor)
                            Dim grid = editor.DataGridView1
                            ' As Enter leaves it: the row typed, the new row below it current.
                            TypeIntoNewRow(grid, "Well begun is half done.")
                            grid.CurrentCell = grid.Rows(grid.NewRowIndex).Cells(1)
                            editor.RadButtonElementUndo.PerformClick()
                            rows.Add(grid.Rows.Count - 1)
                            editor.RadButtonElementRedo.PerformClick()
                            rows.Add(grid.Rows.Count - 1)
                            grid.CurrentCell = grid.Rows(grid.NewRowIndex - 1).Cells(1)
                            grid.Rows(grid.NewRowIndex - 1).Selected = True
                            editor.RadButtonElementDeleteRow.PerformClick()
                            Answer("MessageBoxForm", DialogResult.No, True)
                            rows.Add(grid.Rows.Count - 1)
                            editor.RadButtonElementUndo.PerformClick()
                            rows.Add(grid.Rows.Count - 1)
                            editor.RadButtonElementRedo.PerformClick()
                            rows.Add(grid.Rows.Count - 1)
                        End Sub)
        Assert.Equal({6, 7, 6, 7, 6}, rows)
    End Sub

End Class
