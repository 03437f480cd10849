Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.NumberLines

''' <summary>
''' Number concept and number line activities added to a document as the main window adds them.
''' </summary>
Public Class NumberConceptsActivitiesTests
    Inherits DialogAnsweringTests

    ''' <summary>
    ''' Creates a new document on the default `FormWorkspace` form, adds the named activity as the
    ''' main window does, and generates it.
    ''' </summary>
    Private Shared Function AddSet(listName As String) As UDocumentView
        Dim workspace As FormWorkspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        workspace.NewDocument()
        Dim document As UDocumentView = workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        document.GenerateSet()
        Return document
    End Function

    ''' <summary>
    ''' Casts the active element to `T`. A list name that yields another set type throws
    ''' `InvalidCastException`.
    ''' </summary>
    Private Shared Function ActiveSet(Of T As ExerciseSet)(document As UDocumentView) As T
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), T)
    End Function

    <Fact>
    Public Sub ExponentAnswersAreThePowers()
        Dim powers = ActiveSet(Of Exponents)(AddSet("Exponents"))
        Assert.Equal(powers.NumberOfExercises, powers.Items.Count)
        For Each valueSet As ExponentsValueSet In powers.ValueSets
            ' With the default settings, each exponent is 2 or 3.
            Assert.Contains(valueSet.Exponent, {2, 3})
            ' Thousands separators are removed before parsing: "1,331" becomes 1331, which is 11
            ' to the power 3.
            Assert.Equal(CLng(Math.Pow(valueSet.Base, valueSet.Exponent)), CLng(valueSet.WholeNumber.Replace(",", "")))
            ' The answer bank holds each exercise's answer in the same text form.
            Assert.Contains(valueSet.WholeNumber, powers.AnswerBank.Answers)
        Next
    End Sub

    <Fact>
    Public Sub ANegativeBaseWithoutParenthesesToThePowerZeroIsMinusOne()
        ' -2 to the power 0 is written -2⁰, so the minus comes after the power, as in -2² = -4.
        Dim powers = NewSet(Of Exponents)("Exponents")
        ' Only negative bases from −5 to −1 and only the exponent 0 are allowed, and the negative
        ' bases are written without parentheses.
        powers.RangeLow = -5 : powers.RangeHigh = -1
        powers.ExponentValues = "0"
        powers.EncloseNegativeValues = False
        powers.NumberOfExercises = 3
        Workspace.ActiveDocument.GenerateSet()
        For Each exercise As ExponentsExercise In powers.Items
            ' Every exercise must give "-1", whichever base was drawn.
            Assert.Equal("-1", exercise.AcquireStringSolution())
        Next
    End Sub

    <Fact>
    Public Sub RootAnswersRaisedGiveTheRadicands()
        Dim roots = ActiveSet(Of Roots)(AddSet("Roots"))
        For Each valueSet As RootsValueSet In roots.ValueSets
            ' The answer raised to the root is a Double, rounded by `CInt`: an answer of 12 with
            ' root 2 gives 144.
            Assert.Equal(valueSet.Radicand, CInt(valueSet.Answer ^ valueSet.Root))
            ' With the default settings, every radicand lies between 1 and 144.
            Assert.InRange(valueSet.Radicand, 1, 144)
        Next
    End Sub

    <Fact>
    Public Sub IntegerNumberLineAnswersLieOnTheLine()
        Dim lines = ActiveSet(Of NumberLinesIntegers)(AddSet("Number Lines - Integers"))
        Assert.Equal(lines.NumberOfExercises, lines.Items.Count)
        For Each valueSet As NumberLinesIntegersValueSet In lines.ValueSets
            ' Each start point lies within the set's minimum and maximum start points.
            Assert.InRange(valueSet.StartPoint, lines.MinimumStartPoint, lines.MaximumStartPoint)
            ' The last point on the line is the start plus one increment per gap: a start of 3, 11
            ' points and an increment of 2 give 3 + 10 × 2 = 23.
            Dim last As Long = valueSet.StartPoint + (lines.NumberOfDisplayedPoints - 1) * lines.DisplayedPointIncrement
            Dim answers = valueSet.Points.Where(Function(p) p.IsAnswerPoint).ToList()
            ' Each line has exactly four answer points.
            Assert.Equal(4, answers.Count)
            For Each point As NumberLinePoint In answers
                Assert.InRange(point.Value, valueSet.StartPoint, last)
                ' Every answer point lies on the line and is not one of the labelled points.
                Assert.False(point.IsDisplayedPointLabel)
            Next
        Next
    End Sub

    <Fact>
    Public Sub NumberLinesSavedAndOpenedKeepTheirAnswerPoints()
        Dim document = AddSet("Number Lines - Fractions")
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Assert.True(document.Save())
            Dim opened As New UDocumentView With {.FileName = "Opened", .FilePath = path, .OpeningSavedDocument = True}
            Assert.True(opened.Open(path, False))
            opened.SetupAfterOpenFromFile()

            ' Each value set becomes the string of its answer points, each rounded to two places
            ' by "0.##", so a value of 1.333 is shown as "1.33".
            Dim answerValues = Function(d As UDocumentView) ActiveSet(Of NumberLinesFractions)(d).ValueSets.
                Select(Function(v) String.Join(" ", v.Points.Where(Function(p) p.IsAnswerPoint).Select(Function(p) p.Value.ToString("0.##")))).ToList()
            Assert.Equal(answerValues(document), answerValues(opened))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub SquareRootRadicandsFrom10To99StayInTheRange()
        Dim roots = NewSet(Of Roots)("Roots")
        ' The range is set before `GenerateSet`, so every radicand is drawn from 10 to 99.
        roots.RangeLow = 10
        roots.RangeHigh = 99
        Workspace.ActiveDocument.GenerateSet()
        For Each valueSet As RootsValueSet In roots.ValueSets
            Assert.InRange(valueSet.Radicand, 10, 99)
        Next
    End Sub

    <Fact>
    Public Sub FractionNumberLinesInSixthsKeepTheirValuesWhenOpened()
        Dim lines = NewSet(Of NumberLinesFractions)("Number Lines - Fractions")
        lines.Denominator = 6
        Workspace.ActiveDocument.GenerateSet()
        For Each valueSet In lines.ValueSets
            For Each point In valueSet.Points
                ' Each point's value is the start plus its position in sixths, rounded to three
                ' places: a start of 1 and position 2 give 1.333.
                Assert.Equal(Decimal.Round(valueSet.StartPoint + point.Position / 6D, 3), point.Value)
            Next
        Next
        ' The values are compared as text, so the reopened set must keep their scale, not only
        ' their amounts.
        Dim shown = Function(s As NumberLinesFractions) s.ValueSets.SelectMany(Function(v) v.Points.Select(Function(p) p.Value.ToString())).ToList()
        Assert.Equal(shown(lines), shown(Reopen(Of NumberLinesFractions)()))
    End Sub

    ''' <summary>The editors have six boxes; an exercise of eight numbers is not edited and keeps them.</summary>
    <Theory>
    <InlineData("Circle the Numbers")>
    <InlineData("Ordering Numbers")>
    Public Sub EightNumbersAreNotEditedAndKept(listName As String)
        ' The variables are typed as Object because the two activities are different types.
        ' `NumbersPerExercise` and `EditItem` are therefore bound at run time.
        Dim activity As Object = NewSet(Of ExerciseSet)(listName)
        activity.NumbersPerExercise = 8
        Workspace.ActiveDocument.GenerateSet()
        Dim exercise As Object = activity.Items(0)
        ' The private `m_valueSet` is read by reflection on each call, so `before` and the later
        ' call return separate lists that can be compared.
        Dim numbers = Function() DirectCast(exercise.GetType().GetField("m_valueSet", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(exercise).Numbers, IEnumerable(Of Decimal)).ToList()
        Dim before = numbers()
        ' The message box is answered with OK, and `EditItem` must then report that nothing was
        ' edited.
        Answer("MessageBoxForm", DialogResult.OK)
        Assert.False(activity.EditItem(exercise))
        Assert.Equal(8, before.Count)
        Assert.Equal(before, numbers())
    End Sub

    <Fact>
    Public Sub CircleTheNumbersEditedKeepsOneLinePerNumber()
        Dim circle = NewSet(Of CircleNumbers)("Circle the Numbers")
        Dim exercise = DirectCast(circle.Items(0), CircleNumbersExercise)
        ' The editor is closed with its OK button, without changing anything.
        Answer("CircleNumbersEditor", Sub(f) DirectCast(f, CircleNumbersEditor).ButtonOk.PerformClick())
        Assert.True(circle.EditItem(exercise))
        ' The private `m_numberLines` must hold one line for each number of the exercise.
        Dim lines = DirectCast(GetType(CircleNumbersExercise).GetField("m_numberLines", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(exercise), Components.XLineCollection)
        Assert.Equal(circle.NumbersPerExercise, lines.Count)
    End Sub

End Class
