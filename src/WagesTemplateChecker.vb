' Builds one sample of a wages word problem so that a template can be checked in a form.
' CheckTemplate hands the template text to PreviewTemplate, which draws random names and values
' from the configured ranges. PreviewTemplate then computes gross pay, deductions and net pay,
' fills the template and writes the problem and its answer to TextBoxCheck. The range, rounding
' and SolveFor properties are read on each call, so a change to them affects the next preview.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.WordProblems

Public Class WagesTemplateChecker
    Inherits ProblemTemplateChecker

    Public Sub New()
        InitializeComponent()
        Text = "Template Check and Preview"
    End Sub

    Public Overrides Sub CheckTemplate()
        ' Each call draws new random values, so checking the same template twice can give
        ' different numbers.
        PreviewTemplate(TemplateText)
    End Sub

    Private Sub PreviewTemplate(ByVal template As String)
        ' One name is taken from each of the mixed, male and female active lists so that the
        ' template can use any of the three, and only the first of the two indexes drawn for each
        ' list is used.
        Dim arrayActiveNamesCollection As MyCollections.TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        Dim arrayNamesIndex As ArrayList = MyMath.Utilities.GetRandomIndexArray(arrayActiveNamesCollection.Count, 2)
        Dim maleActiveNamesCollection As MyCollections.TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
        Dim maleArrayNamesIndex As ArrayList = MyMath.Utilities.GetRandomIndexArray(maleActiveNamesCollection.Count, 2)
        Dim femaleActiveNamesCollection As MyCollections.TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
        Dim femaleArrayNamesIndex As ArrayList = MyMath.Utilities.GetRandomIndexArray(femaleActiveNamesCollection.Count, 2)
        ' Hours, rate and deductions are drawn with a normal distribution between each low and
        ' high property, and only the first of the two values is used.
        Dim arrayHoursWorked As Integer() = MyMath.Utilities.AcquireGeneratedValueArray(HoursWorkedLow, HoursWorkedHigh, DistributionEnumeration.Normal, 2)
        Dim arrayHourlyRate As Integer() = MyMath.Utilities.AcquireGeneratedValueArray(HourlyRateLow, HourlyRateHigh, DistributionEnumeration.Normal, 2)
        Dim arrayDeductions As Integer() = MyMath.Utilities.AcquireGeneratedValueArray(DeductionsLow, DeductionsHigh, DistributionEnumeration.Normal, 2)
        Dim arrayDecimals As Decimal() = MyMath.Utilities.AcquireDecimalMultipliers(DeductionsDecimals, 11)
        ' The invariant culture makes "0.10" parse the same way on any locale, and multiplying by
        ' 100 turns it into cents, so 0.10 becomes 10.
        Dim intRoundHourlyRate As Integer = CInt(Decimal.Parse(RoundHourlyRate, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture) * 100)
        Dim intNumberIncrementsHourlyRate As Integer
        Dim strName As String = arrayActiveNamesCollection.Item(CInt(arrayNamesIndex.Item(0))).Name
        Dim strMaleName As String = maleActiveNamesCollection.Item(CInt(maleArrayNamesIndex.Item(0))).Name
        Dim strFemaleName As String = femaleActiveNamesCollection.Item(CInt(femaleArrayNamesIndex.Item(0))).Name
        Dim decHoursWorked As Decimal = arrayHoursWorked(0)
        ' The rate is rounded down to a multiple of the increment: a drawn 1234 with an increment
        ' of 10 gives 123 increments, and 10 * 123 * 0.01 is 12.30.
        intNumberIncrementsHourlyRate = arrayHourlyRate(0) \ intRoundHourlyRate
        Dim decHourlyRate As Decimal = intRoundHourlyRate * intNumberIncrementsHourlyRate * 0.01
        ' The drawn deduction is scaled by the first multiplier that AcquireDecimalMultipliers
        ' returns for DeductionsDecimals.
        Dim decDeductionsPercent As Decimal = arrayDeductions(0) * arrayDecimals(0)
        Dim strGrossPay As String = String.Empty
        Dim strNetPay As String = String.Empty
        Dim strHourlyRate As String = String.Empty
        Dim strHoursWorked As String = String.Empty
        Dim strDeductionsPercent As String = String.Empty
        Dim strDeductions As String = String.Empty
        ' For example, a rate of 12.30 over 40 hours with a 20 percent deduction gives a gross of
        ' 492.00, deductions of 98.40 and a net pay of 393.60.
        Dim decGrossPay As Decimal = decHourlyRate * decHoursWorked
        Dim decDeductions As Decimal = decGrossPay * (decDeductionsPercent * 0.01)
        Dim decNetPay As Decimal = decGrossPay - decDeductions
        ' FormatCurrency takes its currency symbol and separators from the current regional
        ' settings.
        strHourlyRate = FormatCurrency(decHourlyRate, 2)
        strHoursWorked = StringUtilities.SmallNumToWord(CInt(decHoursWorked)) & " " & StringUtilities.TimePluralityHours(CInt(decHoursWorked))
        strDeductionsPercent = decDeductionsPercent & "%"
        strDeductions = FormatCurrency(decDeductions, 2)
        strGrossPay = FormatCurrency(decGrossPay, 2)
        strNetPay = FormatCurrency(decNetPay, 2)
        Dim strAnswerSubstitute As String = String.Empty
        ' A SolveFor that matches none of these cases leaves the answer empty, and the answer line
        ' is then blank.
        Select Case SolveFor
            Case ConsumerMath.WagesValueSet.SolveForOption.GrossPay
                strAnswerSubstitute = strGrossPay
            Case ConsumerMath.WagesValueSet.SolveForOption.NetPay
                strAnswerSubstitute = strNetPay
            Case ConsumerMath.WagesValueSet.SolveForOption.HourlyRate
                strAnswerSubstitute = strHourlyRate
            Case ConsumerMath.WagesValueSet.SolveForOption.HoursWorked
                strAnswerSubstitute = strHoursWorked
            Case ConsumerMath.WagesValueSet.SolveForOption.DeductionsPercent
                strAnswerSubstitute = strDeductionsPercent
            Case ConsumerMath.WagesValueSet.SolveForOption.Deductions
                strAnswerSubstitute = strDeductions
        End Select
        ' Every formatted value is passed whatever SolveFor is, and SolveFor itself is passed as
        ' well.
        Dim strProblemText As String = ConsumerMath.WagesUtilities.GetProblemText(template, strGrossPay, strNetPay, strHourlyRate, strHoursWorked, strDeductionsPercent, strDeductions, strName, strMaleName, strFemaleName, SolveFor)
        Dim strAnswerText As String = String.Empty
        ' Trimming means that surrounding spaces don't matter, and an answer that is only a
        ' question mark is reported as not computable.
        Select Case strAnswerSubstitute.Trim
            Case String.Empty
                strAnswerText = String.Empty
            Case "?"
                strAnswerText = "Answer: Could not be calculated due to missing value(s)."
            Case Else
                strAnswerText = "Answer: " & strAnswerSubstitute
        End Select
        ' The blank line between problem and answer is added even when the answer text is empty.
        Dim preview As String = strProblemText & vbCrLf & vbCrLf & strAnswerText
        TextBoxCheck.Text = preview
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Rate bounds are in hundredths because the rate is scaled by 0.01, so 400 to 1600 gives rates
    ''' of 4.00 to 16.00 before rounding.
    ''' </summary>
    Private _hourlyRateHigh As Integer = 1600
    Public Property HourlyRateHigh() As Integer
        Get
            Return _hourlyRateHigh
        End Get
        Set(ByVal Value As Integer)
            _hourlyRateHigh = Value
        End Set
    End Property

    Private _hourlyRateLow As Integer = 400
    Public Property HourlyRateLow() As Integer
        Get
            Return _hourlyRateLow
        End Get
        Set(ByVal Value As Integer)
            _hourlyRateLow = Value
        End Set
    End Property

    Private _roundHourlyRate As String = "0.10"
    Public Property RoundHourlyRate() As String
        Get
            Return _roundHourlyRate
        End Get
        Set(ByVal Value As String)
            _roundHourlyRate = Value
        End Set
    End Property

    Private _hoursWorkedHigh As Integer = 50
    Public Property HoursWorkedHigh() As Integer
        Get
            Return _hoursWorkedHigh
        End Get
        Set(ByVal Value As Integer)
            _hoursWorkedHigh = Value
        End Set
    End Property

    Private _hoursWorkedLow As Integer = 5
    Public Property HoursWorkedLow() As Integer
        Get
            Return _hoursWorkedLow
        End Get
        Set(ByVal Value As Integer)
            _hoursWorkedLow = Value
        End Set
    End Property

    Private _deductionsHigh As Integer = 30
    Public Property DeductionsHigh() As Integer
        Get
            Return _deductionsHigh
        End Get
        Set(ByVal Value As Integer)
            _deductionsHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' The deduction bounds are multiplied by the decimal multiplier before they are used as a
    ''' percent.
    ''' </summary>
    Private _deductionsLow As Integer = 10
    Public Property DeductionsLow() As Integer
        Get
            Return _deductionsLow
        End Get
        Set(ByVal Value As Integer)
            _deductionsLow = Value
        End Set
    End Property

    ''' <summary>
    ''' This text is passed to AcquireDecimalMultipliers along with the count 11.
    ''' </summary>
    Private _deductionsDecimals As String = CStr(0)
    Public Property DeductionsDecimals() As String
        Get
            Return _deductionsDecimals
        End Get
        Set(ByVal Value As String)
            _deductionsDecimals = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is compared with the WagesValueSet.SolveForOption members to choose which computed
    ''' value becomes the answer.
    ''' </summary>
    Private _solveFor As Integer
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal Value As Integer)
            _solveFor = Value
        End Set
    End Property

#End Region


End Class
