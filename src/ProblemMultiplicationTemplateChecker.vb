''' <summary>
''' Builds one sample multiplication word problem from the current settings so a template can be
''' previewed, and writes the filled-in text and answer into TextBoxCheck. CheckTemplate passes
''' TemplateText to PreviewTemplate. PreviewTemplate draws whole parts, denominators and numerators
''' for two factors and picks a subject object and two names each from the mixed, male and female
''' lists. Template tags &lt;f1 and &lt;f2 may then replace either random factor with a fixed
''' fraction. CalculateSolution multiplies the factors and shapes the product by the answer flags
''' before the multiplication utilities produce the problem and solution text. Each preview rereads
''' the flags and both FractionsMultiplicationFactor objects.
''' </summary>
Public Class ProblemMultiplicationTemplateChecker
    Inherits ProblemTemplateChecker


#Region " Properties "

    ''' <summary>
    ''' When true (the default), Factor2 reuses Factor1's denominator whenever that denominator is
    ''' nonzero.
    ''' </summary>
    Private _commonDenominators As Boolean = True

    Public Property CommonDenominators() As Boolean
        Get
            Return _commonDenominators
        End Get
        Set(ByVal Value As Boolean)
            _commonDenominators = Value
        End Set
    End Property

    ''' <summary>
    ''' When true (the default), the product is reduced before its display form is chosen.
    ''' </summary>
    Private _answersInLowestTerms As Boolean = True

    Public Property AnswersInLowestTerms() As Boolean
        Get
            Return _answersInLowestTerms
        End Get
        Set(ByVal Value As Boolean)
            _answersInLowestTerms = Value
        End Set
    End Property

    ''' <summary>
    ''' When true (the default), the product is shown through ToMixedNumber; when false, it becomes
    ''' an improper fraction unless its numerator equals its denominator.
    ''' </summary>
    Private _answersAsMixedNumber As Boolean = True

    Public Property AnswersAsMixedNumber() As Boolean
        Get
            Return _answersAsMixedNumber
        End Get
        Set(ByVal Value As Boolean)
            _answersAsMixedNumber = Value
        End Set
    End Property


    ''' <summary>
    ''' Settings for the first factor, fraction1: denominator pool, whole-number range and display,
    ''' Reducible and LowestTerms.
    ''' </summary>
    Private _factor1 As New FractionWordProblems.FractionsMultiplicationFactor

    Public Property Factor1() As FractionWordProblems.FractionsMultiplicationFactor
        Get
            Return _factor1
        End Get
        Set(ByVal Value As FractionWordProblems.FractionsMultiplicationFactor)
            _factor1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Settings for the second factor, fraction2, read in the same way as Factor1.
    ''' </summary>
    Private _factor2 As New FractionWordProblems.FractionsMultiplicationFactor

    Public Property Factor2() As FractionWordProblems.FractionsMultiplicationFactor
        Get
            Return _factor2
        End Get
        Set(ByVal Value As FractionWordProblems.FractionsMultiplicationFactor)
            _factor2 = Value
        End Set
    End Property


#End Region

#Region " Constructors "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Template Check and Preview"

        ' Runs after InitializeComponent because it appends to the label text set up there.
        Me.RadLabel1.Text &= " Fractions will be formatted with numerator over denominator in document."

    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub CheckTemplate()
        ' The template is passed ByVal, so tag rewriting in PreviewTemplate leaves TemplateText
        ' untouched.
        Me.PreviewTemplate(TemplateText)
    End Sub

#End Region

