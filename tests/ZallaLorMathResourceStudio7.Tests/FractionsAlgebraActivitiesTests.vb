Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Fractions

''' <summary>
''' Fractions, percent, ratio and algebra activities as the main window makes them: added to a
''' document by their list name, generated and laid out.
''' </summary>
Public Class FractionsAlgebraActivitiesTests

    ''' <summary>
    ''' Unlike the Factors helper, this does not call GenerateSet. The tests rely on adding the
    ''' activity to generate its exercises.
    ''' </summary>
    Private Shared Function AddActivity(listName As String) As ExerciseSet
        Dim workspace As FormWorkspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        workspace.NewDocument()
        Dim document As UDocumentView = workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet)
    End Function

    <Theory>
    <InlineData("Fractions Addition")>
    <InlineData("Fractions Subtraction")>
    <InlineData("Fractions Multiplication")>
    <InlineData("Fractions Division")>
    <InlineData("Comparing Fractions")>
    <InlineData("Ordering Fractional Values")>
    <InlineData("Simplifying Fractions")>
    <InlineData("Fractions: Multiple Operations")>
    <InlineData("Mixed Numbers and Improper Fractions")>
    <InlineData("Fractions and Decimals")>
    <InlineData("Fraction Identification - Rectangles")>
    <InlineData("Fraction Identification - Grids")>
    <InlineData("Multiplication with Whole Numbers")>
    <InlineData("Division with Whole Numbers")>
    <InlineData("Equivalent Fractions")>
    <InlineData("Mixed Operations with Fractions")>
    <InlineData("Percent of Numbers - Basic")>
    <InlineData("Percent of Numbers - Advanced")>
    <InlineData("Ratio Conversions")>
    <InlineData("Percent and Decimals")>
    <InlineData("Equations: Single Variable (One Side)")>
    <InlineData("Equations: Defined Variable")>
    <InlineData("Pre-Algebra Equations: One Side")>
    <InlineData("Pre-Algebra Equations: Two Sides")>
    <InlineData("Number Problems")>
    <InlineData("Inequalities")>
    <InlineData("Simplifying Expressions")>
    Public Sub ActivityGeneratesItsExercises(listName As String)
        Dim activity = AddActivity(listName)
        ' One item per exercise the activity asks for.
        Assert.Equal(activity.NumberOfExercises, activity.Items.Count)
    End Sub

    <Fact>
    Public Sub FractionsAnswersAreTheOperationsOfTheirFractions()
        For Each listName In {"Fractions Addition", "Fractions Subtraction", "Fractions Multiplication", "Fractions Division"}
            Dim activity = DirectCast(AddActivity(listName), FractionsOperations)
            For Each exercise As FractionExercise In activity.Items
                Dim f1 = exercise.FractionValueGroup.Fractions(0)
                Dim f2 = exercise.FractionValueGroup.Fractions(1)
                Dim expected As Fraction
                Select Case listName
                    Case "Fractions Addition" : expected = f1 + f2
                    Case "Fractions Subtraction" : expected = f1 - f2
                    Case "Fractions Multiplication" : expected = f1 * f2
                    Case Else : expected = f1 / f2
                End Select
                ' The solution text is parsed back into a Fraction, so its value can be compared
                ' with the one computed here.
                Dim answer As New Fraction(exercise.Solution)
                ' Values are compared as decimals, so 2/4 and 1/2 count as equal.
                Assert.Equal(expected.ToDecimal(), answer.ToDecimal())
                ' Subtraction answers must never be negative.
                If listName = "Fractions Subtraction" Then Assert.True(answer.ToDecimal() >= 0)
                ' A mixed-number answer keeps a proper fractional part. An answer held as
                ' numerator 5 over denominator 4 would fail. A denominator of 0 is skipped.
                If answer.Denominator <> 0 Then Assert.True(answer.Numerator < answer.Denominator, listName & " answer as a mixed number")
            Next
        Next
    End Sub

    <Fact>
    Public Sub FractionsDivisionOptionsAndFractionsSurviveXml()
        Dim activity = DirectCast(AddActivity("Fractions Division"), FractionsDivision)
        ' Non-default options, so the round trip below can show they were written and read back
        ' rather than defaulted.
        activity.Divisor.Denominators = "7|9"
        activity.AnswerAsMixedNumber = False
        Dim text As New IO.StringWriter
        Using writer = Xml.XmlWriter.Create(text)
            activity.WriteElement(writer)
        End Using
        ' The written XML is parsed again, and the navigator starts at the document root.
        Dim navigator = New Xml.XPath.XPathDocument(New IO.StringReader(text.ToString())).CreateNavigator()
        Dim iterator = navigator.SelectChildren(Xml.XPath.XPathNodeType.Element)
        ' MoveNext puts the iterator on the activity's element. ReadElement needs the iterator
        ' positioned there.
        iterator.MoveNext()

        ' A fresh instance, so every asserted value can only come from the XML.
        Dim opened As New FractionsDivision
        opened.ReadElement(iterator)
        Assert.Equal("7|9", opened.Divisor.Denominators)
        Assert.False(opened.AnswerAsMixedNumber)
        ' Each fraction pair is compared as "first:second" text, group by group and in order.
        Assert.Equal(activity.FractionGroups.Select(Function(g) g.Fractions(0).ToString() & ":" & g.Fractions(1).ToString()),
                     opened.FractionGroups.Select(Function(g) g.Fractions(0).ToString() & ":" & g.Fractions(1).ToString()))
    End Sub

    ''' <summary>Copy and Paste After, then the pasted set's cardinal range is changed: the original keeps its own.</summary>
    <Theory>
    <InlineData("Fractions Subtraction", "Minuend")>
    <InlineData("Fractions Multiplication", "Factor1")>
    <InlineData("Fractions: Multiple Operations", "FractionProperties1")>
    <InlineData("Fractions Addition", "Addend1")>
    <InlineData("Fractions Addition", "Addend2")>
    <InlineData("Fractions Division", "Dividend")>
    <InlineData("Word Problems: Fractions Addition", "Addend1")>
    <InlineData("Word Problems: Fractions Division", "Dividend")>
    Public Sub APastedSetKeepsItsOwnCardinalNumbers(listName As String, operand As String)
        ' The return value is not needed here. This call only makes the activity the active
        ' element of a new document.
        AddActivity(listName)
        Dim document As UDocumentView = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace.ActiveDocument
        Dim original As Object = document.AcquireActiveDataSection().AcquireActiveDataElement()
        ' Pasting after the copied element makes the pasted set the active element.
        document.PasteObject(document.CopyActiveObject(), Enumerations.PastePositionEnumeration.PasteAfter)
        Dim pasted As Object = document.AcquireActiveDataSection().AcquireActiveDataElement()
        Assert.NotSame(original, pasted)
        ' CallByName reads the operand property named in the data. CardinalNumbers and RangeHigh
        ' are then reached late-bound.
        Dim range As Integer = CallByName(original, operand, CallType.Get).CardinalNumbers.RangeHigh
        CallByName(pasted, operand, CallType.Get).CardinalNumbers.RangeHigh = range + 10
        ' The original's range is unchanged, which shows the paste did not share the operand's
        ' CardinalNumbers with the original.
        Assert.Equal(range, CallByName(original, operand, CallType.Get).CardinalNumbers.RangeHigh)
    End Sub

    <Fact>
    Public Sub PercentDecimalsAnswersAreTheHundredths()
        Dim activity = DirectCast(AddActivity("Percent and Decimals"), PercentDecimals)
        For Each valueSet As PercentDecimalsValueSet In activity.ValueSets
            ' For example, a percent of 37.5 gives 0.375, rounded to MaxDecimalPlaces.
            ' Decimal.Round rounds midpoints to even by default.
            Assert.Equal(Decimal.Round(valueSet.Percent.ToDecimal() / 100D, valueSet.MaxDecimalPlaces), valueSet.DecimalValue)
        Next
    End Sub

    <Fact>
    Public Sub AVariableAfterANumberIsAlsoMultipliedByTheNextGroup()
        Dim expression As New Algebra.EquationsDefinedVariableExpression
        ' 3, then a variable whose component text is "4", then (5). Each term multiplies the next:
        ' 3 × 4 × 5 = 60.
        For Each component In {New Algebra.ParseComponent(Algebra.AlgebraComponentTypeEnumeration.NumberInteger, "3"),
                               New Algebra.ParseComponent(Algebra.AlgebraComponentTypeEnumeration.Variable, "4"),
                               New Algebra.ParseComponent(Algebra.AlgebraComponentTypeEnumeration.LeftParenthesis, "("),
                               New Algebra.ParseComponent(Algebra.AlgebraComponentTypeEnumeration.NumberInteger, "5"),
                               New Algebra.ParseComponent(Algebra.AlgebraComponentTypeEnumeration.RightParenthesis, ")")}
            expression.ParseComponents.Add(component)
        Next
        ' The parse value is set before the solution is calculated.
        expression.SetParseValue()
        Assert.True(expression.CalculateSolution())
        Assert.Equal(60D, expression.SolutionValue)
    End Sub

    <Theory>
    <InlineData(GetType(Algebra.EquationsExpression))>
    <InlineData(GetType(Algebra.EquationsDefinedVariableExpression))>
    <InlineData(GetType(Algebra.SimplifyExpression))>
    Public Sub TwoFractionsShowEachTheirOwnNumeratorOnce(expressionType As Type)
        ' Declared as Object so ParseComponents, SetDisplayValue and DisplayGroups are reached
        ' late-bound on each of the three types.
        Dim expression As Object = Activator.CreateInstance(expressionType)
        For Each part In "{3}/{4}+{5}/{6}"
            ' Digits keep this default type. Only the four symbol characters are given another
            ' one.
            Dim type = Algebra.AlgebraComponentTypeEnumeration.NumberInteger
            Select Case part
                Case "{"c : type = Algebra.AlgebraComponentTypeEnumeration.LeftCurlyBrace
                Case "}"c : type = Algebra.AlgebraComponentTypeEnumeration.RightCurlyBrace
                Case "/"c : type = Algebra.AlgebraComponentTypeEnumeration.SymbolDivision
                Case "+"c : type = Algebra.AlgebraComponentTypeEnumeration.SymbolAddition
            End Select
            expression.ParseComponents.Add(New Algebra.ParseComponent(type, part))
        Next
        expression.SetDisplayValue()
        Dim shown As New List(Of String)
        For Each group As Algebra.ComponentGroup In expression.DisplayGroups
            Dim text = Function(components As IEnumerable(Of Algebra.DisplayComponent)) String.Concat(components.Select(Function(c) c.Value))
            ' Each group is shown as its non-fractional text, then its numerator, a bar, and its
            ' denominator.
            shown.Add(text(group.NonFractionalComponents) & text(group.NumeratorComponents) & "|" & text(group.DenominatorComponents))
        Next
        ' Three groups. Each numerator appears once, and the "+" group has no denominator.
        Assert.Equal({"3|4", "+|", "5|6"}, shown)
    End Sub

    ''' <summary>Ratio Conversions with one value in its range: every exercise still holds all its conversions.</summary>
    <Fact>
    Public Sub RatioConversionsWithOneValueInTheRangeFillEveryConversion()
        Dim activity = DirectCast(AddActivity("Ratio Conversions"), RatioPercent.RatioConversions)
        ' Low and high are both 5, so the range holds one value.
        activity.RangeLow = 5
        activity.RangeHigh = 5
        activity.NumberOfConversions = 3
        activity.ExerciseSetGenerate()
        For Each valueSet As RatioPercent.RatioConversionsValueSet In activity.ValueSets
            ' Even with only one value to choose from, each exercise still has all 3 conversions.
            Assert.Equal(3, valueSet.RatioValues.Count)
        Next
    End Sub

End Class
