Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Fraction word problems keep their width when the page is laid out again, and each shopping
''' problem names the prices its key adds up.
''' </summary>
Public Class FractionAndShoppingProblemsTests

    <Fact>
    Public Sub FractionWordProblemsKeepTheirWidthWhenThePageIsLaidOutAgain()
        For Each listName In {"Word Problems: Fractions Addition", "Word Problems: Fractions Subtraction", "Word Problems: Fractions Multiplication", "Word Problems: Fractions Division"}
            Dim document = NewDocumentWith(listName)
            Dim problems = DirectCast(ActiveElement(document), ExerciseSet)
            Dim widths = problems.Items.Select(Function(item) item.Width).ToList()
            ' A second activity, then Document > Generate on it, lays the fraction problems out again.
            document.AddExerciseSetElement("Basic Addition", True, True)
            document.GenerateSet()
            Assert.Equal(widths, problems.Items.Select(Function(item) item.Width))
        Next
    End Sub

    <Fact>
    Public Sub EachShoppingProblemNamesThePricesItsKeyAddsUp()
        Dim shopping = NewSet(Of ConsumerMath.ShoppingProblems)("Shopping Problems")
        For Each valueSet As ConsumerMath.ShoppingProblemsValueSet In shopping.ValueSets
            For Each item As ConsumerMath.ShoppingItem In valueSet.Items
                Assert.Contains(FormatCurrency(item.UnitPrice, 2), valueSet.ProblemText)
            Next
        Next
    End Sub

End Class