#Region " Support Methods "

    Private Sub PreviewTemplate(ByVal template As String)
        ' Each factor has its own pool of denominators, requested with size 200.
        Dim denominators1 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Factor1.Denominators, 200)
        Dim denominators2 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Factor2.Denominators, 200)

        Dim rangeLow1 As Integer = Me.Factor1.CardinalNumbers.RangeLow
        Dim rangeHigh1 As Integer = Me.Factor1.CardinalNumbers.RangeHigh
        Dim rangeLow2 As Integer = Me.Factor2.CardinalNumbers.RangeLow
        Dim rangeHigh2 As Integer = Me.Factor2.CardinalNumbers.RangeHigh
        rangeLow1 = MyMath.Utilities.CheckMinValue(rangeLow1, rangeHigh1)
        rangeLow2 = MyMath.Utilities.CheckMinValue(rangeLow2, rangeHigh2)

        'problem subject objects
        Dim problemObjects As MyCollections.TCollection(Of WordProblems.ProblemObject) = WordProblems.ProblemUtilities.GetActiveObjectsCollection(Me.ProblemObjects1)

        'problem names
        Dim mixedProblemNames As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "mixed")
        Dim mixedProblemNamesIndexValueArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(mixedProblemNames.Count, 2)
        Dim maleProblemNames As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "male")
        Dim maleProblemNamesIndexValueArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(maleProblemNames.Count, 2)
        Dim femaleProblemNames As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "female")
        Dim femaleProblemNamesIndexValueArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(femaleProblemNames.Count, 2)

        ' One shared index keeps the singular and plural subject words on the same object.
        Dim f As Integer = FormWorkspace.MyRandom.Next(problemObjects.Count)

        Dim subjectSingular As String = problemObjects(f).Singular
        Dim subjectPlural As String = problemObjects(f).Plural

        Dim nameMixed1 As String = mixedProblemNames(CType(mixedProblemNamesIndexValueArray(0), Integer)).Name
        Dim nameMixed2 As String = mixedProblemNames(CType(mixedProblemNamesIndexValueArray(1), Integer)).Name
        Dim nameMale1 As String = maleProblemNames(CType(maleProblemNamesIndexValueArray(0), Integer)).Name
        Dim nameMale2 As String = maleProblemNames(CType(maleProblemNamesIndexValueArray(1), Integer)).Name
        Dim nameFemale1 As String = femaleProblemNames(CType(femaleProblemNamesIndexValueArray(0), Integer)).Name
        Dim nameFemale2 As String = femaleProblemNames(CType(femaleProblemNamesIndexValueArray(1), Integer)).Name

        ' These record whether each factor uses a whole part and are copied into the new
        ' fractions.
        Dim allowCardinalNumberZero1, allowCardinalNumberZero2 As Boolean
        Dim n1, n2, w1, w2, d1, d2 As Integer
        Dim fraction1 As Fractions.Fraction = Nothing
        Dim fraction2 As Fractions.Fraction = Nothing
        Dim fraction3 As Fractions.Fraction = Nothing
        Dim fraction4 As Fractions.Fraction = Nothing
        Dim fraction5 As Fractions.Fraction = Nothing
        Dim tag As String = String.Empty
        Dim fixedFraction As Fractions.Fraction = Nothing


        'set cardinal numbers
        If Me.Factor1.CardinalNumbers.UseCardinalNumbers Then
            ' A whole part is drawn only when cardinal numbers are on, and only then is a zero
            ' whole part allowed; otherwise w stays 0.
            w1 = FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
            allowCardinalNumberZero1 = True
        Else
            w1 = 0
            allowCardinalNumberZero1 = False
        End If

        If Me.Factor2.CardinalNumbers.UseCardinalNumbers Then
            w2 = FormWorkspace.MyRandom.Next(rangeLow2, rangeHigh2 + 1)
            allowCardinalNumberZero2 = True
        Else
            w2 = 0
            allowCardinalNumberZero2 = False
        End If

        ' A pool shorter than 200 entries is not indexed; the denominator becomes 0 instead.
        If denominators1.Length < 200 Then
            d1 = 0
        Else
            d1 = denominators1(MyMath.Utilities.GetRandomCounter200())
        End If

        'set denominator 2
        If Me.CommonDenominators And d1 <> Nothing Then
            d2 = d1
        Else
            If denominators2.Length < 200 Then
                d2 = 0
            Else
                d2 = denominators2(MyMath.Utilities.GetRandomCounter200())
            End If
        End If

        'set numerator 1
        If d1 <> Nothing Then
            ' Reducible factors take their numerator from GetNumerator for that denominator;
            ' others get a random numerator. A zero denominator skips both and leaves the
            ' numerator 0.
            n1 = If(Me.Factor1.Reducible, Fractions.FractionUtilities.GetNumerator(d1), FormWorkspace.MyRandom.Next(1, d1))
        Else
            n1 = Nothing
        End If

        'set numerator 2
        If d2 <> Nothing Then
            n2 = If(Me.Factor2.Reducible, Fractions.FractionUtilities.GetNumerator(d2), FormWorkspace.MyRandom.Next(1, d2))
        Else
            n2 = Nothing
        End If

        'set proper fractions
        fraction1 = New Fractions.Fraction(n1, d1, w1)
        ' The allow-zero flag is set before reduction and the display conversion, which may clear
        ' it again for improper display.
        fraction1.AllowCardinalNumberZero = allowCardinalNumberZero1
        ' Reduction uses ToLowestTerms here, not the NormalizeNumerator call the division checker
        ' uses.
        If Me.Factor1.LowestTerms Then fraction1.ToLowestTerms()
        fraction2 = New Fractions.Fraction(n2, d2, w2)
        fraction2.AllowCardinalNumberZero = allowCardinalNumberZero2
        If Me.Factor2.LowestTerms Then fraction2.ToLowestTerms()

        'convert fraction if cardinal numbers are used
        If Me.Factor1.CardinalNumbers.UseCardinalNumbers Then
            ' ImproperFraction display converts the factor and clears AllowCardinalNumberZero;
            ' StandAlone uses ToStandAloneWholeNumber; other styles keep the fraction as built.
            If Me.Factor1.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                fraction1.ToImproperFraction()
                fraction1.AllowCardinalNumberZero = False
            ElseIf Me.Factor1.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                fraction1.ToStandAloneWholeNumber()
            End If
        End If
        If Me.Factor2.CardinalNumbers.UseCardinalNumbers Then
            If Me.Factor2.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                fraction2.ToImproperFraction()
                fraction2.AllowCardinalNumberZero = False
            ElseIf Me.Factor2.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                fraction2.ToStandAloneWholeNumber()
            End If
        End If

        'parse tags to retrieve fixed fractions
        tag = WordProblems.ProblemUtilities.GetExtendedTagFromTemplate("<f1", template)

        'if found, set fraction to fixed fraction
        If tag.Trim() <> String.Empty Then
            ' A fixed fraction parsed from the <f1 tag replaces fraction1, including its
            ' allow-zero setting; if nothing is parsed, the random factor stays.
            fixedFraction = WordProblems.ProblemUtilities.GetFixedFractionFromTag(tag)

            If fixedFraction IsNot Nothing Then fraction1 = fixedFraction

            ' The extended tag becomes plain <f1> whether or not parsing succeeded.
            template = WordProblems.ProblemUtilities.ResetExtendedTagToBaseTag(tag, "<f1>", template)
        End If
        ' Factor2's tag is looked up in the template whose <f1 tag has already been rewritten.
        tag = WordProblems.ProblemUtilities.GetExtendedTagFromTemplate("<f2", template)
        If tag.Trim() <> String.Empty Then
            fixedFraction = WordProblems.ProblemUtilities.GetFixedFractionFromTag(tag)

            If fixedFraction IsNot Nothing Then fraction2 = fixedFraction

            template = WordProblems.ProblemUtilities.ResetExtendedTagToBaseTag(tag, "<f2>", template)
        End If

        'calculate solution
        Dim fraction6 As Fractions.Fraction = CalculateSolution(fraction1, fraction2)

        'get problem text
        Dim problemText As String = FractionWordProblems.ProblemsMultiplicationUtilities.GetProblemText(fraction1, fraction2, fraction6, template, _
                                                                                   nameMixed1, nameMixed2, nameMale1, nameMale2, nameFemale1, nameFemale2, _
                                                                                   subjectSingular, subjectPlural, False)
        Dim solutionText As String = String.Empty
        ' An empty result adds no answer line, "?" reports missing values, and anything else is
        ' prefixed with "Answer: ".
        Dim solutionValue As String = FractionWordProblems.ProblemsMultiplicationUtilities.GetSolution(template, fraction1, fraction2, fraction6, False)
        Select Case solutionValue.Trim
            Case Is = String.Empty
                solutionText = String.Empty
            Case Is = "?"
                solutionText = "Answer: Could not be calculated due to missing value(s)."
            Case Else
                solutionText = "Answer: " & solutionValue
        End Select

        Dim checkResult As String = problemText & ControlChars.CrLf & ControlChars.CrLf & solutionText
        Me.TextBoxCheck.Text = checkResult

    End Sub

    Private Function CalculateSolution(ByVal fraction1 As Fractions.Fraction, ByVal fraction2 As Fractions.Fraction) As Fractions.Fraction
        ' The product is formed from the factors after any fixed-fraction replacement. For
        ' example, 2/3 and 3/4 give 6/12, which becomes 1/2 when AnswersInLowestTerms is on.
        Dim fraction As Fractions.Fraction = fraction1 * fraction2

        If Me.AnswersInLowestTerms Then
            fraction.ToLowestTerms()
        End If

        If Me.AnswersAsMixedNumber Then
            fraction.ToMixedNumber()
        Else
            ' With mixed numbers off, a product whose numerator equals its denominator still goes
            ' through ToMixedNumber; all others become improper fractions.
            If fraction.Numerator = fraction.Denominator Then
                fraction.ToMixedNumber()
            Else
                fraction.ToImproperFraction()
            End If
        End If

        Return fraction
    End Function

#End Region

End Class
