Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Numeration and number-concept activities added to a document as the main window adds them.
''' </summary>
Public Class NumerationActivitiesTests

    Private Shared Function AddSet(listName As String) As UDocumentView
        ' The project's default FormWorkspace instance is used, so every call adds a new document
        ' to the same workspace and makes it the active one.
        Dim workspace As FormWorkspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        workspace.NewDocument()
        Dim document As UDocumentView = workspace.ActiveDocument
        ' Unlike the helper in the number-operations tests, this takes the name shown in the main
        ' window's list, such as "Roman Numerals", not a class name.
        document.AddExerciseSetElement(listName, True, True)
        document.GenerateSet()
        Return document
    End Function

    Private Shared Function ActiveSet(Of T As ExerciseSet)(document As UDocumentView) As T
        ' The active element of the active section is the set just added. The cast throws if it is
        ' some other element type.
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), T)
    End Function

    <Fact>
    Public Sub RomanNumeralsAnswersConvertTheQuestions()
        Dim romanSet = ActiveSet(Of RomanNumerals)(AddSet("Roman Numerals"))
        Assert.Equal(romanSet.NumberOfExercises, romanSet.Items.Count)
        For Each valueSet As RomanNumeralsValueSet In romanSet.ValueSets
            ' Each question is the number as plain text. The answer is its Roman form, and it must
            ' also appear in the set's answer bank.
            Assert.Equal(CStr(valueSet.NumericValue), valueSet.Question)
            Assert.Equal(MyMath.Utilities.ConvertToRoman(valueSet.NumericValue), valueSet.Answer)
            Assert.Contains(valueSet.Answer, romanSet.AnswerBank.Answers)
        Next
    End Sub

    <Fact>
    Public Sub RomanNumeralsSavedAndOpenedKeepTheirValues()
        Dim document = AddSet("Roman Numerals")
        ' Formatting the GUID with "N" gives 32 hex digits with no hyphens, so each run gets a
        ' fresh file name.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Assert.True(document.Save())
            Dim opened As New UDocumentView With {.FileName = "Opened", .FilePath = path, .OpeningSavedDocument = True}
            ' The document is opened into a separate view, so the comparison below reads values
            ' loaded from the file, not the ones already in memory.
            Assert.True(opened.Open(path, False))
            opened.SetupAfterOpenFromFile()

            ' Each value set becomes "Question=Answer", and the lists are compared in order.
            Dim before = ActiveSet(Of RomanNumerals)(document).ValueSets.Select(Function(v) v.Question & "=" & v.Answer).ToList()
            Dim after = ActiveSet(Of RomanNumerals)(opened).ValueSets.Select(Function(v) v.Question & "=" & v.Answer).ToList()
            Assert.Equal(before, after)
        Finally
            ' The file is deleted in Finally, so it is removed even when an assertion fails.
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub MeanIsTheAverageAndRangeTheSpread()
        Dim meanSet = ActiveSet(Of MeanMedianMode)(AddSet("Mean Median Mode Range"))
        meanSet.OperationType = MeanMedianModeEnumerations.Mean Or MeanMedianModeEnumerations.Range
        ' The set is generated again so its elements follow the new OperationType.
        meanSet.ExerciseSetGenerate()
        For Each valueSet As MeanMedianModeValueSet In meanSet.ValueSets
            Dim numbers = valueSet.Numbers
            ' The mean is rounded to 2 places and formatted with "#,0.##". For example, 1, 2, 2
            ' gives 5/3 → "1.67", and 4, 6 gives "5". The range of 9 and 2 gives "7".
            Dim mean = Decimal.Round(numbers.Sum() / numbers.Count, 2)
            Assert.Equal(mean.ToString("#,0.##"), valueSet.Elements.First(Function(e) e.Label = "Mean").Value)
            Assert.Equal((numbers.Max() - numbers.Min()).ToString("#,0.##"), valueSet.Elements.First(Function(e) e.Label = "Range").Value)
        Next
    End Sub

    <Fact>
    Public Sub ExpandedNotationWordsGiveThousandthsInThePlural()
        Dim expanded = ActiveSet(Of ExpandedNotation)(AddSet("Expanded Notation"))
        expanded.Task = "Standard to Words"
        expanded.ValueSets(0).Number = 0.125D
        ' The number is set directly, and the solution is then expected to be rebuilt from 0.125.
        ' One hundred twenty-five thousandths must take the plural.
        expanded.ExerciseSetUpdateSecondary()
        Assert.Equal("one hundred twenty-five thousandths", expanded.ValueSets(0).Solution)
    End Sub

End Class
