Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.GraphPaper

''' <summary>
''' Issue 24, items 5 to 7: Angles' Measure task and the table drills' operands after Save As, Close
''' and Open, and where XY Graphs draws its axis numbers.
''' </summary>
Public Class ActivityOptionsFollowUpTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub AnglesMeasureTaskEditsToTheMeasureAfterReopening()
        Dim angles = NewSet(Of Angles)("Angles")
        angles.Task = AnglesTaskEnumeration.Measure
        angles.ExerciseSetUpdate()
        Dim reopened = Reopen(Of Angles)()
        Answer("AnglesEditor", Sub(f)
                                   DirectCast(f, AnglesEditor).TextBox1.Text = "100"
                                   f.DialogResult = DialogResult.OK
                               End Sub)
        Assert.True(reopened.EditItem(reopened.Items(0)))
        Assert.Equal("100" & Chr(186), reopened.ValueSets(0).Solution)
    End Sub

End Class
