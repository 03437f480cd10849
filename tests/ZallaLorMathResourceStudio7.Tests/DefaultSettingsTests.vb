Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Activities added at their default settings, as Insert > Activity adds them: no duplicates
''' warning where the defaults allow enough different exercises.
''' </summary>
Public Class DefaultSettingsTests

    ''' <summary>Their default denominators (3, 4, 5, 6, 8; Rectangles adds 2) give 21 or more proper fractions for 20 exercises, though only 15 different values.</summary>
    <Theory>
    <InlineData("Simplifying Fractions")>
    <InlineData("Fractions and Decimals")>
    <InlineData("Fraction Identification - Rectangles")>
    <InlineData("Equivalent Fractions")>
    Public Sub FractionActivitiesAtDefaultsHaveNoDuplicates(listName As String)
        Dim activity = NewSet(Of ExerciseSet)(listName)
        Assert.Equal(0, activity.DuplicateCount)
        Assert.False(activity.ShowDuplicates)
    End Sub

    ''' <summary>Fraction Formats is a flags value: Improper Fractions - No Remainder alone gives whole-number fractions only.</summary>
    <Fact>
    Public Sub SimplifyingFractionsTakesOnlyTheTickedFractionFormat()
        Dim activity = NewSet(Of Fractions.SimplifyingFractions)("Simplifying Fractions")
        activity.FractionFormatOptions = Enumerations.FractionFormatEnumerations.ImproperNoRemainder
        activity.ExerciseSetGenerate()
        Dim made = DirectCast(GetType(Fractions.SimplifyingFractions).GetField("Fractions", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(activity), IEnumerable(Of Fractions.Fraction))
        Assert.All(made, Sub(fraction) Assert.Equal(0L, fraction.Numerator Mod fraction.Denominator))
    End Sub

End Class
