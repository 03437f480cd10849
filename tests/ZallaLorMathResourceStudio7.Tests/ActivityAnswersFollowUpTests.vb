Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Activities whose answers were wrong by use: factors and multiples out of their range, a rod
''' remainder rounded, an edited equivalent fraction made 0, fraction word problems that ask
''' something else than their key, and rectangle keys whose label runs into its value.
''' </summary>
Public Class ActivityAnswersFollowUpTests
    Inherits DialogAnsweringTests

    <Theory>
    <InlineData("Greatest Common Factor")>
    <InlineData("Lowest Common Multiple")>
    Public Sub FactorAndMultipleNumbersLieInTheirRange(listName As String)
        Dim activity As Object = NewSet(Of ExerciseSet)(listName)
        activity.RangeLow = 10
        activity.RangeHigh = 40
        Workspace.ActiveDocument.GenerateSet()
        For Each exercise As Items.Exercise In activity.Items
            Dim valueSet As Object = exercise.GetType().GetField("m_valueSet", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(exercise)
            Assert.InRange(CInt(valueSet.Value1), 10, 40)
            Assert.InRange(CInt(valueSet.Value2), 10, 40)
        Next
    End Sub

    <Fact>
    Public Sub EighteenFeetAreOneRodAndOneAndAHalfFeet()
        Dim activity = NewSet(Of USMeasure)("US Weights and Measures")
        Dim valueSet As USMeasureValueSet = activity.ValueSets(0)
        valueSet.OriginalUnit = New MeasuresUnit With {.Category = "Linear", .Abbreviation = "ft", .Value = 18}
        valueSet.ConvertedUnit = New MeasuresUnit With {.Category = "Linear", .Abbreviation = "rd"}
        Dim reopened = Reopen(Of USMeasure)()
        Assert.Equal("1 rd 1.5 ft", DirectCast(reopened.Items(0), Items.Exercise).AcquireStringSolution())
    End Sub

    <Fact>
    Public Sub AnEquivalentFractionEditedToTwoThirdsKeepsIt()
        Dim activity = NewSet(Of Fractions.EquivalentFractions)("Equivalent Fractions")
        Dim exercise = DirectCast(activity.Items(0), Fractions.EquivalentFractionsExercise)
        Answer("EquivalentFractionsEditor", Sub(f)
                                                Dim editor = DirectCast(f, Fractions.EquivalentFractionsEditor)
                                                editor.txtNum1.Text = "2"
                                                editor.txtDen1.Text = "3"
                                                editor.ButtonOk.PerformClick()
                                            End Sub)
        Assert.True(exercise.Edit())
        Assert.Equal({2L, 3L}, {exercise.ValueSet.BaseFraction.Numerator, exercise.ValueSet.BaseFraction.Denominator})
        For Each equivalent As Fractions.Fraction In exercise.ValueSet.Fractions
            Assert.Equal(equivalent.Numerator * 3, equivalent.Denominator * 2)
            Assert.NotEqual(0L, equivalent.Denominator)
        Next
    End Sub

End Class
