Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations

''' <summary>
''' Insert > Save Design Group's dialog after an empty name and on a write that fails, Insert >
''' Cumulative Answer Block while an empty answer block section is active, and the width of the
''' active set's column.
''' </summary>
Public Class DocumentViewTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub SaveDesignGroupDisposesItsDialog_AfterTheEmptyNameWarningAndCancel()
        ' Only a document with an active set is needed; the menu item works on the active
        ' document.
        NewDocumentWithBasicAddition()
        Dim dialog As Form = Nothing
        Dim warned As Boolean
        ' The empty-name warning is answered OK, and the flag records that it was shown.
        Answer("MessageBoxForm", Sub(m)
                                     warned = True
                                     m.DialogResult = DialogResult.OK
                                 End Sub)
        ' The name box is left empty: pressing accept brings up the empty-name warning, then
        ' Cancel closes the dialog. The dialog is kept to check it afterwards.
        Answer("FormAddDesignObject", Sub(f)
                                          dialog = f
                                          f.AcceptButton.PerformClick()
                                          f.DialogResult = DialogResult.Cancel
                                      End Sub)
        ' The click runs the same path as the Insert menu.
        Workspace.MenuItemSaveDesignGroup.PerformClick()

        Assert.True(warned)
        ' The dialog must be disposed once the command is done, even after the warning and Cancel.
        Assert.True(dialog.IsDisposed)
    End Sub

    <Fact>
    Public Sub SaveDesignGroupReturnsFalse_WhenTheFileTakesNoData()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        document.AddSection(SectionTypeEnumeration.OneColumn)
        document.AddDesignElement("Title")
        Dim name = Guid.NewGuid().ToString("N")
        ' The backslashes of the built path become the platform's separator, so the path also
        ' works where that separator is a slash.
        Dim path = (FileUtilities.AcquireZallaLornologiesDocumentsFolder() & "\Design Objects\" & name & ".dsg").Replace("\"c, IO.Path.DirectorySeparatorChar)
        ' The Design Objects folder may not exist yet; CreateDirectory does nothing when it does.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        ' As a full disk: the design group's file is the device that refuses every write.
        Using ln = Process.Start(New ProcessStartInfo("ln", "-s /dev/full """ & path & """") With {.UseShellExecute = False})
            ln.WaitForExit()
        End Using
        Answer("FormAddDesignObject", Sub(f)
                                          DirectCast(f, FormAddDesignObject).TextBoxName.Text = name
                                          f.DialogResult = DialogResult.OK
                                      End Sub)
        Try
            ' The failed write must come back as False from SaveDesignGroup.
            Assert.False(document.SaveDesignGroup())
        Finally
            ' Deleting the link removes only the link, not /dev/full.
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ACumulativeAnswerBlockInAnEmptyAnswerBlockSectionListsTheAnswersOfTheSetsBefore()
        Dim document = NewDocumentWithBasicAddition()
        ' A second Basic Addition set in the same section, so the block must list the answers of
        ' both sets.
        document.AddExerciseSetElement("Basic Addition", True, True)
        Dim expected As New List(Of String)
        ' The expected answers are gathered set by set and exercise by exercise while the exercise
        ' section is still active, before the answer block section is added.
        For Each activity As ExerciseSet In document.AcquireActiveDataSection().DataElements
            For Each exercise As Items.Exercise In activity.Items
                expected.Add(exercise.AcquireStringSolution())
            Next
        Next
        ' The new, empty answer block section becomes the active one, and the menu item inserts
        ' the cumulative block into it.
        document.AddSection(SectionTypeEnumeration.AnswerBlock)

        Workspace.MenuItemAnswerBlock.PerformClick()

        Dim shown = ShownAnswers(document).Select(Function(answer) answer.FormattedValue).ToList()
        ' The two sets together hold 40 exercises, so the block must show 40 answers.
        Assert.Equal(40, expected.Count)
        ' The block lists the answers in the order of the sets and their exercises.
        Assert.Equal(expected, shown)
    End Sub

    <Fact>
    Public Sub TheActiveColumnWidthIsTheWidthOfTheColumnTheActiveSetStandsIn()
        Dim document = NewDocumentWithBasicAddition()
        document.AddSection(SectionTypeEnumeration.TwoColumn)
        Dim section = document.AcquireActiveDataSection()
        ' A column width of 30 makes the two columns of the section unequal, so the asserts can
        ' tell which column was measured.
        section.ColumnWidth = 30
        ' Column index 1 is the second column; the set added next stands in it.
        section.ActiveSegmentColumnIndex = 1
        document.AddExerciseSetElement("Basic Addition", True, True)

        ' The section's segment is found through the page layout by its section index; the first
        ' match is the first one in page order.
        Dim shownColumns = document.DocumentPages.Pages.Cast(Of Page).SelectMany(Function(page) page.SectionSegments.Cast(Of PageSectionSegment)).First(Function(segment) segment.SectionIndex = section.Index).Columns
        Assert.NotEqual(shownColumns(0).Width, shownColumns(1).Width)
        ' The active column width must be the second column's, the one the set stands in.
        Assert.Equal(shownColumns(1).Width, document.AcquireActiveColumnWidth())
    End Sub

End Class
