Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Activities as the main window adds them, saved and opened again as File > Save As, Close and
''' Open do: Missing Operators' hints, Expanded Notation's row heights and a spinner's questions.
''' </summary>
Public Class ReopenLayoutTests

    ''' <summary> Missing Operators keeps which operators it shows as hints. </summary>
    <Fact>
    Public Sub MissingOperatorsReopenWithTheSameOperatorsShown()
        Dim hidden = Function(activity As AdvancedOps.FindOperators) String.Join(",", activity.Expressions.Select(Function(e) String.Concat(e.ParseComponents.Select(Function(c) If(c.IsHiddenOperator, "h", "-")))))
        Dim before = hidden(NewSet(Of AdvancedOps.FindOperators)("Multiple Operations: Missing Operators"))
        Assert.Equal(before, hidden(Reopen(Of AdvancedOps.FindOperators)()))
    End Sub

    ''' <summary> Expanded Notation's rows line up after Open: every exercise takes the tallest one's height. </summary>
    <Fact>
    Public Sub ExpandedNotationReopensWithExercisesOfOneHeight()
        NewSet(Of ExpandedNotation)("Expanded Notation")
        Dim activity = Reopen(Of ExpandedNotation)()
        Assert.Single(activity.Items.Cast(Of Items.Item)().Select(Function(i) i.Height).Distinct())
    End Sub

    ''' <summary> A spinner's last question and its answer stay inside its exercise, so the next spinner's do not run into them. </summary>
    <Fact>
    Public Sub ASpinnersQuestionsStayInsideItsExercise()
        Dim labels = GetType(Probability.SpinnerExercise).GetField("m_answerLabels", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each exercise As Probability.SpinnerExercise In NewSet(Of Probability.Spinners)("Probability Spinner").Items
            Dim answer = DirectCast(labels.GetValue(exercise), Components.XLabelCollection)("answer3")
            Assert.True(answer.Left + answer.Width <= exercise.Left + exercise.Width, $"{answer.Left}+{answer.Width} past {exercise.Left}+{exercise.Width}")
        Next
    End Sub

End Class
