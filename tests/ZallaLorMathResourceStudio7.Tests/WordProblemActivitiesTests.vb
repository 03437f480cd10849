Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Word problem activities as the main window creates them: the answers fit the values drawn,
''' the template tags pick the unknown, and a written set reads back with its problems.
''' </summary>
Public Class WordProblemActivitiesTests
    Inherits DialogAnsweringTests

    ''' <summary>Creates the activity by its class name, as the main window does, and generates it.</summary>
    Private Shared Function NewActivity(Of T)(ByVal className As String) As T
        ' Builds the activity from its full class name, then calls Load and ExerciseSetGenerate in
        ' that order. The result goes through Object so it can be cast to whatever T the caller
        ' names.
        Dim activity As ExerciseSet = DirectCast(MyMath.Utilities.CreateInstance("ZallaLor.MathResourceStudio7." & className), ExerciseSet)
        activity.Load()
        activity.ExerciseSetGenerate()
        Return DirectCast(CObj(activity), T)
    End Function

    <Fact>
    Public Sub DivisionProblemsDivideExactlyAndAnswerTheMissingValue()
        Dim division = NewActivity(Of WordProblems.ProblemsDivision)("WordProblems.ProblemsDivision")
        ' Generation must produce exactly NumberOfExercises items.
        Assert.Equal(division.NumberOfExercises, division.Items.Count)
        For Each valueSet As WordProblems.ProblemsDivisionValueSet In division.ValueSets
            ' Value2 must equal Value1 times Result, so each division is exact. For example, 4 × 6
            ' = 24 gives 24 ÷ 4 = 6 with no remainder.
            Assert.Equal(valueSet.Value1 * valueSet.Result, valueSet.Value2)
            ' A template containing <s> states the quotient, so the missing value is Value1.
            ' Without <s>, the answer is Result.
            Dim expected As Integer = If(valueSet.ProblemTemplate.Contains("<s>"), valueSet.Value1, valueSet.Result)
            Assert.Equal(MyMath.Utilities.NumberToCurrentCultureFormat(expected), valueSet.Solution)
            ' No template tag may be left in the text shown to the student.
            Assert.DoesNotContain("<", valueSet.ProblemText)
        Next
    End Sub

    <Fact>
    Public Sub TheSolutionIsTheOneValueTheTemplateLeavesOut()
        Dim template = "<n1> has <a1> <op> and <n2> has <a2>. How many are there in all?"
        ' A template without <s> asks for the sum, 12. One that leaves out <a2> asks for 7. One
        ' that shows all three values has nothing to find and gives "?".
        Assert.Equal("12", WordProblems.ProblemsAdditionUtilities.GetSolution(template, 5, 7, 12))
        Assert.Equal("7", WordProblems.ProblemsAdditionUtilities.GetSolution("<a1> and some make <s>.", 5, 7, 12))
        Assert.Equal("?", WordProblems.ProblemsAdditionUtilities.GetSolution("<a1> and <a2> make <s>.", 5, 7, 12))
        ' With numbers under ten as words, 5 and 7 read five and seven. The plural object follows
        ' only <op>, and the empty strings are left unused by this template.
        Assert.Equal("Ann has five apples and Ben has seven. How many are there in all?",
                     WordProblems.ProblemsAdditionUtilities.GetProblemText(5, 7, 12, template, "Ann", "Ben", "", "", "", "", "apple", "apples", WordProblems.NumberFormatType.NumbersLessThanTenAsWords))
    End Sub

    <Fact>
    Public Sub FractionAdditionAnswersAreTheSums()
        Dim addition = NewActivity(Of FractionWordProblems.ProblemsAddition)("FractionWordProblems.ProblemsAddition")
        Assert.Equal(addition.NumberOfExercises, addition.Items.Count)
        For Each valueSet As FractionWordProblems.ProblemsAdditionValueSet In addition.ValueSets
            ' Both sides are rounded to 6 places, so values such as thirds compare equal despite
            ' rounding in ToDecimal.
            Assert.Equal(Math.Round(valueSet.Value1.ToDecimal() + valueSet.Value2.ToDecimal(), 6), Math.Round(valueSet.Result.ToDecimal(), 6))
            Assert.DoesNotContain("<", valueSet.ProblemText)
        Next
    End Sub

    <Fact>
    Public Sub FractionSubtractionAnswersAreTheDifferences()
        Dim subtraction = NewActivity(Of FractionWordProblems.ProblemsSubtraction)("FractionWordProblems.ProblemsSubtraction")
        Assert.Equal(subtraction.NumberOfExercises, subtraction.Items.Count)
        For Each valueSet As FractionWordProblems.ProblemsSubtractionValueSet In subtraction.ValueSets
            ' Each difference must be zero or more, and must equal the first value minus the
            ' second.
            Assert.True(valueSet.Result.ToDecimal() >= 0)
            Assert.Equal(Math.Round(valueSet.Value1.ToDecimal() - valueSet.Value2.ToDecimal(), 6), Math.Round(valueSet.Result.ToDecimal(), 6))
            Assert.DoesNotContain("<", valueSet.ProblemText)
        Next
    End Sub

    <Fact>
    Public Sub CustomWordProblemsAnswerEveryQuestion()
        Dim custom = NewActivity(Of CustomWordProblems.MyWordProblems)("CustomWordProblems.MyWordProblems")
        ' Switching to numerals and regenerating makes the SolutionValue appear in AnswerText as
        ' digits, which the Contains check needs.
        custom.NumberFormat = WordProblems.NumberFormatType.AllNumbersAsNumerals
        custom.ExerciseSetGenerate()
        Assert.Equal(custom.NumberOfExercises, custom.Items.Count)
        For Each valueSet As CustomWordProblems.WordProblemsValueSet In custom.ValueSets
            Assert.DoesNotContain("<", valueSet.QuestionText)
            Assert.NotEmpty(valueSet.SolutionValue)
            Assert.Contains(valueSet.SolutionValue, valueSet.AnswerText)
        Next
    End Sub

    <Fact>
    Public Sub ShoppingTotalsAreTheSumOfPriceTimesQuantity()
        Dim shopping = NewActivity(Of ConsumerMath.ShoppingProblems)("ConsumerMath.ShoppingProblems")
        ' ActiveProblems is changed before regenerating, so the checks run on the set built with
        ' that value.
        shopping.ActiveProblems = "1000"
        shopping.ExerciseSetGenerate()
        Assert.Equal(shopping.NumberOfExercises, shopping.Items.Count)
        For Each valueSet As ConsumerMath.ShoppingProblemsValueSet In shopping.ValueSets
            ' The total is the sum of unit price times quantity, for example 2 × $1.50 + 1 × $3.00
            ' = $6.00. It is formatted with FormatCurrency to two places to match the stored
            ' solution.
            Dim total = valueSet.Items.Sum(Function(item) item.UnitPrice * item.Quantity)
            Assert.Equal(FormatCurrency(total, 2), valueSet.ProblemSolution)
            ' Each problem must list from one item up to NumberOfItems.
            Assert.InRange(valueSet.Items.Count, 1, shopping.NumberOfItems)
        Next
    End Sub

    <Fact>
    Public Sub WrittenSetReadsBackWithTheSameProblems()
        Dim subtraction = NewActivity(Of WordProblems.ProblemsSubtraction)("WordProblems.ProblemsSubtraction")
        Dim text As New IO.StringWriter
        Using writer = Xml.XmlWriter.Create(text)
            subtraction.WriteElement(writer)
        End Using
        ' The navigator starts at the document root. MoveNext on its child iterator positions it
        ' on the element WriteElement wrote, which ReadElement expects.
        Dim iterator = New Xml.XPath.XPathDocument(New IO.StringReader(text.ToString())).CreateNavigator().SelectChildren(Xml.XPath.XPathNodeType.Element)
        iterator.MoveNext()
        Dim read As New WordProblems.ProblemsSubtraction
        read.ReadElement(iterator)
        ' Problem text and solution are paired and compared in order, so the read set must hold
        ' the same problems in the same sequence.
        Assert.Equal(subtraction.ValueSets.Select(Function(v) v.ProblemText & "=" & v.Solution), read.ValueSets.Select(Function(v) v.ProblemText & "=" & v.Solution))
        For Each valueSet As WordProblems.ProblemsSubtractionValueSet In subtraction.ValueSets
            Assert.True(valueSet.Result >= 0)
            ' Every subtraction must be non-negative and exact.
            Assert.Equal(valueSet.Value1 - valueSet.Value2, valueSet.Result)
        Next
    End Sub

    <Fact>
    Public Sub TemplatesSavedToAFileLoadBack()
        Dim templates = WordProblems.ProblemsDivisionUtilities.GetDefaultTemplates()
        ' Two templates are changed from their defaults, so the round trip must carry Active and
        ' SolveFor as well as the text. The default list must hold at least three templates.
        templates(1).Active = False
        templates(2).SolveFor = 2
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Try
            ' SaveList writes the file with the given root and item names, calling back to write
            ' the templates, and must report success.
            Assert.True(WordProblems.ProblemUtilities.SaveList(path, "DivisionProblemTemplates", "Templates", Sub(w) WordProblems.ProblemUtilities.WriteTemplates(w, templates, True)))
            Dim loaded = WordProblems.ProblemUtilities.LoadTemplates2(New Xml.XPath.XPathDocument(path).CreateNavigator())
            ' Each template becomes Active, SolveFor and Text joined together, so all three fields
            ' must load back in order.
            Assert.Equal(templates.Select(Function(t) t.Active & t.SolveFor & t.Text), loaded.Select(Function(t) t.Active & t.SolveFor & t.Text))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub InterestProblemsGiveTheRateAndTheAmountsAsWritten()
        ' Every default template that solves for 1 must state the rate, since it has to appear in
        ' the problem.
        For Each template In ConsumerMath.SimpleInterestUtilities.GetDefaultTemplates().Where(Function(t) t.SolveFor = 1)
            Assert.Contains("<r>", template.Text)
        Next
        ' The tags <i>, <r> and <t> are replaced by the given strings, and the principal and total
        ' are left out where the template has no tag for them.
        Assert.Equal("$0.40 is earned at a rate of 4% over one year.",
                     ConsumerMath.SimpleInterestUtilities.GetProblemText("$10.00", "4%", "one year", "$0.40", "$10.40", "<i> is earned at a rate of <r> over <t>."))
    End Sub

    <Fact>
    Public Sub WageDeductionsAndNetPayAddUpToTheGrossPay()
        ' Fifteen percent of $10.10 is $1.515, so the shown deductions and net pay are rounded to
        ' cents. The assertion requires those two shown amounts still to add up to the shown gross
        ' pay.
        Dim wages As New ConsumerMath.WagesValueSet With {.HourlyRate = 10.1D, .HoursWorked = 1, .DeductionRate = 15, .ProblemTemplate = "<gp>"}
        Dim shown = Function(solveFor As ConsumerMath.WagesValueSet.SolveForOption)
                        wages.SolveFor = solveFor
                        wages.CreateQuestion()
                        ' NumberStyles.Currency lets the solution parse with its currency symbol
                        ' in the current culture.
                        Return Decimal.Parse(wages.Solution, Globalization.NumberStyles.Currency)
                    End Function
        Assert.Equal(shown(ConsumerMath.WagesValueSet.SolveForOption.GrossPay), shown(ConsumerMath.WagesValueSet.SolveForOption.Deductions) + shown(ConsumerMath.WagesValueSet.SolveForOption.NetPay))
    End Sub

    <Fact>
    Public Sub SubtractionPreviewTakesTheSmallerValueFromTheLarger()
        Dim subtraction = NewActivity(Of WordProblems.ProblemsSubtraction)("WordProblems.ProblemsSubtraction")
        ' Fixed ranges leave one case: 2 and 9 with the larger amount given away. The preview must
        ' still take the smaller from the larger and answer 9 − 2 = 7.
        Using checker As New WordProblems.ProblemsSubtractionTemplateChecker With {
                .FirstValueRangeLow = 2, .FirstValueRangeHigh = 2, .SecondValueRangeLow = 9, .SecondValueRangeHigh = 9,
                .NumberFormat = WordProblems.NumberFormatType.AllNumbersAsNumerals,
                .TemplateText = "<n1> has <a1> <op> and gives <a2> away. How many are left?",
                .ProblemNames = subtraction.ProblemNames, .ProblemObjects1 = subtraction.ProblemObjects1}
            checker.CheckTemplate()
            Assert.EndsWith("Answer: 7", checker.TextBoxCheck.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CompoundInterestPreviewTakesTheRateWithItsDecimals()
        ' A rate of 50 with one decimal is 5.0%. Compounded annually for 2 years on $1000, that
        ' gives 1000 × 1.05² − 1000 = 102.5, which the preview must show as currency.
        Using checker As New WordProblems.CompoundInterestTemplateChecker With {
                .PrincipalRangeLow = 1000, .PrincipalRangeHigh = 1000, .RateRangeLow = 50, .RateRangeHigh = 50, .RateDecimals = "1",
                .TimeRangeLow = 2, .TimeRangeHigh = 2, .CompoundingRates = CompoundingRatesEnumerations.Annually,
                .TemplateText = "<p> at <r> for <t> earns <i>."}
            checker.CheckTemplate()
            Assert.EndsWith("Answer: " & FormatCurrency(102.5D, 2), checker.TextBoxCheck.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PronounSwapsChangeWholeWordsAndTheMalePossessive()
        ' Only whole words change, so "then" and "there" keep their "he". Going to male, "she"
        ' becomes "he" and "her's" becomes "his". Going to female, "him" becomes "her" and "his"
        ' becomes "her's".
        Assert.Equal("then he gave his to the other.", CustomWordProblems.WordProblemsUtilities.UpdatePronounGender("then she gave her's to the other.", "male"))
        Assert.Equal("then she told her her's name there.", CustomWordProblems.WordProblemsUtilities.UpdatePronounGender("then he told him his name there.", "female"))
    End Sub

    <Fact>
    Public Sub CancelInTheCurrencyEditorKeepsTheExercises()
        Dim paths = Workspace.AppSettings.MyFilePaths
        Dim saved = paths.CurrentCurrencyCollectionFilePath
        ' Points at a currency file in the test output folder only while the set is created, then
        ' restores the setting for other tests.
        paths.CurrentCurrencyCollectionFilePath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Currency Collections", "currency collection USD.xml")
        Dim counting = NewSet(Of ConsumerMath.CountingMoney)("Counting Money")
        paths.CurrentCurrencyCollectionFilePath = saved
        Dim before = counting.ValueSets.Select(Function(v) v.Solution).ToList()
        Answer("FormCurrencyCollection", DialogResult.Cancel)
        ' Cancel in the currency editor makes EditElement1 return False, and the solutions must
        ' match those taken before.
        Assert.False(counting.EditElement1())
        Assert.Equal(before, counting.ValueSets.Select(Function(v) v.Solution))
    End Sub

End Class
