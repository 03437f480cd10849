''' <summary>
''' Builds one sample division word problem from the current settings so a template can be
''' previewed, and writes the filled-in text and its answer into TextBoxCheck. CheckTemplate hands
''' TemplateText to PreviewTemplate. PreviewTemplate draws whole parts, denominators and numerators
''' for the divisor and the dividend, and picks a subject object and two names each from the mixed,
''' male and female lists. Fixed-fraction tags in the template can then replace the random
''' fractions. CalculateSolution divides the dividend by the divisor and shapes the result by the
''' answer settings before the division utilities fill the template. The flags and the two
''' FractionsDivision settings objects are read afresh on every preview, so changes show on the next
''' CheckTemplate call.
''' </summary>
Public Class ProblemDivisionTemplateChecker
    Inherits ProblemTemplateChecker


#Region " Properties "

    ''' <summary>
    ''' When true (the default), the dividend reuses the divisor's denominator whenever that
    ''' denominator is nonzero, instead of drawing its own.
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
    ''' When true (the default), CalculateSolution reduces the quotient before choosing how it is
    ''' displayed.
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
    ''' When true (the default), the answer is shown through ToMixedNumber; when false, it is
    ''' converted to an improper fraction unless its numerator equals its denominator.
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
    ''' When true, numerators are redrawn until the two proper parts sum to less than one; it
    ''' defaults to false.
    ''' </summary>
    Private _noRenaming As Boolean

    Public Property NoRenaming() As Boolean
        Get
            Return _noRenaming
        End Get
        Set(ByVal Value As Boolean)
            _noRenaming = Value
        End Set
    End Property

    ''' <summary>
    ''' Settings for the divisor, which becomes fraction1: its denominator pool, its whole-number
    ''' range and display style, and whether its numerator is normalized.
    ''' </summary>
    Private _divisor As New FractionWordProblems.FractionsDivision

    Public Property Divisor() As FractionWordProblems.FractionsDivision
        Get
            Return _divisor
        End Get
        Set(ByVal Value As FractionWordProblems.FractionsDivision)
            _divisor = Value
        End Set
    End Property

    ''' <summary>
    ''' Settings for the dividend, which becomes fraction2, read in the same way as Divisor.
    ''' </summary>
    Private _dividend As New FractionWordProblems.FractionsDivision

    Public Property Dividend() As FractionWordProblems.FractionsDivision
        Get
            Return _dividend
        End Get
        Set(ByVal Value As FractionWordProblems.FractionsDivision)
            _dividend = Value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Template Check and Preview"

        ' Appends to the label text set up by InitializeComponent, so it must run after that call.
        Me.RadLabel1.Text &= " Fractions will be formatted with numerator over denominator in document."

    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub CheckTemplate()
        ' TemplateText is passed ByVal, so the tag rewriting in PreviewTemplate changes only its
        ' local copy and never the stored template.
        Me.PreviewTemplate(TemplateText)
    End Sub

#End Region

