Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Patterns ticked and unticked in an activity's patterns editor: OK applies them to the next
''' generation, and the worksheet keeps them when it is saved and opened again.
''' </summary>
Public Class PatternTickTests
    Implements IDisposable

    Private ReadOnly m_timers As New List(Of Timer)

    ''' <summary>When a form of that type shows, acts on it (on each one that shows).</summary>
    Private Sub Answer(ByVal typeName As String, ByVal action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 150}
        m_timers.Add(timer)
        AddHandler timer.Tick, Sub()
                                   Dim shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                                   If shown Is Nothing OrElse shown.Tag Is timer Then Return
                                   shown.Tag = timer
                                   action(shown)
                               End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each timer In m_timers
            timer.Dispose()
        Next
    End Sub

    Private Shared Function ActiveValues(ByVal patterns As IEnumerable) As String()
        Return patterns.Cast(Of Object).Where(Function(p) CBool(p.Active)).Select(Function(p) CStr(p.Value)).ToArray()
    End Function

    <Fact>
    Public Sub FractionsPatternsUntickedInTheEditorAreLeftOutOfTheNextGeneration()
        Dim activity = NewSet(Of Fractions.MultipleOperations)("Fractions: Multiple Operations")
        Dim first = CStr(activity.Patterns(0).Value)
        Answer("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.No) ' not saved to a file
        Answer("PatternsEditor", Sub(f)
                                     Dim grid = DirectCast(f.Controls.Find("SuperGridControl1", True)(0), DevComponents.DotNetBar.SuperGrid.SuperGridControl)
                                     For Each row As DevComponents.DotNetBar.SuperGrid.GridRow In grid.PrimaryGrid.Rows
                                         row.Cells("GridColumnActive").Value = row.Index = 0
                                     Next
                                     f.DialogResult = DialogResult.OK
                                 End Sub)
        Assert.True(activity.EditElement1())
        Assert.Equal({first}, ActiveValues(activity.Patterns))
        Assert.All(activity.Items.Cast(Of Fractions.MultipleOperationsExercise), Sub(e) Assert.Equal(first, e.Expression.Pattern))
    End Sub

    <Fact>
    Public Sub TheTickedPatternsAreKeptWhenTheWorksheetIsSavedAndOpenedAgain()
        For Each listName In {"Equations: Defined Variable", "Equations: Single Variable (One Side)", "Fractions: Multiple Operations"}
            Dim activity As Object = NewSet(Of ExerciseSet)(listName)
            Dim patterns As IEnumerable = activity.Patterns
            For Each p In patterns
                p.Active = False
            Next
            patterns(1).Active = True
            Dim ticked = ActiveValues(patterns)
            Dim reopened As Object = Reopen(Of ExerciseSet)()
            Assert.Equal(ticked, ActiveValues(reopened.Patterns))
        Next
    End Sub

End Class
