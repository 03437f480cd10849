Imports ZallaLor.MathResourceStudio7.ConsumerMath
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace WordProblems
Public Class CompoundInterestTemplateChecker
    Inherits ProblemTemplateChecker

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Template Check and Preview"
    End Sub


    ''' <summary>
    ''' defines the number range for the principal 
    ''' </summary>
    Public Property PrincipalRangeHigh As Int32

    ''' <summary>
    '''  defines the number range for the principal 
    ''' </summary>
    Public Property PrincipalRangeLow As Int32

    ''' <summary>
    ''' defines the number range for the rate 
    ''' </summary>
    Public Property RateRangeHigh As Int32

    ''' <summary>
    '''  defines the number range for the rate 
    ''' </summary>
    Public Property RateRangeLow As Int32

    ''' <summary>
    ''' sets the number of decimal places in the rate percentage 
    ''' </summary>
    Public Property RateDecimals As String = String.Empty

    ''' <summary>
    ''' defines the number range for the time  
    ''' </summary>
    Public Property TimeRangeHigh As Int32

    ''' <summary>
    ''' defines the number range for the time  
    ''' </summary>
    Public Property TimeRangeLow As Int32

    ''' <summary>
    ''' sets the distribution for the principal 
    ''' </summary>
    Public Property PrincipalDistribution As DistributionEnumeration


    ''' <summary>
    ''' if true, rounds the principal to the highest value 
    ''' </summary>
    Public Property RoundPrincipal As Boolean

    ''' <summary>
    ''' shows the principal in cents 
    ''' </summary>
    Public Property PrincipalShowCents As Boolean

    ''' <summary>
    ''' selects the types of compounding rates 
    ''' </summary>
    Public Property CompoundingRates As CompoundingRatesEnumerations

    ''' <summary>
    ''' Chooses the answer in PreviewTemplate: 0 interest, 1 principal, 2 time, 3 rate, 4 ending
    ''' value; any other value shows no answer line.
    ''' </summary>
    Public Property SolveFor As Int32


    ''' <summary>
    ''' template check button clicked
    ''' </summary>
    Public Overrides Sub CheckTemplate()
        PreviewTemplate(TemplateText)
    End Sub


    ''' <summary>
    ''' check the template text for errors
    ''' </summary>
    ''' <param name="template"> The text to be processed.</param>
    Private Sub PreviewTemplate(ByVal template As String)
        ' At least one compounding rate must be selected, since an entry is read from this list at
        ' a random index.
        Dim compoundRateList As ArrayList = CompoundInterestUtilities.GetSelectedCompoundingRatesArray(CompoundingRates)

        'create the value arrays
        Dim yearsList() As Int32 = MyMath.Utilities.AcquireGeneratedValueArray(TimeRangeLow, TimeRangeHigh, DistributionEnumeration.Normal, 1)
        ' Each array is requested with one value and only element 0 is read; time and rate always
        ' use the normal distribution, and only the principal follows PrincipalDistribution.
        Dim principalList() As Int32 = MyMath.Utilities.AcquireGeneratedValueArray(PrincipalRangeLow, PrincipalRangeHigh, PrincipalDistribution, 1)
        Dim rateList() As Int32 = MyMath.Utilities.AcquireGeneratedValueArray(RateRangeLow, RateRangeHigh, DistributionEnumeration.Normal, 1)
        Dim decimalMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(RateDecimals, 1)

        'get the random compounding rate
        Dim compoundRateIndex As Int32 = FormWorkspace.MyRandom.Next(0, compoundRateList.Count)
        Dim compoundRate As Int32 = CInt(compoundRateList(compoundRateIndex))

        Dim yearsValue As Decimal = yearsList(0)
        Dim principalCentsValue As Decimal = principalList(0)

        ' Rounding runs before the cents step so it acts on the raw whole number; with cents
        ' shown, a raw 12345 becomes 123.45.
        If Me.RoundPrincipal Then
            principalCentsValue = MyMath.Utilities.RoundToHighestValue(CLng(principalCentsValue))
        End If

        If Me.PrincipalShowCents Then
            principalCentsValue = CDec(principalCentsValue * 0.01)
        End If

        ' This value is displayed, and rateDec below takes it as a percent, so 5
        ' becomes 0.05.
        Dim rateValue As Decimal = rateList(0) * decimalMultipliers(0) 'rate is converted to percentage
        Dim numPeriods As Int32 = CompoundInterestUtilities.GetNumberOfPeriods(compoundRate)
        Dim rateDec As Decimal = rateValue * 0.01D
        ' Effective yearly rate (1 + r/n)^n - 1; the ^ operator works in Double, hence the CDec.
        ' Example: r 0.05 with n 12 gives about 0.05116.
        Dim powerFactor As Decimal = CDec((((1 + rateDec / numPeriods) ^ numPeriods)) - 1)
        ' Ending value is P(1 + effective rate)^years; 1000 at 5% with numPeriods 1 over 2 years
        ' gives 1102.50, so the interest is 102.50.
        Dim endingValue As Decimal = CDec((principalCentsValue) * (1 + powerFactor) ^ yearsValue)
        Dim interestValue As Decimal = endingValue - principalCentsValue

        Dim interestCentsText As String = String.Empty
        Dim principalText As String = String.Empty
        Dim yearsText As String = String.Empty
        Dim rateText As String = String.Empty
        Dim endingCentsText As String = String.Empty
        Dim compoundText As String = String.Empty

        ' A whole-dollar principal is shown without decimals, while the interest and ending value
        ' below always show two.
        If Me.PrincipalShowCents Then
            principalText = FormatCurrency(principalCentsValue, 2)
        Else
            principalText = FormatCurrency(principalCentsValue, 0)
        End If

        yearsText = StringUtilities.SmallNumToWord(CInt(yearsValue)) & " " & StringUtilities.TimePluralityYears(CInt(yearsValue))
        rateText = rateValue & "%"

        interestCentsText = FormatCurrency(interestValue, 2)
        endingCentsText = FormatCurrency(endingValue, 2)
        compoundText = CompoundInterestUtilities.GetCompoundRate(compoundRate)

        Dim solution As String = String.Empty

        Select Case SolveFor
            Case 0
                solution = interestCentsText
            Case 1
                solution = principalText
            Case 2
                solution = yearsText
            Case 3
                solution = rateText
            Case 4
                solution = endingCentsText
        End Select

        Dim preamble As String = "This is a sample of how your problem will appear when the tags are replaced with data selected from the current value ranges and name collection as set in the exercise set options:" & vbCrLf & vbCrLf

        'get the text for the problem and the solution
        Dim problemText As String = CompoundInterestUtilities.GetProblemText(principalText, rateText, yearsText, interestCentsText, endingCentsText, compoundText, template)
        Dim solutionLabel As String = String.Empty

        Select Case solution.Trim
            Case String.Empty
                solutionLabel = String.Empty
            Case "?"
                solutionLabel = "Answer: Could not be calculated due to missing value(s)."
            Case Else
                solutionLabel = "Answer: " & solution
        End Select

        Dim totalText As String = problemText & vbCrLf & vbCrLf & solutionLabel
        Me.TextBoxCheck.Text = totalText

    End Sub
End Class
End Namespace
