' Builds a preview of a simple-interest word problem from the template text. PreviewTemplate draws
' one time, principal and rate from the configured ranges. It computes interest as principal ×
' rate/100 × time and the final amount as principal plus interest, then formats each value. The
' template is filled through SimpleInterestUtilities.GetProblemText, and the value chosen by
' SolveFor is appended as the answer in the inherited TextBoxCheck.
Option Explicit On

Imports ZallaLor.MathResourceStudio7.ConsumerMath
Imports ZallaLor.MathResourceStudio7.MyMath
Public Class SimpleInterestTemplateChecker
  Inherits ProblemTemplateChecker

#Region "Properties"
  Public Property PrincipalRangeHigh As Integer

  Public Property PrincipalRangeLow As Integer

  Public Property RateRangeHigh As Integer

  Public Property RateRangeLow As Integer

  Public Property RateDecimals As String = String.Empty

  Public Property TimeRangeHigh As Integer

  Public Property TimeRangeLow As Integer

  Public Property PrincipalDistribution As Enumerations.DistributionEnumeration

  Public Property RoundPrincipal As Boolean

  Public Property PrincipalShowCents As Boolean

  ''' <summary>
  ''' 0 selects interest, 1 principal, 2 time, 3 rate and 4 the final amount; any other value gives
  ''' no answer line.
  ''' </summary>
  Public Property SolveFor As Integer

#End Region

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Me.Text = "Template Check and Preview"
  End Sub

  Public Overrides Sub CheckTemplate()
    PreviewTemplate(TemplateText)
  End Sub

  Private Sub PreviewTemplate(template As String)

    Dim timeArray As Integer() =
     Utilities.AcquireGeneratedValueArray(TimeRangeLow, TimeRangeHigh, Enumerations.DistributionEnumeration.Normal, 1)
    Dim principalArray As Integer() =
     Utilities.AcquireGeneratedValueArray(PrincipalRangeLow, PrincipalRangeHigh, PrincipalDistribution, 1)
    Dim rateArray As Integer() =
    Utilities.AcquireGeneratedValueArray(RateRangeLow, RateRangeHigh, Enumerations.DistributionEnumeration.Normal, 1)
    Dim rateDecimalMultipliers As Decimal() =
        Utilities.AcquireDecimalMultipliers(RateDecimals, 1)
    Dim time As Decimal = timeArray(0)
    Dim principal As Decimal = principalArray(0)
    ' Rounding happens before the cents scaling, so it acts on the whole generated integer.
    If RoundPrincipal Then
      principal = Utilities.RoundToHighestValue(principal)
    End If
    ' With cents shown, the generated integer is treated as a count of cents: 12345 becomes
    ' 123.45, later formatted with two decimals instead of none.
    If PrincipalShowCents Then
      principal = principal * 0.01
    End If
    Dim rate As Decimal = rateArray(0) * rateDecimalMultipliers(0)

    Dim interestString As String = String.Empty
    Dim principalString As String = String.Empty
    Dim rateString As String = String.Empty
    Dim timeString As String = String.Empty
    Dim amountString As String = String.Empty
    ' For example, principal 1000, rate 5 and time 3 give 1000 × 0.05 × 3 = 150 interest and a
    ' total of 1150.
    Dim interestDollars As Decimal = principal * (rate * 0.01) * time
    Dim total As Decimal = principal + interestDollars
    If PrincipalShowCents Then
      principalString = FormatCurrency(principal, 2)
    Else
      principalString = FormatCurrency(principal, 0)
    End If
    ' Time is always a whole number of years, written as a word via SmallNumToWord and followed by
    ' the result of TimePluralityYears for the same count.
    timeString = StringUtilities.SmallNumToWord(CInt(time)) & " " & StringUtilities.TimePluralityYears(CInt(time))
    rateString = rate & "%"
    interestString = FormatCurrency(interestDollars, 2)
    amountString = FormatCurrency(total, 2)

    'Get the solve for type
    Dim solveForString As String = String.Empty
    Select Case SolveFor
      Case 0
        solveForString = interestString
      Case 1
        solveForString = principalString
      Case 2
        solveForString = timeString
      Case 3
        solveForString = rateString
      Case 4
        solveForString = amountString
    End Select

    Dim problemText As String =
     SimpleInterestUtilities.GetProblemText(principalString, rateString, timeString,
                                         interestString, amountString, template)

    Dim answerText As String = String.Empty
    ' An empty answer string suppresses the answer line, and "?" produces the missing-value
    ' message instead of a figure.
    Select Case solveForString.Trim
      Case String.Empty
        answerText = String.Empty
      Case "?"
        answerText = "Answer: Could not be calculated due to missing value(s)."
      Case Else
        answerText = "Answer: " & solveForString
    End Select

    Dim checkText As String = problemText & vbNewLine & vbNewLine & answerText
    TextBoxCheck.Text = checkText
  End Sub

End Class