#Region " Support Methods "

    Private Sub PreviewTemplate(ByVal template As String)
        ' Each side gets its own denominator pool, requested with size 200; single entries are
        ' later picked with GetRandomCounter200.
        Dim denominators1 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Divisor.Denominators, 200)
        Dim denominators2 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Dividend.Denominators, 200)

        Dim rangeLow1 As Integer = Me.Divisor.CardinalNumbers.RangeLow
        Dim rangeHigh1 As Integer = Me.Divisor.CardinalNumbers.RangeHigh
        Dim rangeLow2 As Integer = Me.Dividend.CardinalNumbers.RangeLow
        Dim rangeHigh2 As Integer = Me.Dividend.CardinalNumbers.RangeHigh
        ' The low bounds are checked against the high bounds before they feed the whole-part draws
        ' below.
        rangeLow1 = MyMath.Utilities.CheckMinValue(rangeLow1, rangeHigh1)
        rangeLow2 = MyMath.Utilities.CheckMinValue(rangeLow2, rangeHigh2)

        'problem subject objects
        Dim problemObjects As MyCollections.TCollection(Of WordProblems.ProblemObject) = WordProblems.ProblemUtilities.GetActiveObjectsCollection(Me.ProblemObjects1)

        'problem names
        Dim mixedProblemNames As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "mixed")
        ' Two indexes are drawn per list because the problem text takes two names of each kind.
        Dim mixedProblemNamesIndexValueArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(mixedProblemNames.Count, 2)
        Dim maleProblemNames As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "male")
        Dim maleProblemNamesIndexValueArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(maleProblemNames.Count, 2)
        Dim femaleProblemNames As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "female")
        Dim femaleProblemNamesIndexValueArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(femaleProblemNames.Count, 2)

        ' A single index serves both words, so the singular and plural subject always name the
        ' same object.
        Dim f As Integer = FormWorkspace.MyRandom.Next(problemObjects.Count)
        Dim subjectSingular As String = problemObjects(f).Singular
        Dim subjectPlural As String = problemObjects(f).Plural
        Dim nameMixed1 As String = mixedProblemNames(CType(mixedProblemNamesIndexValueArray(0), Integer)).Name
        Dim nameMixed2 As String = mixedProblemNames(CType(mixedProblemNamesIndexValueArray(1), Integer)).Name
        Dim nameMale1 As String = maleProblemNames(CType(maleProblemNamesIndexValueArray(0), Integer)).Name
        Dim nameMale2 As String = maleProblemNames(CType(maleProblemNamesIndexValueArray(1), Integer)).Name
        Dim nameFemale1 As String = femaleProblemNames(CType(femaleProblemNamesIndexValueArray(0), Integer)).Name
        Dim nameFemale2 As String = femaleProblemNames(CType(femaleProblemNamesIndexValueArray(1), Integer)).Name

        Dim n1, n2, w1, w2, d1, d2 As Integer
        Dim fraction1 As Fractions.Fraction = Nothing
        Dim fraction2 As Fractions.Fraction = Nothing
        Dim fraction3 As Fractions.Fraction = Nothing
        Dim fraction4 As Fractions.Fraction = Nothing
        Dim fraction5 As Fractions.Fraction = Nothing
        Dim tag As String = String.Empty
        Dim fixedFraction As Fractions.Fraction = Nothing

        'set cardinal numbers
        If Me.Divisor.CardinalNumbers.UseCardinalNumbers Then
            ' The divisor's whole part comes from the checked range; with cardinal numbers off it
            ' stays 0, so the divisor has no whole part.
            w1 = FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
        Else
            w1 = 0
        End If
        If Me.Dividend.CardinalNumbers.UseCardinalNumbers Then
            w2 = FormWorkspace.MyRandom.Next(rangeLow2, rangeHigh2 + 1)
        Else
            w2 = 0
        End If

        'set denominators
        d1 = denominators1(MyMath.Utilities.GetRandomCounter200())
        ' For an Integer, comparing with Nothing means comparing with 0, so a zero divisor
        ' denominator is never copied. For example, CommonDenominators true and d1 = 6 gives d2 =
        ' 6.
        If Me.CommonDenominators And d1 <> Nothing Then
            d2 = d1
        Else
            d2 = denominators2(MyMath.Utilities.GetRandomCounter200())
        End If

        'set numerators
        If NoRenaming Then
            ' Makes up to 201 attempts (0 To 200). The loop leaves at the first pair whose proper
            ' parts sum below one; if no pair qualifies, the last pair drawn is kept.
            For x As Integer = 0 To 200
                'set numerators
                n1 = FormWorkspace.MyRandom.Next(1, d1)
                n2 = FormWorkspace.MyRandom.Next(1, d2)

                'set proper fracitons
                fraction1 = New Fractions.Fraction(n1, d1, w1)

                ' Normalization runs on every attempt, but the sum test below is built from the
                ' raw n1 and n2, not from fraction1 and fraction2.
                If Me.Divisor.LowestTerms Then fraction1.NormalizeNumerator()

                fraction2 = New Fractions.Fraction(n2, d2, w2)

                If Me.Dividend.LowestTerms Then fraction2.NormalizeNumerator()

                'simple fractions for renaming test
                fraction3 = New Fractions.Fraction(n1, d1, 0)
                fraction4 = New Fractions.Fraction(n2, d2, 0)
                fraction5 = New Fractions.Fraction(1, 1, 0)

                If (fraction3 + fraction4) < fraction5 Then Exit For
            Next
        Else
            'set numerators
            n1 = FormWorkspace.MyRandom.Next(1, d1)
            n2 = FormWorkspace.MyRandom.Next(1, d2)

            'set proper fracitons
            fraction1 = New Fractions.Fraction(n1, d1, w1)

            If Me.Divisor.LowestTerms Then fraction1.NormalizeNumerator()

            fraction2 = New Fractions.Fraction(n2, d2, w2)

            If Me.Dividend.LowestTerms Then fraction2.NormalizeNumerator()
        End If

        'convert fraction if cardinal numbers are used
        If Me.Divisor.CardinalNumbers.UseCardinalNumbers Then
            ' With ImproperFraction display the divisor is converted and AllowCardinalNumberZero
            ' is cleared; StandAlone uses ToStandAloneWholeNumber; any other style leaves the
            ' fraction as built.
            If Me.Divisor.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                fraction1.ToImproperFraction()
                fraction1.AllowCardinalNumberZero = False
            ElseIf Me.Divisor.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                fraction1.ToStandAloneWholeNumber()
            End If
        End If
        If Me.Dividend.CardinalNumbers.UseCardinalNumbers Then
            If Me.Dividend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                fraction2.ToImproperFraction()
                fraction2.AllowCardinalNumberZero = False
            ElseIf Me.Dividend.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                fraction2.ToStandAloneWholeNumber()
            End If
        End If

        'parse tags to retrieve fixed fractions
        tag = WordProblems.ProblemUtilities.GetExtendedTagFromTemplate("<dvs", template)

        'if found, set fraction to fixed fraction
        If tag.Trim() <> String.Empty Then
            ' An extended tag starting with <dvs can carry a fixed divisor. When it yields a
            ' fraction, that fraction replaces the random fraction1; otherwise the random one
            ' stays.
            fixedFraction = WordProblems.ProblemUtilities.GetFixedFractionFromTag(tag)

            If fixedFraction IsNot Nothing Then fraction1 = fixedFraction

            ' The tag is rewritten to plain <dvs> even when no fixed fraction came out of it, so
            ' the text utilities get the base tag.
            template = WordProblems.ProblemUtilities.ResetExtendedTagToBaseTag(tag, "<dvs>", template)
        End If
        ' The dividend is handled the same way with <dvd, on the template whose divisor tag has
        ' already been rewritten.
        tag = WordProblems.ProblemUtilities.GetExtendedTagFromTemplate("<dvd", template)
        If tag.Trim() <> String.Empty Then
            fixedFraction = WordProblems.ProblemUtilities.GetFixedFractionFromTag(tag)

            If fixedFraction IsNot Nothing Then fraction2 = fixedFraction

            template = WordProblems.ProblemUtilities.ResetExtendedTagToBaseTag(tag, "<dvd>", template)
        End If

        'calculate solution
        Dim fraction6 As Fractions.Fraction = CalculateSolution(fraction1, fraction2)

        'get problem text
        Dim problemText As String = FractionWordProblems.ProblemsDivisionUtilities.GetProblemText(fraction1, fraction2, fraction6, template, _
                                                                            nameMixed1, nameMixed2, nameMale1, nameMale2, nameFemale1, _
                                                                            nameFemale2, subjectSingular, subjectPlural, False)
        Dim solutionText As String = String.Empty
        ' The returned string decides the answer line. Empty gives no answer text, "?" gives the
        ' missing-value message, and anything else is prefixed with "Answer: ".
        Dim solutionValue As String = FractionWordProblems.ProblemsDivisionUtilities.GetSolution(template, fraction1, fraction2, fraction6, False)
        Select Case solutionValue.Trim
            Case Is = String.Empty
                solutionText = String.Empty
            Case Is = "?"
                solutionText = "Answer: Could not be calculated due to missing value(s)."
            Case Else
                solutionText = "Answer: " & solutionValue
        End Select

        ' Two CRLFs leave one blank line between the problem and its answer.
        Dim checkResult As String = problemText & ControlChars.CrLf & ControlChars.CrLf & solutionText
        Me.TextBoxCheck.Text = checkResult

    End Sub

    Private Function CalculateSolution(ByVal fraction1 As Fractions.Fraction, ByVal fraction2 As Fractions.Fraction) As Fractions.Fraction
        ' The order is dividend fraction2 divided by divisor fraction1. For example, a dividend of
        ' 3/4 and a divisor of 1/2 give 3/2, shown as 1 1/2 in mixed form.
        Dim fraction As Fractions.Fraction = fraction2 / fraction1

        ' Reduction happens before the display form is chosen, so the equal-parts check below sees
        ' the reduced values.
        If Me.AnswersInLowestTerms Then
            fraction.ToLowestTerms()
        End If

        If Me.AnswersAsMixedNumber Then
            fraction.ToMixedNumber()
        Else
            ' With mixed numbers off, a result whose numerator equals its denominator still goes
            ' through ToMixedNumber; every other result becomes an improper fraction.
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
