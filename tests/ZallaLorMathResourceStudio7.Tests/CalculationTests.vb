Imports ZallaLor.MathResourceStudio7
Imports System.Text.RegularExpressions

''' <summary>
''' Answers the activities work out, as the main window adds them: a division drill's remainders
''' and a default custom word problem's cubic yards.
''' </summary>
Public Class CalculationTests

    <Fact>
    Public Sub TableDrillDivisionCellWithQuotientZeroHasTheDividendAsRemainder()
        Dim drill = NewSet(Of TableDrillDivision)("Table Drill Division")
        ' Every dividend (1 to 4) is below every divisor (5 to 9), so each quotient is 0 and each
        ' remainder is the dividend: 3 ÷ 7 is 0 r3.
        drill.Dividend.RangeLow = 1
        drill.Dividend.RangeHigh = 4
        drill.Divisor.RangeLow = 5
        drill.Divisor.RangeHigh = 9
        drill.ExerciseSetGenerate()
        drill.Refresh()
        Dim exercise = DirectCast(drill.Items(0), TableDrillDivisionExercise)
        Dim table = exercise.MyValuesTable
        For r As Integer = 1 To table.Rows - 1
            For c As Integer = 1 To table.Columns - 1
                ' Row 0 and column 0 are headers; Cells(c), in row 0, holds column c's dividend,
                ' and the shown table is flat, with cell r × Columns + c.
                Dim dividend As Integer = table.Cells(c).Value
                Assert.Equal("0" & vbCrLf & "r" & dividend, exercise.MyFlexTable.Cells(r * table.Columns + c).Text)
            Next
        Next
    End Sub

    <Fact>
    Public Sub ConcreteAroundAPoolIsAreaTimesDepthInFeetInCubicYards()
        Dim custom = NewSet(Of CustomWordProblems.MyWordProblems)("Custom Word Problems")
        custom.NumberFormat = WordProblems.NumberFormatType.AllNumbersAsNumerals
        ' Only the template about a circular pool is kept, so every value set generated uses it.
        custom.ProblemTemplates = New MyCollections.TCollection(Of CustomWordProblems.WordProblemTemplate) From {
            custom.ProblemTemplates.Cast(Of CustomWordProblems.WordProblemTemplate).First(Function(t) t.QuestionTemplate.Contains("circular pool"))}
        custom.ExerciseSetGenerate()
        Assert.NotEmpty(custom.ValueSets)
        For Each valueSet As CustomWordProblems.WordProblemsValueSet In custom.ValueSets
            Dim m = Regex.Match(valueSet.QuestionText, "(\d+) feet by (\d+) feet by (\d+) inches deep .* (\d+) yds")
            ' Square feet: length × width less the circle, whose size in yards is halved, squared,
            ' and multiplied by 3.1416 and by 9 square feet per square yard.
            Dim squareFeet As Decimal = CDec(m.Groups(1).Value) * CDec(m.Groups(2).Value) - 3.1416D * (CDec(m.Groups(4).Value) / 2) ^ 2 * 9
            ' Square feet × inches ÷ 12 give cubic feet, and ÷ 27 cubic yards, to one place: 30 by
            ' 20 feet, 6 inches and 4 yds give (600 − 113.0976) × 6 ÷ 12 ÷ 27 ≈ 9.0.
            Assert.Equal(Math.Round(squareFeet * CDec(m.Groups(3).Value) / 12 / 27, 1), CDec(valueSet.SolutionValue))
        Next
    End Sub

End Class
