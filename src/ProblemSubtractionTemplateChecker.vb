''' <summary>
''' A form that previews one subtraction word problem from the template text. CheckTemplate hands
''' the template to PreviewTemplate, which draws random names, an object, whole numbers and
''' fractions for the minuend and subtrahend. It retries until the subtrahend is below the minuend,
''' applies any fixed fractions written into the &lt;min and &lt;sub tags, and gets the answer from
''' CalculateSolution. It then writes the problem text and answer line into TextBoxCheck. The three
''' answer-format flags and NoRegrouping steer both the number drawing and the answer's shape.
''' </summary>
Public Class ProblemSubtractionTemplateChecker
    Inherits ProblemTemplateChecker

    ''' <summary>
    ''' When True, the subtrahend reuses the minuend's denominator instead of drawing its own from
    ''' Subtrahend.Denominators.
    ''' </summary>
    Public Property CommonDenominators As Boolean = True
    Public Property AnswersInLowestTerms As Boolean = True
    Public Property AnswersAsMixedNumber As Boolean = True
    ''' <summary>
    ''' Only takes effect when the minuend is displayed as a mixed number; it then orders the
    ''' fractional parts so no borrow from the whole number is needed.
    ''' </summary>
    Public Property NoRegrouping As Boolean
    Public Property Minuend As New FractionWordProblems.FractionsSubtraction
    Public Property Subtrahend As New FractionWordProblems.FractionsSubtraction

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Template Check and Preview"
        ' Appended, so the label keeps whatever text it already had.
        RadLabel1.Text &= " Fractions will be formatted with numerator over denominator in document."
    End Sub

    Public Overrides Sub CheckTemplate()
        PreviewTemplate(TemplateText)
    End Sub

    Private Sub PreviewTemplate(template As String)

        ' Each operand gets a pool of 200 denominators built from its own settings;
        ' PreviewTemplate draws from these pools by random index.
        Dim DenominatorArray1() As Integer = MyMath.Utilities.GetRandomIntegerArray(Minuend.Denominators, 200)
        Dim DenominatorArray2() As Integer = MyMath.Utilities.GetRandomIntegerArray(Subtrahend.Denominators, 200)
        Dim rangeLow1 As Integer = Minuend.CardinalNumbers.RangeLow
        Dim rangeHigh1 As Integer = Minuend.CardinalNumbers.RangeHigh
        Dim rangeLow2 As Integer = Subtrahend.CardinalNumbers.RangeLow
        Dim rangeHigh2 As Integer = Subtrahend.CardinalNumbers.RangeHigh
        rangeLow1 = MyMath.Utilities.CheckMinValue(rangeLow1, rangeHigh1)
        rangeLow2 = MyMath.Utilities.CheckMinValue(rangeLow2, rangeHigh2)
        ' The subtraction problem uses one random object and two names from each of the mixed,
        ' male and female lists, all taken from the active entries only.
        Dim ObjectsCollection As MyCollections.TCollection(Of WordProblems.ProblemObject) = WordProblems.ProblemUtilities.GetActiveObjectsCollection(Me.ProblemObjects1)
        Dim NamesMixedCollection As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "mixed")
        ' Two random indexes into the same list, so the template's first and second names of one
        ' kind come from separate draws.
        Dim NamesMixedIndex As ArrayList = MyMath.Utilities.GetRandomIndexArray(NamesMixedCollection.Count, 2)
        Dim NamesMaleCollection As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "male")
        Dim NamesMaleIndex As ArrayList = MyMath.Utilities.GetRandomIndexArray(NamesMaleCollection.Count, 2)
        Dim NamesFemaleCollection As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "female")
        Dim NamesFemaleIndex As ArrayList = MyMath.Utilities.GetRandomIndexArray(NamesFemaleCollection.Count, 2)
        Dim RandomObjectIndex As Integer = FormWorkspace.MyRandom.Next(ObjectsCollection.Count)
        Dim SingularObjectName As String = ObjectsCollection.Item(RandomObjectIndex).Singular
        Dim PluralObjectName As String = ObjectsCollection.Item(RandomObjectIndex).Plural

        Dim MixedFirstName1 As String = NamesMixedCollection.Item(CInt(NamesMixedIndex(0))).Name
        Dim MixedFirstName2 As String = NamesMixedCollection.Item(CInt(NamesMixedIndex(1))).Name
        Dim FemaleFirstName1 As String = NamesMaleCollection.Item(CInt(NamesMaleIndex(0))).Name
        Dim FemaleFirstName2 As String = NamesMaleCollection.Item(CInt(NamesMaleIndex(1))).Name
        Dim MaleFirstName1 As String = NamesFemaleCollection.Item(CInt(NamesFemaleIndex(0))).Name
        Dim MaleFirstName2 As String = NamesFemaleCollection.Item(CInt(NamesFemaleIndex(1))).Name
        Dim Numerator1 As Integer
        Dim Numerator2 As Integer
        Dim CardinalNumber1 As Integer
        Dim Denominator1 As Integer
        Dim Denominator2 As Integer
        Dim Fraction1 As Fractions.Fraction = Nothing
        Dim Fraction2 As Fractions.Fraction = Nothing
        Dim FractionSum1 As Fractions.Fraction = Nothing
        Dim FractionSum2 As Fractions.Fraction = Nothing
        Dim FractionSubtraction As Fractions.Fraction = Nothing
        Dim TagText As String = String.Empty
        Dim FixedFraction As Fractions.Fraction = Nothing
        Dim CounterCardinalNumber As Integer

        ' The subtrahend's whole number is drawn only when both operands use whole numbers;
        ' otherwise it is 0, and the minuend's whole number is chosen relative to it.
        If Subtrahend.CardinalNumbers.UseCardinalNumbers AndAlso Minuend.CardinalNumbers.UseCardinalNumbers Then
            CounterCardinalNumber = FormWorkspace.MyRandom.Next(rangeLow2, rangeHigh2 + 1)
        Else
            CounterCardinalNumber = 0
        End If
        Dim CardinalFraction1 As Fractions.Fraction
        If Minuend.CardinalNumbers.UseCardinalNumbers Then
            ' A stand-alone minuend must have a whole number strictly above the subtrahend's. With
            ' rangeLow1=1, rangeHigh1=5 and a subtrahend whole of 3, the draw is Next(4, 6), so 4
            ' or 5. With rangeHigh1=2, the value is forced to 4 even though that lies outside the
            ' range.
            If Minuend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                For counter As Integer = 0 To 10
                    If rangeLow1 < CounterCardinalNumber + 1 Then
                        If rangeHigh1 < CounterCardinalNumber + 1 Then
                            CardinalNumber1 = CounterCardinalNumber + 1
                        Else
                            CardinalNumber1 = FormWorkspace.MyRandom.Next(CounterCardinalNumber + 1, rangeHigh1 + 1)
                        End If
                    Else
                        CardinalNumber1 = FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                    End If
                    If CardinalNumber1 > CounterCardinalNumber Then Exit For
                Next
            Else
                ' Other display styles allow the minuend's whole number to equal the subtrahend's,
                ' giving the equal-wholes case handled below.
                For counter As Integer = 0 To 10
                    If rangeLow1 < CounterCardinalNumber Then
                        If rangeHigh1 < CounterCardinalNumber Then
                            CardinalNumber1 = CounterCardinalNumber
                        Else
                            CardinalNumber1 = FormWorkspace.MyRandom.Next(CounterCardinalNumber, rangeHigh1 + 1)
                        End If
                    Else
                        CardinalNumber1 = FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                    End If
                    If CardinalNumber1 >= CounterCardinalNumber Then Exit For
                Next
            End If
        Else
            CardinalNumber1 = 0
        End If

        Dim CardinalFraction2 As Fractions.Fraction
        ' Up to 201 attempts to find a pair where the subtrahend is smaller. If none succeeds, the
        ' last pair drawn is kept.
        For counterX As Integer = 0 To 200
            'get denominators
            Denominator1 = DenominatorArray1(MyMath.Utilities.GetRandomCounter200())
            ' The denominator is shared only when it is non-zero; a zero draw falls back to the
            ' subtrahend's own pool.
            If Me.CommonDenominators And Denominator1 <> 0 Then
                Denominator2 = Denominator1
            Else
                Denominator2 = DenominatorArray2(MyMath.Utilities.GetRandomCounter200)
            End If
            'get numerator1 and numerator2
            If CardinalNumber1 = CounterCardinalNumber Then
                ' With equal whole numbers, the fractional part alone decides the order. For
                ' denominator 5, Numerator2 comes from Next(1, 4), so 1 to 3, and Numerator1 from
                ' Next(Numerator2+1, 5), which keeps Numerator1 larger. Denominator 2 takes 1/2
                ' for both, so that attempt fails the check below and is redrawn.
                If Me.CommonDenominators Then
                    If Denominator1 = 2 Then
                        Numerator1 = 1
                        Numerator2 = 1
                    Else
                        Numerator2 = FormWorkspace.MyRandom.Next(1, Denominator2 - 1)
                        Numerator1 = FormWorkspace.MyRandom.Next(Numerator2 + 1, Denominator1)
                    End If
                Else
                    Numerator1 = FormWorkspace.MyRandom.Next(1, Denominator1)
                    Numerator2 = FormWorkspace.MyRandom.Next(1, Denominator2)
                End If
            Else
                ' No-regrouping mixed numbers use the same ordering as equal wholes, so the
                ' minuend's fractional part exceeds the subtrahend's.
                If Me.NoRegrouping AndAlso Minuend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.MixedNumber Then
                    If Me.CommonDenominators Then
                        If Denominator1 = 2 Then
                            Numerator1 = 1
                            Numerator2 = 1
                        Else
                            Numerator2 = FormWorkspace.MyRandom.Next(1, Denominator2 - 1)
                            Numerator1 = FormWorkspace.MyRandom.Next(Numerator2 + 1, Denominator1)
                        End If
                    Else
                        Numerator1 = FormWorkspace.MyRandom.Next(1, Denominator1)
                        Numerator2 = FormWorkspace.MyRandom.Next(1, Denominator2)
                    End If
                Else
                    ' Here the ordering is reversed: with a common denominator, Numerator1 is
                    ' smaller than Numerator2, so the subtraction needs regrouping. The minuend
                    ' still wins through its larger whole number.
                    If CommonDenominators Then
                        If Denominator1 = 2 Then
                            Numerator1 = 1
                            Numerator2 = 1
                        Else
                            Numerator1 = FormWorkspace.MyRandom.Next(1, Denominator1 - 1)
                            Numerator2 = FormWorkspace.MyRandom.Next(Numerator1 + 1, Denominator2)
                        End If
                    Else
                        Numerator1 = FormWorkspace.MyRandom.Next(1, Denominator1)
                        Numerator2 = FormWorkspace.MyRandom.Next(1, Denominator2)
                    End If
                End If
            End If
            ' Both fractions are built from the raw numerators. Lowest-terms reduction applies per
            ' operand, as set on the minuend and subtrahend settings.
            Fraction1 = New Fractions.Fraction(Numerator1, Denominator1, CardinalNumber1)
            If Minuend.LowestTerms Then Fraction1.NormalizeNumerator()
            Fraction2 = New Fractions.Fraction(Numerator2, Denominator2, CounterCardinalNumber)
            If Subtrahend.LowestTerms Then Fraction2.NormalizeNumerator()
            ' In no-regrouping mode, only the fractional parts are compared, without the whole
            ' numbers. This ensures the minuend's fraction itself is larger.
            If NoRegrouping AndAlso Minuend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.MixedNumber Then
                CardinalFraction1 = New Fractions.Fraction(Numerator1, Denominator1, 0)
                CardinalFraction2 = New Fractions.Fraction(Numerator2, Denominator2, 0)
                If CardinalFraction2 < CardinalFraction1 Then
                    Exit For
                End If
            Else
                If Fraction2 < Fraction1 Then
                    Exit For
                End If
            End If
        Next
        ' Display-style conversion runs after the comparison loop, so it changes only how each
        ' value is shown, not which pair was chosen.
        If Minuend.CardinalNumbers.UseCardinalNumbers Then
            If Minuend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                Fraction1.ToImproperFraction()
                Fraction1.AllowCardinalNumberZero = False
            ElseIf Minuend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                Fraction1.ToStandAloneWholeNumber()
            End If
        End If
        If Subtrahend.CardinalNumbers.UseCardinalNumbers Then
            If Subtrahend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                Fraction2.ToImproperFraction()
                Fraction2.AllowCardinalNumberZero = False
            ElseIf Subtrahend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                Fraction2.ToStandAloneWholeNumber()
            End If
        End If

        ' An extended tag such as <min...> may carry a fixed fraction that replaces the random
        ' minuend. The tag is then rewritten to plain <min> so later text substitution finds the
        ' base tag. A fixed fraction skips the display conversions above and the ordering check.
        TagText = WordProblems.ProblemUtilities.GetExtendedTagFromTemplate("<min", template)
        If TagText.Trim <> String.Empty Then
            FixedFraction = WordProblems.ProblemUtilities.GetFixedFractionFromTag(TagText)
            If Not FixedFraction Is Nothing Then Fraction1 = FixedFraction
            template = WordProblems.ProblemUtilities.ResetExtendedTagToBaseTag(TagText, "<min>", template)
        End If
        TagText = WordProblems.ProblemUtilities.GetExtendedTagFromTemplate("<sub", template)
        If TagText.Trim <> String.Empty Then
            FixedFraction = WordProblems.ProblemUtilities.GetFixedFractionFromTag(TagText)
            If Not FixedFraction Is Nothing Then Fraction2 = FixedFraction
            template = WordProblems.ProblemUtilities.ResetExtendedTagToBaseTag(TagText, "<sub>", template)
        End If

        ' The answer is calculated from the final operands, after any fixed fractions from the
        ' tags have replaced the random ones.
        FractionSubtraction = Me.CalculateSolution(Fraction1, Fraction2)
        Dim ProblemText As String = FractionWordProblems.ProblemsSubtractionUtilities.GetProblemText(Fraction1, Fraction2, FractionSubtraction, template, MixedFirstName1, MixedFirstName2, FemaleFirstName1, FemaleFirstName2, MaleFirstName1, MaleFirstName2, SingularObjectName, PluralObjectName, False)

        'Get answers
        Dim OutText As String = String.Empty
        ' The solution text is built from the same template, so a template with no answer tag
        ' yields an empty string and no answer line.
        Dim AnswerText As String = FractionWordProblems.ProblemsSubtractionUtilities.GetSolution(template, Fraction1, Fraction2, FractionSubtraction, False)
        Select Case AnswerText.Trim
            Case String.Empty
                OutText = String.Empty
            ' A lone "?" from GetSolution is shown as a message that the answer could not be
            ' calculated, rather than printed as the answer.
            Case "?"
                OutText = "Answer: Could not be calculated due to missing value(s)."
            Case Else
                OutText = "Answer: " & AnswerText
        End Select
        Dim DisplayText As String = ProblemText & vbCrLf & vbCrLf & OutText
        TextBoxCheck.Text = DisplayText
    End Sub

    ''' <summary>
    ''' Subtracts with the Fraction minus operator, then shapes the result by the answer flags. The
    ''' result is reduced first when AnswersInLowestTerms is set, so the mixed or improper
    ''' conversion works on the reduced value.
    ''' </summary>
    Private Function CalculateSolution(fraction1 As Fractions.Fraction, fraction2 As Fractions.Fraction) As Fractions.Fraction
        Dim solution As Fractions.Fraction = fraction1 - fraction2
        If AnswersInLowestTerms Then solution.ToLowestTerms()
        If AnswersAsMixedNumber Then
            solution.ToMixedNumber()
        Else
            ' With mixed numbers turned off, a result whose numerator equals its denominator is
            ' still passed to ToMixedNumber instead of being left as an improper fraction such as
            ' 4/4.
            If solution.Numerator = solution.Denominator Then
                solution.ToMixedNumber()
            Else
                solution.ToImproperFraction()
            End If
        End If
        Return solution
    End Function
End Class
