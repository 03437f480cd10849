Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Activities' answers as they are generated and edited: factors and multiples within their range,
''' a rod remainder kept unrounded, an edited equivalent fraction kept, fraction word problems that
''' ask what their key answers, and rectangle keys whose label stands apart from its value.
''' </summary>
Public Class ActivityAnswersTests
    Inherits DialogAnsweringTests

    <Theory>
    <InlineData("Greatest Common Factor")>
    <InlineData("Lowest Common Multiple")>
    Public Sub FactorAndMultipleNumbersLieInTheirRange(listName As String)
        Dim activity As Object = NewSet(Of ExerciseSet)(listName)
        activity.RangeLow = 10
        activity.RangeHigh = 40
        ' The set is generated again after the range changes, so the items checked below are drawn
        ' from 10 to 40 and not from the range in force when the set was added.
        Workspace.ActiveDocument.GenerateSet()
        For Each exercise As Items.Exercise In activity.Items
            ' GetField with NonPublic and Instance finds a private field only where the runtime
            ' type itself declares it; if m_valueSet is not there it returns Nothing, and the test
            ' stops with an exception instead of a failed range check.
            Dim valueSet As Object = exercise.GetType().GetField("m_valueSet", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(exercise)
            ' Assert.InRange is inclusive, so 10 and 40 themselves pass; CInt is needed because
            ' the late-bound values come back as Object.
            Assert.InRange(CInt(valueSet.Value1), 10, 40)
            Assert.InRange(CInt(valueSet.Value2), 10, 40)
        Next
    End Sub

    <Fact>
    Public Sub EighteenFeetAreOneRodAndOneAndAHalfFeet()
        Dim activity = NewSet(Of USMeasure)("US Weights and Measures")
        Dim valueSet As USMeasureValueSet = activity.ValueSets(0)
        ' A rod is 16.5 feet, so 18 ft is 1 rd with 18 − 16.5 = 1.5 ft left over, and the key must
        ' show that 1.5 as it is.
        valueSet.OriginalUnit = New MeasuresUnit With {.Category = "Linear", .Abbreviation = "ft", .Value = 18}
        valueSet.ConvertedUnit = New MeasuresUnit With {.Category = "Linear", .Abbreviation = "rd"}
        Dim reopened = Reopen(Of USMeasure)()
        Assert.Equal("1 rd 1.5 ft", DirectCast(reopened.Items(0), Items.Exercise).AcquireStringSolution())
    End Sub

    <Fact>
    Public Sub AnEquivalentFractionEditedToTwoThirdsKeepsIt()
        Dim activity = NewSet(Of Fractions.EquivalentFractions)("Equivalent Fractions")
        Dim exercise = DirectCast(activity.Items(0), Fractions.EquivalentFractionsExercise)
        ' The answer is registered before Edit, which shows the editor; the answer sets the first
        ' fraction to 2/3 and clicks OK as a user would.
        Answer("EquivalentFractionsEditor", Sub(f)
                                                Dim editor = DirectCast(f, Fractions.EquivalentFractionsEditor)
                                                editor.txtNum1.Text = "2"
                                                editor.txtDen1.Text = "3"
                                                editor.ButtonOk.PerformClick()
                                            End Sub)
        Assert.True(exercise.Edit())
        Assert.Equal({2L, 3L}, {exercise.ValueSet.BaseFraction.Numerator, exercise.ValueSet.BaseFraction.Denominator})
        For Each equivalent As Fractions.Fraction In exercise.ValueSet.Fractions
            ' Cross-multiplying checks n/d = 2/3 without dividing: 4/6 gives 4 × 3 = 12 and 6 × 2
            ' = 12, while 5/6 gives 15 against 12.
            Assert.Equal(equivalent.Numerator * 3, equivalent.Denominator * 2)
            ' A fraction 0/0 would pass the cross-multiplication check (0 = 0), so a zero
            ' denominator is ruled out on its own.
            Assert.NotEqual(0L, equivalent.Denominator)
        Next
    End Sub

    <Theory>
    <InlineData("Word Problems: Fractions Addition", "Carlos ate 5/8 of a pizza and Ana ate 1/3 of another pizza. How much pizza did they eat in all?", "23/24")>
    <InlineData("Word Problems: Fractions Subtraction", "Carlos had 5/8 of a pie and ate 1/3 of a whole pie. How much of the pie is left?", "7/24")>
    Public Sub AFractionWordProblemAsksWhatItsKeyAnswers(listName As String, text As String, key As String)
        Dim activity = NewSet(Of FractionWordProblems.FractionProblemActivity)(listName)
        Dim problem As Object = activity.ValueSets(0)
        problem.ProblemTemplate = activity.ProblemTemplates(0).Text
        ' The third argument is the whole-number part, zero here, so the values are 5/8 and 1/3:
        ' added, 15/24 + 8/24 = 23/24; subtracted, 15/24 − 8/24 = 7/24.
        problem.Value1 = New Fractions.Fraction(5, 8, 0)
        problem.Value2 = New Fractions.Fraction(1, 3, 0)
        problem.Name1 = "Carlos"
        problem.Name2 = "Ana"
        problem.CalculateSolution(True, False)
        problem.CreateQuestion()
        Assert.Equal({text, key}, {CStr(problem.ProblemText), CStr(problem.Solution)})
    End Sub

    <Fact>
    Public Sub MeasuringRectanglesKeyLabelsEndInTheirSign()
        Dim activity = NewSet(Of Geometry.MeasuringRectangles)("Measuring Rectangles")
        activity.Perimeter = True
        activity.Area = True
        Workspace.ActiveDocument.GenerateSet()
        ' The value is drawn one unit after the label, so the label ends in the sign that sets it apart.
        For Each name In {"mLabelPerimeter", "mLabelArea"}
            ' The fields are looked up on MeasuringRectanglesExercise itself, where they are
            ' private, and read from the first generated exercise.
            Dim label = GetType(Geometry.MeasuringRectanglesExercise).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(activity.Items(0))
            Assert.EndsWith(" =", DirectCast(label, Components.XLabel).Text)
        Next
    End Sub

    <Fact>
    Public Sub ACurrencyAmountEditedWithThreePlacesKeepsItsSize()
        Dim activity = NewSet(Of AdvancedMultiplication)("Advanced Multiplication")
        Dim exercise = DirectCast(activity.Items(0), AdvancedMultiplicationExercise)
        ' With the number marked as currency, the typed 1.234 must come back with two places, as
        ' 1.23.
        exercise.NumberGroup.Numbers(0).Currency = True
        Answer("AdvancedMultiplicationEditor", Sub(f)
                                                   DirectCast(f, AdvancedMultiplicationEditor).TextBoxArray(0).Text = "1.234"
                                                   ' Setting DialogResult closes a form shown with
                                                   ' ShowDialog, so the editor returns OK without its
                                                   ' OK button being clicked.
                                                   f.DialogResult = DialogResult.OK
                                               End Sub)
        Assert.True(exercise.Edit())
        Assert.Equal(1.23D, exercise.NumberGroup.Numbers(0).DecimalValue)
    End Sub

    <Fact>
    Public Sub AnExerciseEditedAfterAShuffleChangesItsOwnKey()
        Dim document = NewDocumentWith("Fractions and Decimals")
        Dim activity = DirectCast(ActiveElement(document), Fractions.FractionsDecimals)
        Dim first = DirectCast(activity.Items(0), Items.Exercise).AcquireStringSolution()
        ' Shuffles until the first exercise's key differs from before, so the exercise edited
        ' below is at position 0 but is not the one that started there.
        Do
            document.ShuffleSet()
        Loop While DirectCast(activity.Items(0), Items.Exercise).AcquireStringSolution() = first
        Dim exercise = DirectCast(activity.Items(0), Fractions.FractionsDecimalsExercise)
        Answer("FractionsDecimalsEditor", Sub(f)
                                              Dim editor = DirectCast(f, Fractions.FractionsDecimalsEditor)
                                              editor.txtWhl1.Text = ""
                                              editor.txtNum1.Text = "1"
                                              editor.txtDen1.Text = "64"
                                              editor.ButtonOk.PerformClick()
                                          End Sub)
        Assert.True(activity.EditItem(exercise))
        ' The answer bank's first entry must follow the key of the exercise that is first after
        ' both the shuffle and the edit.
        Assert.Equal(exercise.AcquireStringSolution(), activity.AnswerBank.Answers(0))
    End Sub

    <Fact>
    Public Sub ShuffledExercisesKeepTheValueSetsTheActivitySaves()
        Dim document = NewDocumentWith("Angles")
        Dim activity = DirectCast(ActiveElement(document), Angles)
        document.ShuffleSet()
        Dim valueSet = GetType(AnglesExercise).GetField("ValueSet", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each exercise In activity.Items
            ' Is compares references: each shuffled exercise must hold one of the very value set
            ' objects the activity keeps, not an equal copy.
            Assert.True(activity.ValueSets.Any(Function(v) v Is valueSet.GetValue(exercise)))
        Next
    End Sub

    <Fact>
    Public Sub AnUndoneCountUpDownEditCountsFromItsOldStartAgain()
        Dim document = NewDocumentWith("Count Up and Down")
        Dim activity = DirectCast(ActiveElement(document), Numeration.CountUpDown)
        Answer("CountUpDownEditor", Sub(f)
                                        Dim editor = DirectCast(f, Numeration.CountUpDownEditor)
                                        editor.TextBox1.Text = "500"
                                        editor.ButtonOk.PerformClick()
                                    End Sub)
        Assert.True(activity.EditItem(activity.Items(0)))
        document.RefreshActiveElementAndBuild()
        ' The element is fetched again after Undo instead of reusing activity, so the check sees
        ' whatever the undo left active.
        document.Undo()
        Dim valueSet = DirectCast(ActiveElement(document), Numeration.CountUpDown).ValueSets(0)
        Assert.NotEqual(500, valueSet.CountFrom)
        ' The first value counted must equal the restored start, which is not 500.
        Assert.Equal(valueSet.CountFrom, valueSet.Values(0))
    End Sub

    <Fact>
    Public Sub ANumberPatternEditedToSpacesKeepsItsPattern()
        Dim activity = NewSet(Of NumberPatterns)("Number Patterns")
        Dim exercise = DirectCast(activity.Items(0), NumberPatternsExercise)
        Dim pattern = exercise.ValueSet.Pattern
        Answer("NumberPatternsEditor", Sub(f)
                                           Dim editor = DirectCast(f, NumberPatternsEditor)
                                           editor.TextBox1.Text = "   "
                                           editor.ButtonOk.PerformClick()
                                       End Sub)
        ' A box holding only spaces is refused: EditItem returns False and the pattern taken
        ' before the edit stays unchanged.
        Assert.False(activity.EditItem(exercise))
        Assert.Equal(pattern, exercise.ValueSet.Pattern)
    End Sub

End Class
