Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.ConsumerMath
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Data the program writes in one XML namespace and reads back in the same one: saved by the
''' program's own writer, read by its own reader.
''' </summary>
Public Class XmlNamespaceTests

    ''' <summary>
    ''' Adds an exercise set by its list name, then returns whatever the document reports as its
    ''' active data element; the cast throws if that element is not an ExerciseSet.
    ''' </summary>
    Private Shared Function AddSet(document As UDocumentView, listName As String) As ExerciseSet
        document.AddExerciseSetElement(listName, True, True)
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet)
    End Function

    Private Shared Function TempFile(extension As String) As String
        ' The GUID in "N" format is 32 hex digits with no hyphens, so each call gives a new name
        ' in the temp folder; only the path is made, not the file.
        Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    <Fact>
    Public Sub CurrencyEditorSavesTheShippedCollectionSoCountingMoneyReadsIt()
        ' Finds the shipped USD collection beside the assembly that holds FormWorkspace, turning
        ' its CodeBase URI into a local path.
        Dim shipped = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(FormWorkspace).Assembly.CodeBase).LocalPath), "Currency Collections", "currency collection USD.xml")
        Dim path = TempFile(".xml")
        Try
            Using editor As New FormCurrencyCollection With {.FilePath = path}
                editor.Show()
                ' OpenCollection is not public, so reflection with NonPublic and Instance reaches
                ' it; Invoke returns an Object, hence the CBool.
                Dim open = GetType(FormCurrencyCollection).GetMethod("OpenCollection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Assert.True(CBool(open.Invoke(editor, {shipped})))
                Assert.Equal(7, editor.MyCurrencyCollection.Count)
                ' Unticking the first row makes the saved file differ from the shipped one, while
                ' the count of 7 is still expected after reading it back.
                CType(editor.SuperGridControl1.PrimaryGrid.Rows(0), DevComponents.DotNetBar.SuperGrid.GridRow).Cells("ColumnActive").Value = False
                editor.RadButtonElementSave.PerformClick()
                editor.Close()
            End Using
            ' Pointing the setting at the saved file makes the new Counting Money set load it.
            Workspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = path
            Assert.Equal(7, NewSet(Of CountingMoney)("Counting Money").MyCurrencyCollection.Count)
        Finally
            ' Cleared in Finally so later tests do not point at the deleted file.
            Workspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = String.Empty
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub FractionsMultipleOperationsSavedOptionsAndPatternsFileComeBackInTheNextSet()
        Dim activity = NewSet(Of Fractions.MultipleOperations)("Fractions: Multiple Operations")
        Dim document = Workspace.ActiveDocument
        Dim path = TempFile(".xml")
        Try
            Using editor As New Fractions.PatternsEditor(activity.Patterns, String.Empty) With {.PatternsFilePath = path}
                editor.Show()
                CType(editor.SuperGridControl1.PrimaryGrid.Rows(0), DevComponents.DotNetBar.SuperGrid.GridRow).Cells("GridColumnActive").Value = False
                editor.RadButtonElementSave.PerformClick()
                editor.Close()
            End Using
            activity.PatternsFilePath = path
            activity.FractionProperties1.Denominators = "2|7"
            ' The next set made with the same list name must come back with the patterns file
            ' path, the unticked first pattern and the "2|7" denominators.
            Assert.True(document.SaveElementOptions(activity))
            Dim nextSet = DirectCast(AddSet(document, "Fractions: Multiple Operations"), Fractions.MultipleOperations)
            Assert.Equal(path, nextSet.PatternsFilePath)
            Assert.False(nextSet.Patterns(0).Active)
            Assert.Equal("2|7", nextSet.FractionProperties1.Denominators)
        Finally
            IO.File.Delete(path)
            ' Removes the options file stored under the element's lower-cased name, so these
            ' options do not carry into other tests.
            IO.File.Delete(FileUtilities.AcquireApplicationDataPath() & "\" & activity.ElementName.ToLower() & ".xml")
        End Try
    End Sub

    <Fact>
    Public Sub MetricMeasuresKeepTheirTickedUnits()
        ' Ticks the third unit of the first measure, which Reopen must keep.
        NewSet(Of MetricMeasure)("Metric Weights and Measures").Measures(0).Units(2).Checked = True
        Assert.True(Reopen(Of MetricMeasure)().Measures(0).Units(2).Checked)
    End Sub

End Class
