Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Follow-ups found by use: an answer bank added from the design elements shows the answers of the
''' activity above it; a worksheet whose reading fails does not keep its file locked.
''' </summary>
Public Class FollowUpTests

    <Fact>
    Public Sub AnAnswerBankShowsTheAnswersOfTheActivityAboveIt()
        Dim document = NewDocumentWithBasicAddition()
        Dim additionSet = DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet)
        Dim expected As New List(Of String)
        For Each exercise As Items.Exercise In additionSet.Items
            expected.Add(exercise.AcquireStringSolution())
        Next

        document.AddDesignElement("Answer Bank")

        Dim shown = ShownAnswers(document).Select(Function(answer) answer.FormattedValue).ToList()
        Assert.Equal(expected, shown)
    End Sub

    <Fact>
    Public Sub AWorksheetWhoseReadingFailsLeavesItsFileFree()
        Dim document = NewDocumentWithBasicAddition()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Assert.True(document.Save())
            Workspace.CloseActiveDocument()
            ' An element named for a program class that is no element makes the reading throw.
            Dim saved = IO.File.ReadAllText(path)
            IO.File.WriteAllText(path, saved.Replace("</Elements>", "<Properties.Common.PaddingProperties /></Elements>"), System.Text.Encoding.Unicode)

            Assert.ThrowsAny(Of InvalidCastException)(Sub() Workspace.OpenDocument(path, False))
            Workspace.ActiveDocument.DocumentIsChanged = False
            Workspace.CloseActiveDocument()

            Using again = IO.File.Open(path, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                Assert.True(again.CanWrite)
            End Using
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

End Class
