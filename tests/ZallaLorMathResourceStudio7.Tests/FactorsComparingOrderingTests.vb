Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Factors, Comparing Numbers and Ordering Numbers, added to a document as the main window adds them.
''' </summary>
Public Class FactorsComparingOrderingTests

    ''' <summary>
    ''' Adds an activity to a new document the way the main window does, then generates it.
    ''' DirectCast throws when the list name makes an activity of another type than T.
    ''' </summary>
    Private Shared Function AddSet(Of T As ExerciseSet)(listName As String) As T
        Dim workspace As FormWorkspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        workspace.NewDocument()
        Dim document As UDocumentView = workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        document.GenerateSet()
        ' The element that was just added is the document's active element.
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), T)
    End Function

    <Fact>
    Public Sub FactorsAnswersAreAllTheDivisorsOfTheNumber()
        Dim factorsSet = AddSet(Of Factors)("Factors")
        Assert.Equal(factorsSet.NumberOfExercises, factorsSet.Items.Count)
        For Each valueSet As NumberQuestionValueSet In factorsSet.ValueSets
            Dim n = valueSet.Value1
            ' Every divisor of n from 1 up, in ascending order. For n = 12 that is 1, 2, 3, 4, 6,
            ' 12.
            Dim expected = Enumerable.Range(1, n).Where(Function(d) n Mod d = 0).ToList()
            ' The answer is split on commas and trimmed, so "1, 2, 3, 4, 6, 12" matches. Order
            ' counts, because Assert.Equal compares the sequences item by item.
            Dim listed = valueSet.Answer.Split(","c).Select(Function(s) CInt(s.Trim())).ToList()
            Assert.Equal(expected, listed)
            ' Each answer must also appear in the set's answer bank.
            Assert.Contains(valueSet.Answer, factorsSet.AnswerBank.Answers)
        Next
    End Sub

    <Fact>
    Public Sub ComparingNumbersSignMatchesTheValues()
        Dim comparingSet = AddSet(Of ComparingNumbers)("Comparing Numbers")
        For Each valueSet As NumberQuestionValueSet In comparingSet.ValueSets
            ' For example, Value1 = 7 and Value2 = 3 give ">". Equal values give "=".
            Dim expected = If(valueSet.Value1 > valueSet.Value2, ">", If(valueSet.Value1 < valueSet.Value2, "<", "="))
            Assert.Equal(expected, valueSet.Answer)
        Next
    End Sub

    <Fact>
    Public Sub OrderingNumbersAnswerIsTheNumbersSorted()
        Dim orderingSet = AddSet(Of OrderingNumbers)("Ordering Numbers")
        orderingSet.Order = OrderingNumbersOrderEnumeration.GreatestToLeast
        ' The order is set after generation, so the set is updated before its value sets are
        ' checked.
        orderingSet.ExerciseSetUpdate()
        Assert.Equal(orderingSet.NumberOfExercises, orderingSet.Items.Count)
        For Each valueSet As OrderingNumbersValueSet In orderingSet.ValueSets
            Assert.Equal(orderingSet.NumbersPerExercise, valueSet.Numbers.Count)
            ' Sorted greatest first. For example, 3, 9, 1 must be ordered as 9, 3, 1.
            Assert.Equal(valueSet.Numbers.OrderByDescending(Function(n) n).ToList(), valueSet.OrderedNumbers.ToList())
        Next
    End Sub

End Class
