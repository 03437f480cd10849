Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Fractions

''' <summary>
''' Single activities, each through the activity as the main window adds it: generated, edited,
''' pasted, laid out on pages, and saved and opened again.
''' </summary>
Public Class SingleActivityTests
    Inherits DialogAnsweringTests

    ''' <summary>
    ''' Casts the document's active data element to the activity class the test names. A wrong type
    ''' argument throws InvalidCastException, so a test fails there rather than at an assertion.
    ''' </summary>
    Private Shared Function ActiveSet(Of T As ExerciseSet)(document As UDocumentView) As T
        Return DirectCast(ActiveElement(document), T)
    End Function

    ''' <summary>
    ''' Reads each exercise's answer text in item order, so comparing two of these lists checks both
    ''' the answers and their order. Cast throws if any item is not an Items.Exercise.
    ''' </summary>
    Private Shared Function Solutions(activity As ExerciseSet) As List(Of String)
        Return activity.Items.Cast(Of Items.Exercise)().Select(Function(e) e.AcquireStringSolution()).ToList()
    End Function

    ''' <summary>
    ''' Writes the activity the way a saved document holds it, into a string, so two activities can
    ''' be compared by their written XML and not by reference.
    ''' </summary>
    Private Shared Function ElementXml(activity As ExerciseSet) As String
        Dim text As New IO.StringWriter
        Using writer = Xml.XmlWriter.Create(text)
            ' The StringWriter is read only after the Using block ends. Disposing the XmlWriter
            ' flushes what it has buffered, so reading it earlier could return partial XML.
            activity.WriteElement(writer)
        End Using
        Return text.ToString()
    End Function

    <Fact>
    Public Sub FractionsAdditionOutsideLowestTermsKeepsTheCommonDenominator()
        Dim activity = NewSet(Of FractionsAddition)("Fractions Addition")
        activity.AnswerInLowestTerms = False
        activity.FractionGroups(0).Fractions(0) = New Fraction(3, 4, 0)
        activity.FractionGroups(0).Fractions(1) = New Fraction(3, 4, 0)
        ' The exercises are created after both fractions are set, so the first item comes from 3/4
        ' + 3/4 = 6/4. With lowest terms off, that is expected as 1 2/4 and not reduced to 1 1/2.
        activity.CreateExercises()
        Assert.Equal("1 2/4", DirectCast(activity.Items(0), FractionExercise).Solution.ToString())
    End Sub

    <Theory>
    <InlineData("Comparing Fractions")>
    <InlineData("Simplifying Fractions")>
    <InlineData("Mixed Numbers and Improper Fractions")>
    <InlineData("Fractions and Decimals")>
    <InlineData("Multiplication with Whole Numbers")>
    <InlineData("Division with Whole Numbers")>
    <InlineData("Mixed Operations with Fractions")>
    <InlineData("Equivalent Fractions")>
    <InlineData("Fraction Identification - Rectangles")>
    <InlineData("Number Problems")>
    <InlineData("Temperature Conversion")>
    Public Sub ReopenedActivityKeepsItsExercisesAndAnswers(listName As String)
        ' Each listed activity is added, saved, closed and opened again. Its written XML and its
        ' answer list must come back exactly as they were.
        Dim document = NewDocumentWith(listName)
        Dim activity = ActiveSet(Of ExerciseSet)(document)
        ' Both are taken before ReopenDocument, which closes this document. After that, only the
        ' reopened activity is compared against them.
        Dim xml = ElementXml(activity), answers = Solutions(activity)
        Dim opened = ActiveSet(Of ExerciseSet)(ReopenDocument())
        Assert.Equal(xml, ElementXml(opened))
        Assert.Equal(answers, Solutions(opened))
    End Sub

    <Fact>
    Public Sub EquivalentFractionsAreMultiplesOfTheirBase()
        Dim activity = NewSet(Of EquivalentFractions)("Equivalent Fractions")
        ' Every fraction in a value set must have a CardinalNumber of 0 and the same decimal value
        ' as the set's BaseFraction. For example, with a base of 1/2, fractions 2/4 and 3/6 both
        ' give 0.5.
        For Each valueSet As EquivalentFractionsValueSet In activity.ValueSets
            For Each fraction As Fraction In valueSet.Fractions
                Assert.Equal(0, fraction.CardinalNumber)
                Assert.Equal(valueSet.BaseFraction.ToDecimal(), fraction.ToDecimal())
            Next
        Next
    End Sub

    <Fact>
    Public Sub ShuffledInequalitiesReopenInTheirNewOrder()
        Dim document = NewDocumentWith("Inequalities")
        Dim activity = ActiveSet(Of Algebra.Inequalities)(document)
        Dim generated = Solutions(activity)
        ' A shuffle can leave the order unchanged by chance, so it repeats until the answers
        ' differ from the generated order. This needs at least two different answers in the set.
        Do
            document.ShuffleSet()
        Loop While Solutions(activity).SequenceEqual(generated)
        Dim shuffled = Solutions(activity)
        ' The reopened set must carry the shuffled order, not the order it was generated in.
        Assert.Equal(shuffled, Solutions(ActiveSet(Of Algebra.Inequalities)(ReopenDocument())))
    End Sub

    <Fact>
    Public Sub FactFamiliesEditorChangesTheFamily()
        Dim activity = NewSet(Of BasicNumberOperations.FactFamilies)("Fact Families")
        ' The handler writes 7 and 8 only when both boxes are enabled, and confirms with OK either
        ' way. The assertion after it therefore expects both boxes to be enabled for the first
        ' item.
        Answer("FactFamiliesEditor", Sub(f)
                                         Dim editor = DirectCast(f, BasicNumberOperations.FactFamiliesEditor)
                                         If editor.TextBox1.Enabled AndAlso editor.TextBox2.Enabled Then
                                             editor.TextBox1.Text = "7"
                                             editor.TextBox2.Text = "8"
                                         End If
                                         editor.DialogResult = DialogResult.OK
                                     End Sub)
        ' EditItem shows the editor. The timer set up by Answer acts on it while it is open, and
        ' True means the edit was accepted.
        Assert.True(activity.EditItem(activity.Items(0)))
        Assert.Equal({7, 8}, {activity.ValueSets(0).Value1, activity.ValueSets(0).Value2})
    End Sub

    <Theory>
    <InlineData("Bar Graphs")>
    <InlineData("Line Graphs")>
    <InlineData("XY Graphs")>
    Public Sub GraphPaperIsGraphSizeAcross(listName As String)
        Dim document = NewDocumentWith(listName)
        document.GenerateSet()
        ' The default graph size is 300 hundredths of an inch; the labels and number add a little.
        For Each exercise As Items.Exercise In ActiveSet(Of ExerciseSet)(document).Items
            ' The bounds check each exercise's outer width against the graph size. Anything
            ' narrower than the bare graph, or more than 100 wider, fails.
            Assert.InRange(exercise.OuterWidth, 300, 400)
        Next
    End Sub

    <Fact>
    Public Sub ThermometersToShadeAreLaidOut()
        Dim document = NewDocumentWith("Reading Thermometers")
        Dim activity = ActiveSet(Of Measurement.ReadingThermometers)(document)
        ' The task is changed before GenerateSet, so the new exercises are built for shading.
        activity.Task = Measurement.ReadingThermometersActivityEnumeration.ShadeShow
        document.GenerateSet()
        ' Requires the generated set to have been laid out on at least the first page. The key
        ' color change then runs over that layout, and the test only requires it not to throw.
        Assert.NotEmpty(document.DocumentPages.Pages(0).SectionSegments)
        document.ApplyKeyColorChange(Color.Blue)
    End Sub

    <Theory>
    <InlineData("Metric Conversion")>
    <InlineData("Time Conversions")>
    <InlineData("US Weights and Measures")>
    Public Sub ConversionsNameTheUnitToConvertTo(listName As String)
        Dim document = NewDocumentWith(listName)
        document.GenerateSet()
        ' The loop variable's type makes each item cast to ConversionExercise, so a set holding
        ' any other item type fails here.
        For Each exercise As ConversionExercise In ActiveSet(Of ExerciseSet)(document).Items
            ' "68 km = ____ mi" on the worksheet, "42.25 mi" on the key; "96 oz = ____ lb ____ oz".
            Dim answer() As String = exercise.AcquireStringSolution().Split(" "c)
            ' The second word of the solution is its unit, such as "mi" in "42.25 mi". The blank's
            ' first non-empty word must be that same unit, so the worksheet names the unit to
            ' convert to.
            Assert.Equal(answer(1), exercise.BlankAnswer.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(0))
            ' The blank holds no digits, so it never shows any part of the number to find.
            Assert.DoesNotContain(exercise.BlankAnswer, AddressOf Char.IsDigit)
            ' For US measures the leading number may not be 0. That rules out an answer such as "0
            ' lb 5 oz" where ounces alone would do.
            If listName = "US Weights and Measures" Then Assert.NotEqual("0", answer(0))
        Next
    End Sub

    <Fact>
    Public Sub ReopenedSpinnersKeepTheirSectorsOnUpdate()
        Dim document = NewDocumentWith("Probability Spinner")
        ' Each spinner's HitValues are joined into one string, so the lists compare by content
        ' before and after reopening.
        Dim sectors = ActiveSet(Of Probability.Spinners)(document).ValueSets.Select(Function(v) String.Join(",", v.HitValues)).ToList()
        Dim opened = ActiveSet(Of Probability.Spinners)(ReopenDocument())
        ' An update on the reopened set must leave the saved sectors as they were.
        opened.ExerciseSetUpdate()
        Assert.Equal(sectors, opened.ValueSets.Select(Function(v) String.Join(",", v.HitValues)).ToList())
    End Sub

    <Fact>
    Public Sub ReopenedMagicSquaresKeepTheirClues()
        Dim document = NewDocumentWith("Magic Squares")
        ' Each magic square becomes a comma-joined list of its numbers' IsHint flags. The lists
        ' compare square by square, so the clue positions must survive the save and open.
        Dim clues = Function(activity As MagicSquares) activity.ValueSets.Select(Function(v) String.Join(",", v.Numbers.Select(Function(n) n.IsHint))).ToList()
        Dim generated = clues(ActiveSet(Of MagicSquares)(document))
        Assert.Equal(generated, clues(ActiveSet(Of MagicSquares)(ReopenDocument())))
    End Sub

    <Fact>
    Public Sub MultiplicationBoxesAreNotCountedAsRepeats()
        Dim document = NewDocumentWith("Multiplication Box")
        Dim activity = ActiveSet(Of Puzzles.MultiplicationBox)(document)
        ' Four exercises are generated, and DuplicateCount must stay 0 for them.
        activity.NumberOfExercises = 4
        document.GenerateSet()
        Assert.Equal(0, activity.DuplicateCount)
    End Sub

    <Fact>
    Public Sub TimePassagesReachesHoursRangeHigh()
        Dim document = NewDocumentWith("Time Passages")
        Dim activity = ActiveSet(Of TimePassages)(document)
        ' With the range set to 2 and 3, every NextHours must fall between them and at least one
        ' must be 3. This shows the upper bound is reached.
        activity.RangeLow = 2
        activity.RangeHigh = 3
        document.GenerateSet()
        Assert.Contains(3, activity.ValueSets.Select(Function(v) v.NextHours))
        Assert.All(activity.ValueSets, Sub(v) Assert.InRange(v.NextHours, 2, 3))
    End Sub

    <Fact>
    Public Sub ReopenedInequalitiesKeepTheReversedSymbolsOfTheirAnswers()
        Dim activity = NewSet(Of Algebra.Inequalities)("Inequalities")
        ' Subtraction is chosen and the set regenerated before the answers are taken. The reopened
        ' set must give the same answer strings in the same order.
        activity.Operation = Algebra.InequalitiesOperationsEnumeration.Subtraction
        activity.ExerciseSetGenerate()
        Dim answers = Solutions(activity)
        Assert.Equal(answers, Solutions(Reopen(Of Algebra.Inequalities)()))
    End Sub

    <Fact>
    Public Sub SimplifyingEquivalentFractionsFromRangeLowOneAreAllScaled()
        Dim document = NewDocumentWith("Simplifying Fractions")
        Dim activity = ActiveSet(Of SimplifyingFractions)(document)
        ' Equivalent fractions on, with only the denominator 7 and a range of 1 to 1, narrows
        ' generation to one case that the assertion below can check.
        activity.EquivalentFractions = True
        activity.Denominators = "7"
        activity.RangeLow = 1
        activity.RangeHigh = 1
        document.GenerateSet()
        ' The multiplier is at least 2, so sevenths always show as fourteenths.
        Assert.All(activity.Items.Cast(Of SimplifyingFractionsExercise)(), Sub(e) Assert.Equal(14L, e.Fraction.Denominator))
    End Sub

    <Fact>
    Public Sub FractionsAdditionEditorRefusesADenominatorOfTwoZeros()
        Dim activity = NewSet(Of FractionsAddition)("Fractions Addition")
        Dim refused As Boolean
        ' The editor gets a denominator of "00" and OK.
        Answer("FractionsAdditionEditor", Sub(f)
                                              DirectCast(f, FractionsAdditionEditor).txtDen1.Text = "00"
                                              f.DialogResult = DialogResult.OK
                                          End Sub)
        ' The editor is expected to refuse with a message box. This handler records the refusal,
        ' closes the box, and sets up a Cancel for the editor that is still open, so EditItem
        ' returns False.
        Answer("MessageBoxForm", Sub(m)
                                     refused = True
                                     m.DialogResult = DialogResult.OK
                                     ' This is a new timer, so its Tag check lets it act on the
                                     ' same editor form that the first handler already marked with
                                     ' its own timer.
                                     Answer("FractionsAdditionEditor", DialogResult.Cancel)
                                 End Sub)
        Assert.False(activity.EditItem(activity.Items(0)))
        Assert.True(refused)
    End Sub

    <Fact>
    Public Sub PastedPolygonsKeepTheirOwnShapeSelection()
        Dim document = NewDocumentWith("Polygons")
        Dim original = ActiveSet(Of Geometry.Polygons)(document)
        ' Counts the original's active polygons before the paste, so the count can be checked
        ' again after the pasted copy is edited.
        Dim active = original.PolygonItems.Cast(Of Geometry.PolygonItem)().Count(Function(p) p.Active)
        ' Copying the active set and pasting it after adds a second Polygons set, which becomes
        ' the active element.
        document.PasteObject(document.CopyActiveObject(), Enumerations.PastePositionEnumeration.PasteAfter)
        Dim pasted = ActiveSet(Of Geometry.Polygons)(document)
        Assert.NotSame(original, pasted)
        Answer("PolygonSelector", Sub(f)
                                      Dim list = DirectCast(f, PolygonSelector).CheckListValues
                                      For i = 0 To list.Items.Count - 1
                                          ' Only the first polygon is left checked, so the edited
                                          ' set must end up with exactly one active polygon.
                                          list.SetItemChecked(i, i = 0)
                                      Next
                                      f.DialogResult = DialogResult.OK
                                  End Sub)
        Assert.True(pasted.EditElement1())
        Assert.Equal(1, pasted.PolygonItems.Cast(Of Geometry.PolygonItem)().Count(Function(p) p.Active))
        ' The original's count must be unchanged, which shows the pasted set does not share its
        ' polygon items.
        Assert.Equal(active, original.PolygonItems.Cast(Of Geometry.PolygonItem)().Count(Function(p) p.Active))
    End Sub

    <Fact>
    Public Sub MeasuringRectanglesEditWithABlankHeightChangesNothing()
        Dim activity = NewSet(Of Geometry.MeasuringRectangles)("Measuring Rectangles")
        Dim height = activity.ValueSets(0).BaseHeight
        Answer("MeasuringRectanglesEditor", Sub(f)
                                                ' A blank height with OK must be refused. EditItem
                                                ' returns False and the first value set keeps its
                                                ' BaseHeight.
                                                DirectCast(f, Geometry.MeasuringRectanglesEditor).TextBox2.Text = ""
                                                f.DialogResult = DialogResult.OK
                                            End Sub)
        Assert.False(activity.EditItem(activity.Items(0)))
        Assert.Equal(height, activity.ValueSets(0).BaseHeight)
    End Sub

    <Theory>
    <InlineData("Make a Line Graph")>
    <InlineData("Make a Bar Graph")>
    Public Sub APastedGraphKeepsItsOwnProgressions(listName As String)
        Dim document = NewDocumentWith(listName)
        ' The element is typed as Object, so GraphProgressions is reached late-bound. This lets
        ' one theory cover both graph activities.
        Dim original As Object = ActiveElement(document)
        document.PasteObject(document.CopyActiveObject(), Enumerations.PastePositionEnumeration.PasteAfter)
        Dim pasted As Object = ActiveElement(document)
        Assert.NotSame(original, pasted)
        Dim random As Boolean = original.GraphProgressions.Random
        ' Flips the pasted set's flag. If both sets held one shared GraphProgressions object, the
        ' original's flag would flip too.
        pasted.GraphProgressions.Random = Not random
        Assert.Equal(random, original.GraphProgressions.Random)
    End Sub

    <Fact>
    Public Sub EditingAPastedOrderingNumbersSetLeavesTheOriginalsNumbers()
        Dim document = NewDocumentWith("Ordering Numbers")
        Dim original = ActiveSet(Of OrderingNumbers)(document)
        ' ToList takes a copy now, so later changes to the original's collection cannot alter what
        ' the assertion compares.
        Dim numbers = original.ValueSets(0).Numbers.ToList()
        document.PasteObject(document.CopyActiveObject(), Enumerations.PastePositionEnumeration.PasteAfter)
        Dim pasted = ActiveSet(Of OrderingNumbers)(document)
        Assert.NotSame(original, pasted)
        Answer("OrderingNumbersEditor", Sub(f)
                                            ' The pasted set's first number is changed to 123 and
                                            ' accepted. The original's numbers must still match
                                            ' the copy taken before the paste.
                                            DirectCast(f, OrderingNumbersEditor).TextBoxArray(0).Text = "123"
                                            f.DialogResult = DialogResult.OK
                                        End Sub)
        Assert.True(pasted.EditItem(pasted.Items(0)))
        Assert.Equal(numbers, original.ValueSets(0).Numbers.ToList())
    End Sub

    <Theory>
    <InlineData("Equivalent Fractions", "EquivalentFractionsEditor")>
    <InlineData("Fractions and Decimals", "FractionsDecimalsEditor")>
    <InlineData("Percent and Decimals", "PercentDecimalsEditor")>
    <InlineData("Associative Property", "AssociativePropertyEditor")>
    <InlineData("Fraction Identification - Grids", "FractionGridsEditor")>
    <InlineData("Multiplication with Whole Numbers", "MultiplicationXWholeNumbersEditor")>
    <InlineData("Fraction Identification - Rectangles", "FractionRectanglesEditor")>
    Public Sub EditingAPastedSetsExerciseLeavesTheOriginalsValues(listName As String, editorName As String)
        Dim document = NewDocumentWith(listName)
        Dim original = ActiveSet(Of ExerciseSet)(document)
        ' Splits the written XML at "<ValueSets" and keeps what follows, so the comparison covers
        ' the value sets but not the element's opening attributes. Index 1 throws if the activity
        ' writes no such element.
        Dim valueSets = Function() ElementXml(original).Split({"<ValueSets"}, StringSplitOptions.None)(1)
        Dim saved = valueSets()
        document.PasteObject(document.CopyActiveObject(), Enumerations.PastePositionEnumeration.PasteAfter)
        Dim pasted = ActiveSet(Of ExerciseSet)(document)
        Answer(editorName, Sub(f)
                               ' The first number becomes 1, or 2 where it was 1; a whole percent's 0/0 becomes 1/9.
                               Dim boxes = AllControls(f).OfType(Of TextBox)().ToList()
                               ' Takes the first box with one of the three names these editors use
                               ' for their first number. First throws if an editor has none of
                               ' them.
                               Dim box = boxes.First(Function(b) {"txtNum1", "txtNum", "TextBox1"}.Contains(b.Name))
                               box.Text = If(box.Text = "1", "2", "1")
                               ' Val reads an empty box, "0" and "00" all as 0. Any denominator
                               ' box reading 0 gets 9, so the edit is not refused for a zero
                               ' denominator.
                               For Each denominator In boxes.Where(Function(b) b.Name.StartsWith("txtDen") AndAlso Val(b.Text) = 0)
                                   denominator.Text = "9"
                               Next
                               f.DialogResult = DialogResult.OK
                           End Sub)
        Assert.True(pasted.EditItem(pasted.Items(0)))
        ' Editing the pasted copy must leave the original's written value sets unchanged.
        Assert.Equal(saved, valueSets())
    End Sub

    <Fact>
    Public Sub PercentDecimalsEditorRefusesADenominatorOfZeros()
        Dim activity = NewSet(Of PercentDecimals)("Percent and Decimals")
        Dim percent = activity.ValueSets(0).Percent
        Answer("PercentDecimalsEditor", Sub(f)
                                            ' "00" as the denominator must be refused. The message
                                            ' box is closed, a Cancel is set up for the editor
                                            ' still open, and EditItem returns False.
                                            DirectCast(f, PercentDecimalsEditor).txtDen1.Text = "00"
                                            f.DialogResult = DialogResult.OK
                                        End Sub)
        Answer("MessageBoxForm", Sub(f)
                                     f.DialogResult = DialogResult.OK
                                     Answer("PercentDecimalsEditor", DialogResult.Cancel)
                                 End Sub)
        Assert.False(activity.EditItem(activity.Items(0)))
        ' Assert.Same requires the very Percent object held before the edit, so a refused edit
        ' must not replace it, even with an equal value.
        Assert.Same(percent, activity.ValueSets(0).Percent)
    End Sub

    <Fact>
    Public Sub AnEditedOrderingNumbersExerciseKeepsOneAnswerLinePerNumber()
        Dim activity = NewSet(Of OrderingNumbers)("Ordering Numbers")
        ' OK without any change still has to be accepted and rebuild the exercise.
        Answer("OrderingNumbersEditor", DialogResult.OK)
        Assert.True(activity.EditItem(activity.Items(0)))
        ' Reads the private m_answerLines field by reflection. GetField returns Nothing if that
        ' field is absent, and GetValue then throws.
        Dim lines = GetType(OrderingNumbersExercise).GetField("m_answerLines", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The exercise must hold one answer line per ordered number, no more and no fewer, after
        ' the edit.
        Assert.Equal(activity.ValueSets(0).OrderedNumbers.Count, DirectCast(lines.GetValue(activity.Items(0)), Components.XLineCollection).Count)
    End Sub

End Class
