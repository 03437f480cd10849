Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Patterns ticked and unticked in an activity's patterns editor: OK applies them to the next
''' generation, and the worksheet keeps them when it is saved and opened again.
''' </summary>
Public Class PatternTickTests
    Inherits DialogAnsweringTests

    Private Shared Function ActiveValues(ByVal patterns As IEnumerable) As String()
        ' Active and Value are read late-bound. The result lists the values of the ticked patterns
        ' in their original order.
        Return patterns.Cast(Of Object).Where(Function(p) CBool(p.Active)).Select(Function(p) CStr(p.Value)).ToArray()
    End Function

    <Fact>
    Public Sub FractionsPatternsUntickedInTheEditorAreLeftOutOfTheNextGeneration()
        Dim activity = NewSet(Of Fractions.MultipleOperations)("Fractions: Multiple Operations")
        Dim first = CStr(activity.Patterns(0).Value)
        Answer("MessageBoxForm", DialogResult.No, True) ' not saved to a file
        Answer("PatternsEditor", Sub(f)
                                     Dim grid = DirectCast(f.Controls.Find("SuperGridControl1", True)(0), DevComponents.DotNetBar.SuperGrid.SuperGridControl)
                                     For Each row As DevComponents.DotNetBar.SuperGrid.GridRow In grid.PrimaryGrid.Rows
                                         ' Only the row at index 0 stays ticked, and every other
                                         ' row is unticked before OK is set.
                                         row.Cells("GridColumnActive").Value = row.Index = 0
                                     Next
                                     f.DialogResult = DialogResult.OK
                                 End Sub)
        ' Once the editor closes with OK, only the first pattern remains active, and each
        ' regenerated exercise must use that pattern.
        Assert.True(activity.EditElement1())
        Assert.Equal({first}, ActiveValues(activity.Patterns))
        Assert.All(activity.Items.Cast(Of Fractions.MultipleOperationsExercise), Sub(e) Assert.Equal(first, e.Expression.Pattern))
    End Sub

    <Fact>
    Public Sub TheTickedPatternsAreKeptWhenTheWorksheetIsSavedAndOpenedAgain()
        ' Each activity has all its patterns unticked, then only the one at index 1 ticked again.
        For Each listName In {"Equations: Defined Variable", "Equations: Single Variable (One Side)", "Fractions: Multiple Operations"}
            Dim activity As Object = NewSet(Of ExerciseSet)(listName)
            Dim patterns As IEnumerable = activity.Patterns
            For Each p In patterns
                p.Active = False
            Next
            patterns(1).Active = True
            Dim ticked = ActiveValues(patterns)
            Dim reopened As Object = Reopen(Of ExerciseSet)()
            ' The reopened set must tick exactly the same values in the same order.
            Assert.Equal(ticked, ActiveValues(reopened.Patterns))
        Next
    End Sub

End Class
