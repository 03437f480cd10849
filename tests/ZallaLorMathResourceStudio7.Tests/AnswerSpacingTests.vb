Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Labels measured as wide as GDI+ measures them, padding included: an answer block's numbers
''' stand apart from their answers, and Percent and Decimals' "%" stands beside its number.
''' </summary>
Public Class AnswerSpacingTests

    <Fact>
    Public Sub AnAnswerBlockLeavesRoomBetweenEachNumberAndItsAnswer()
        Dim document = NewDocumentWithBasicAddition()
        document.AddDesignElement("Answer Bank")

        Dim answers = ShownAnswers(document)
        ' NotEmpty keeps the loop below from passing with nothing to check.
        Assert.NotEmpty(answers)
        For Each answer In answers
            ' The answer must start at least 2 pixels past the number's measured right edge; the
            ' failure message shows the pair's texts.
            Assert.True(answer.ValueLabel.Left >= answer.NumberLabel.Left + answer.NumberLabel.ExactWidth() + 2, answer.NumberLabel.Text & answer.ValueLabel.Text)
        Next
    End Sub

    <Fact>
    Public Sub ThePercentSignStandsBesideItsNumber()
        Dim activity = NewSet(Of PercentDecimals)("Percent and Decimals")
        Const hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        For Each exercise As PercentDecimalsExercise In activity.Items
            ' The percent label is taken by its key from the exercise's private label collection.
            Dim percent = DirectCast(GetType(PercentDecimalsExercise).GetField("m_labels", hidden).GetValue(exercise), XLabelCollection)("percent")
            Dim fraction = DirectCast(GetType(PercentDecimalsExercise).GetField("m_fractionDisplay", hidden).GetValue(exercise), XFractionLabel)
            ' The text ends at the whole number's right edge or, when the numerator shows anything
            ' other than "#", at the further of the numerator's and denominator's right edges; the
            ' percent label may start there but not before.
            Dim textEnd As Integer = fraction.CardinalNumber.Left + fraction.CardinalNumber.ExactWidth()
            If fraction.Numerator.Text <> "#" Then textEnd = Math.Max(fraction.Numerator.Left + fraction.Numerator.ExactWidth(), fraction.Denominator.Left + fraction.Denominator.ExactWidth())
            Assert.True(percent.Left >= textEnd, fraction.CardinalNumber.Text & " " & fraction.Numerator.Text & "/" & fraction.Denominator.Text)
        Next
    End Sub

End Class
