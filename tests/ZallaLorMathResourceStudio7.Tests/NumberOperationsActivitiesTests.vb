Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Activities of the basic and advanced number operations, created and generated as the main window
''' does it.
''' </summary>
Public Class NumberOperationsActivitiesTests

    ''' <summary> Creates the activity by its class name and generates it, as the main window does. </summary>
    Private Shared Function AddSet(Of T As ExerciseSet)(className As String, Optional prepare As Action(Of T) = Nothing) As T
        ' The class name is appended to "ZallaLor.MathResourceStudio7.", so callers pass names
        ' relative to that namespace, such as "AdvancedOps.MultipleOperations". DirectCast throws
        ' InvalidCastException if the created object is not a T.
        Dim activity As T = DirectCast(MyMath.Utilities.CreateInstance("ZallaLor.MathResourceStudio7." & className), T)
        activity.BlockMessages = True
        activity.Load()
        ' prepare runs after Load and before ExerciseSetGenerate, so the ranges, lists and
        ' operations a test sets are the ones generation uses.
        If prepare IsNot Nothing Then prepare(activity)
        activity.ExerciseSetGenerate()
        Return activity
    End Function

    <Fact>
    Public Sub BasicSubtractionNeverGoesBelowZero()
        ' Every subtrahend (6 to 9) is larger than every minuend (1 to 5). Drawn as given, a pair
        ' such as 3 and 8 would give 3 − 8 = −5, so the loop passes only if generation orders or
        ' redraws each pair.
        Dim subtraction = AddSet(Of BasicSubtraction)("BasicSubtraction",
            Sub(s)
                s.Minuend.RangeLow = 1 : s.Minuend.RangeHigh = 5
                s.Subtrahend.RangeLow = 6 : s.Subtrahend.RangeHigh = 9
            End Sub)
        ' The count must still match even though every raw draw conflicts, so generation cannot
        ' drop exercises it fails to fit.
        Assert.Equal(subtraction.NumberOfExercises, subtraction.Items.Count)
        For Each exercise As BasicSubtractionExercise In subtraction.Items
            Dim numbers = exercise.NumberGroup.Numbers
            Assert.True(numbers(0).DecimalValue >= numbers(1).DecimalValue)
            Assert.Equal(numbers(0).DecimalValue - numbers(1).DecimalValue, exercise.NumberGroup.Solution.DecimalValue)
        Next
    End Sub

    <Fact>
    Public Sub MakeSumAsksForTheMissingAddend()
        Dim makeSum = AddSet(Of MakeSum)("MakeSum")
        For Each exercise As MakeSumExercise In makeSum.Items
            Dim numbers = exercise.NumberGroup.Numbers
            ' The solution is the target sum, which must lie in the Sum range. Numbers(1) is the
            ' missing addend, so a sum of 10 with Numbers(0) = 4 must give 6 and an answer string
            ' equal to 6's formatted text.
            Assert.InRange(exercise.NumberGroup.Solution.DecimalValue, makeSum.Sum.RangeLow, makeSum.Sum.RangeHigh)
            Assert.Equal(exercise.NumberGroup.Solution.DecimalValue - numbers(0).DecimalValue, numbers(1).DecimalValue)
            Assert.Equal(numbers(1).FormattedValue, exercise.AcquireStringSolution())
        Next
    End Sub

    <Fact>
    Public Sub MixedBasicOperationsAnswerEachOperation()
        ' The flags are combined with Or so all four operations are enabled in one set.
        Dim mixed = AddSet(Of MixedBasicOps)("MixedBasicOps",
            Sub(m) m.Operation = MixedBasicOps.MixedBasicOpsEnumerations.Addition Or MixedBasicOps.MixedBasicOpsEnumerations.Subtraction Or
                MixedBasicOps.MixedBasicOpsEnumerations.Multiplication Or MixedBasicOps.MixedBasicOpsEnumerations.Division)
        For Each exercise As BasicOperationsExercise In mixed.Items
            Dim a = exercise.NumberGroup.Numbers(0).DecimalValue
            Dim b = exercise.NumberGroup.Numbers(1).DecimalValue
            Dim expected As Decimal
            ' As this test reads them, operation codes 0 to 3 are +, −, × and ÷. For division,
            ' Numbers(1) is the dividend and Numbers(0) the divisor, so 4 and 20 must give 5.
            Select Case exercise.NumberGroup.Operation
                Case 0 : expected = a + b
                Case 1 : expected = a - b
                Case 2 : expected = a * b
                Case 3 : expected = b / a
            End Select
            Assert.Equal(expected, exercise.NumberGroup.Solution.DecimalValue)
            ' A value equal to its own truncation is whole, so every answer, divisions included,
            ' must come out exact.
            Assert.Equal(Decimal.Truncate(expected), expected)
        Next
    End Sub

    <Fact>
    Public Sub SelectedMultipliersComeFromTheList()
        Dim multipliers = AddSet(Of AdvancedMultiplicationMultipliers)("AdvancedMultiplicationMultipliers",
            Sub(m) m.Multipliers = "3|7")
        For Each exercise As AdvancedMultiplicationExercise In multipliers.Items
            ' The literals are Decimal so they compare equal to DecimalValue.
            Assert.Contains(exercise.NumberGroup.Numbers(1).DecimalValue, {3D, 7D})
            Assert.Equal(exercise.NumberGroup.Numbers(0).DecimalValue * exercise.NumberGroup.Numbers(1).DecimalValue, exercise.NumberGroup.Solution.DecimalValue)
        Next
    End Sub

    <Fact>
    Public Sub QuickFactsUseTheChosenFacts()
        Dim quickFacts = AddSet(Of QuickFacts)("QuickFacts",
            Sub(q)
                q.Facts = "4|9"
                ' QuickFacts takes its operation from the MixedBasicOps enumeration. Choosing
                ' multiplication is why the loop casts to BasicMultiplicationExercise.
                q.Operation = MixedBasicOps.MixedBasicOpsEnumerations.Multiplication
            End Sub)
        For Each exercise As BasicMultiplicationExercise In quickFacts.Items
            Assert.Contains(exercise.NumberGroup.Numbers(0).DecimalValue, {4D, 9D})
            ' The first number must be one of the chosen facts, and the other must come from the
            ' set's own range.
            Assert.InRange(exercise.NumberGroup.Numbers(1).DecimalValue, quickFacts.RangeLow, quickFacts.RangeHigh)
        Next
    End Sub

    <Fact>
    Public Sub MixedOperationsWrittenAndReadBackKeepTheirOperations()
        Dim mixed = AddSet(Of MixedBasicOps)("MixedBasicOps",
            Sub(m) m.Operation = MixedBasicOps.MixedBasicOpsEnumerations.Subtraction Or MixedBasicOps.MixedBasicOpsEnumerations.Division)
        Dim text As New IO.StringWriter
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(text)
            ' The writer is closed at End Using, which flushes the XML into text before it is
            ' parsed.
            mixed.WriteElement(writer)
        End Using

        Dim copy As New MixedBasicOps
        Dim navigator = New Xml.XPath.XPathDocument(New IO.StringReader(text.ToString())).CreateNavigator()
        Dim iterator = navigator.SelectChildren(Xml.XPath.XPathNodeType.Element)
        iterator.MoveNext()
        ' SelectChildren from the root yields the single top element, and MoveNext places the
        ' iterator on it before ReadElement reads from it.
        copy.ReadElement(iterator)
        ' The items are compared only after this call, which follows the read as it does when a
        ' document is opened.
        copy.SetupAfterOpen(600)

        Assert.Equal(mixed.Items.Count, copy.Items.Count)
        ' Exercises are compared by index, so reading must keep their order, their operation codes
        ' and their solutions.
        For i As Integer = 0 To mixed.Items.Count - 1
            Dim original = DirectCast(mixed.Items(i), BasicOperationsExercise)
            Dim read = DirectCast(copy.Items(i), BasicOperationsExercise)
            Assert.Equal(original.NumberGroup.Operation, read.NumberGroup.Operation)
            Assert.Equal(original.NumberGroup.Solution.DecimalValue, read.NumberGroup.Solution.DecimalValue)
        Next
    End Sub

    <Theory>
    <InlineData("AdvancedAddition")>
    <InlineData("AdvancedSubtraction")>
    <InlineData("AdvancedMultiplication")>
    <InlineData("AdvancedMultiplicationPowers")>
    <InlineData("MultipleAddends")>
    <InlineData("BasicAdditionConstantAddend")>
    <InlineData("BasicAdditionDoubles")>
    <InlineData("BasicMultiplicationConstantFactor")>
    <InlineData("InputOutput")>
    <InlineData("PictorialAddition")>
    <InlineData("AdvancedOps.MultipleOperations")>
    Public Sub ActivityGeneratesItsExercises(className As String)
        ' T is the base ExerciseSet, so any activity class listed above works, including one in a
        ' nested namespace.
        Dim activity = AddSet(Of ExerciseSet)(className)
        activity.Refresh()
        Assert.Equal(activity.NumberOfExercises, activity.Items.Count)
        For Each exercise As Items.Exercise In activity.Items
            ' Every exercise must end up with a positive width and height after Refresh.
            Assert.True(exercise.Width > 0 AndAlso exercise.Height > 0)
        Next
    End Sub

    <Fact>
    Public Sub AProductImpliedAfterAGroupAlsoMultipliesTheNextGroup()
        Dim expression As New AdvancedOps.MultipleOperationsExpression
        expression.AddParseComponents(AdvancedOps.FindOperatorsEditor.LoadParseComponents("(2)3(4)"))
        expression.Process()
        ' "(2)3(4)" must give 2 × 3 × 4 = 24. Multiplying only 2 × 3 would give 6, which fails the
        ' test.
        Assert.Equal("24", expression.Solution)
    End Sub

    <Fact>
    Public Sub AdvancedSubtractionWithARoundedMinuendNeverGoesBelowZero()
        ' 538 rounds down to 500, below every subtrahend, so each pair ends on the last try.
        Dim subtraction = AddSet(Of AdvancedSubtraction)("AdvancedSubtraction",
            Sub(s)
                ' Low equal to high pins both values, so every exercise draws the same 538 and
                ' 520. The test checks only that no solution is negative.
                s.Minuend.RangeLow = 538 : s.Minuend.RangeHigh = 538 : s.Minuend.Round = True
                s.Subtrahend.RangeLow = 520 : s.Subtrahend.RangeHigh = 520
            End Sub)
        For Each exercise As AdvancedSubtractionExercise In subtraction.Items
            Assert.True(exercise.NumberGroup.Solution.DecimalValue >= 0)
        Next
    End Sub

    <Fact>
    Public Sub MixedAdvancedSubtractionsAcrossNeverGoBelowZero()
        ' A minuend with 3 places is redrawn until the subtrahend has 3 places too, in every group.
        Dim mixed = AddSet(Of MixedAdvancedOps)("MixedAdvancedOps",
            Sub(s)
                s.Operation = MixedAdvancedOps.MixedAdvancedOpsEnumerations.Subtraction
                ' The subtraction decimal places are a pipe-separated list of 0 and 3. Two hundred
                ' exercises give many draws, so minuends with 3 places are very likely to occur.
                s.DecimalsSubtraction = "0|3"
                s.NumberOfExercises = 200
            End Sub)
        ' Only subtraction is enabled, so every item is cast to AdvancedSubtractionExercise.
        For Each exercise As AdvancedSubtractionExercise In mixed.Items
            Assert.True(exercise.NumberGroup.Solution.DecimalValue >= 0)
        Next
    End Sub

End Class
