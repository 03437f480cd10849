Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' The worksheet as the main window holds it: a document in a tab, Basic Addition added and
''' generated, saved and opened, deleted and undone.
''' </summary>
Public Class DocumentTests

    ''' <summary>
    ''' The active element of the active section, cast to BasicAddition; DirectCast throws if the
    ''' active element is of another type.
    ''' </summary>
    Private Shared Function ActiveSet(document As UDocumentView) As BasicAddition
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), BasicAddition)
    End Function

    ''' <summary>
    ''' Each exercise becomes text such as "3+4=7" from its two addends and its solution, in the
    ''' set's order, so two sets compare with one Assert.Equal on the lists.
    ''' </summary>
    Private Shared Function Exercises(additionSet As BasicAddition) As List(Of String)
        Dim values As New List(Of String)
        For Each exercise As BasicAdditionExercise In additionSet.Items
            values.Add(exercise.NumberGroup.Numbers(0).DecimalValue & "+" & exercise.NumberGroup.Numbers(1).DecimalValue & "=" & exercise.NumberGroup.Solution.DecimalValue)
        Next
        Return values
    End Function

    <Fact>
    Public Sub GeneratedAnswersAreTheSumsOfTheAddends()
        Dim document = NewDocumentWithBasicAddition()
        document.GenerateSet()

        Dim additionSet = ActiveSet(document)
        ' Generation must create exactly NumberOfExercises items.
        Assert.Equal(additionSet.NumberOfExercises, additionSet.Items.Count)
        For Each exercise As BasicAdditionExercise In additionSet.Items
            Dim numbers = exercise.NumberGroup.Numbers
            ' Each solution is checked against its own addends, and its text must also be among
            ' the answers of the set's answer bank.
            Assert.Equal(numbers(0).DecimalValue + numbers(1).DecimalValue, exercise.NumberGroup.Solution.DecimalValue)
            Assert.Contains(exercise.AcquireStringSolution(), additionSet.AnswerBank.Answers)
        Next
        ' GenerateSet also lays out the pages; the first page must hold at least one section
        ' segment.
        Assert.NotEmpty(document.DocumentPages.Pages)
        Assert.NotEmpty(document.DocumentPages.Pages(0).SectionSegments)
    End Sub

    <Fact>
    Public Sub SavedDocumentOpensWithTheSameExercises()
        Dim document = NewDocumentWithBasicAddition()
        ' A unique .mrd file in the temp folder; the Finally block deletes it whether or not the
        ' asserts pass.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Assert.True(document.Save())
            ' The exercises are read after the save, so they are the ones written to the file.
            Dim saved = Exercises(ActiveSet(document))
            ' The document is closed before the file is opened, so the opened view is loaded from
            ' the file and is not the view just saved.
            Workspace.CloseActiveDocument()

            Workspace.OpenDocument(path, False)
            Dim opened = Workspace.ActiveDocument
            Assert.Equal(path, opened.FilePath)
            ' The same texts in the same order mean the file brought back the exercises as saved.
            Assert.Equal(saved, Exercises(ActiveSet(opened)))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub UndoAfterDeleteBringsTheElementBack()
        Dim document = NewDocumentWithBasicAddition()
        Dim before = Exercises(ActiveSet(document))

        ' DeleteObject removes the active element; the Basic Addition set is the only element, so
        ' the section is left with none.
        document.DeleteObject()
        Assert.Empty(document.AcquireActiveDataSection().DataElements)

        ' Undo must restore the same exercises as before the delete, in the same order.
        document.Undo()
        Assert.Equal(before, Exercises(ActiveSet(document)))
    End Sub

    ''' <summary>
    ''' The row of the document's option grid with that label, searched through every category.
    ''' </summary>
    Private Shared Function FindGridProperty(rows As VisualHint.SmartPropertyGrid.PropertyEnumerator, label As String) As VisualHint.SmartPropertyGrid.Property
        ' Depth-first search: each sibling at this level is compared by display name, then its
        ' children are searched before the next sibling; the first match wins, and Nothing is
        ' returned when the level runs out.
        Dim row = rows.GetSiblingEnumerator()
        While row.Property IsNot Nothing
            If row.Property.DisplayName = label Then Return row.Property
            Dim found = FindGridProperty(row.Children, label)
            If found IsNot Nothing Then Return found
            row.MoveNext()
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Commits a value as the grid's own editors do when the user accepts an edit.
    ''' </summary>
    Private Shared Function EditInGrid(document As UDocumentView, label As String, value As Object) As Boolean
        Dim grid = document.MyPropertyGrid1
        Dim row = FindGridProperty(grid.FirstProperty, label)
        Assert.NotNull(row)
        ' CommitValue is a non-public instance method of the grid, reached through reflection;
        ' CBool turns its result into whether the grid took the value. Invoke throws if GetMethod
        ' found no such method.
        Dim commit = GetType(VisualHint.SmartPropertyGrid.PropertyGrid).GetMethod("CommitValue", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return CBool(commit.Invoke(grid, {row, value}))
    End Function

    <Fact>
    Public Sub AnOptionEditedInTheGridRegeneratesTheSet_AndAValueOutOfRangeIsRefused()
        Dim document = NewDocumentWithBasicAddition()
        ' A value committed through the grid regenerates the set at once, so seven items exist
        ' without calling GenerateSet.
        Assert.True(EditInGrid(document, "Number of Exercises", 7))
        Assert.Equal(7, ActiveSet(document).Items.Count)

        ' A value of 100000 is out of the option's range: the commit returns False and the set
        ' keeps its earlier value of 7.
        Assert.False(EditInGrid(document, "Number of Exercises", 100000))
        Assert.Equal(7, ActiveSet(document).NumberOfExercises)
    End Sub

    <Fact>
    Public Sub ManyExercisesRunOntoMorePages()
        Dim document = NewDocumentWithBasicAddition()
        ' Two hundred exercises at one per row cannot fit on one page.
        ActiveSet(document).NumberOfExercises = 200
        ActiveSet(document).ExercisesPerRow = 1
        document.GenerateSet()
        Assert.True(document.DocumentPages.Pages.Count > 1)
        For Each page As Page In document.DocumentPages.Pages
            For Each segment As PageSectionSegment In page.SectionSegments
                ' Every segment must end at or above the bottom of its page's inside area, which
                ' is InsideTop plus InsideHeight.
                Assert.True(segment.Top + segment.Height <= page.InsideTop + page.InsideHeight)
            Next
        Next
    End Sub

End Class
