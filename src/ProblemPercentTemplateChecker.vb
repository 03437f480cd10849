''' <summary>
''' Builds one sample percent word problem from the current template and shows it, with its answer,
''' in the check box. CheckTemplate passes TemplateText to PreviewTemplate. PreviewTemplate draws a
''' base value and a percent within the configured ranges and scales each by a random decimal
''' multiplier. It then derives the increase, the increased total and the decreased total. The
''' numbers, one random item and one name per name group go to ProblemsPercentUtilities, which
''' returns the problem text and the solution. Ranges, rounding, decimals and distribution come from
''' the properties set before CheckTemplate is called.
''' </summary>
Public Class ProblemPercentTemplateChecker
    Inherits ProblemTemplateChecker

    ''' <summary>
    ''' The base value range. Before any draw, the low bound is replaced by the result of
    ''' CheckMinValue(low, high).
    ''' </summary>
    Public Property ValueRangeHigh() As Integer = 9
    Public Property ValueRangeLow() As Integer = 2
    ''' <summary>
    ''' Passed unchanged to GetSolution together with the three derived results.
    ''' </summary>
    Public Property SolveFor() As Integer
    Public Property Decimals() As String = 0
    ''' <summary>
    ''' When True, each drawn base value goes through RoundToHighestValue before it is scaled by a
    ''' multiplier.
    ''' </summary>
    Public Property Round() As Boolean

    Public Property PercentRangeHigh() As Integer = 9
    Public Property PercentRangeLow() As Integer = 2
    Public Property PercentDecimals() As String = 0

    Public Property Distribution() As MathResourceStudio7.Enumerations.DistributionEnumeration = MathResourceStudio7.Enumerations.DistributionEnumeration.Balanced
    ''' <summary>
    ''' When True, PreviewTemplate redraws until the increase has no fractional part, up to a fixed
    ''' attempt cap.
    ''' </summary>
    Public Property FavorNonFractionalAnswers() As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Text = "Template Check and Preview"
    End Sub

    ''' <summary>
    ''' Previews whatever text TemplateText holds at the moment of the call.
    ''' </summary>
    Public Overrides Sub CheckTemplate()
        PreviewTemplate(Me.TemplateText)
    End Sub

    Private Sub PreviewTemplate(ByVal template As String)
        Dim p, v As Decimal
        Dim iValue As Long
        Dim valueLow As Integer = Me.ValueRangeLow
        Dim valueHigh As Integer = Me.ValueRangeHigh
        Dim percentLow As Integer = Me.PercentRangeLow
        Dim percentHigh As Integer = Me.PercentRangeHigh
        Dim value, percent As Decimal
        Dim percentArray() As Integer
        ' Each multiplier array is indexed by its own GetRandomCounter100 call, so the base value
        ' and the percent get independent decimal scaling.
        Dim percentMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Me.PercentDecimals, 100)
        Dim valueMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)
        valueLow = MyMath.Utilities.CheckMinValue(valueLow, valueHigh)
        percentLow = MyMath.Utilities.CheckMinValue(percentLow, percentHigh)
        Dim ranges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(valueLow, valueHigh)
        ' The percent pool always uses Balanced; the Distribution property only affects the
        ' base-value draw in GetRandomLong.
        percentArray = MyMath.Utilities.AcquirePercentValues(percentLow, percentHigh, Enumerations.DistributionEnumeration.Balanced)

        'set item and person names
        Dim problemItems As MyCollections.TCollection(Of WordProblems.ProblemObject) = WordProblems.ProblemUtilities.GetActiveObjectsCollection(Me.ProblemObjects1)
        Dim problemNamesMixed As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "mixed")
        Dim nameArrayMixed As ArrayList = MyMath.Utilities.GetRandomIndexArray(problemNamesMixed.Count, 2)
        Dim problemNamesMale As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "male")
        Dim nameArrayMale As ArrayList = MyMath.Utilities.GetRandomIndexArray(problemNamesMale.Count, 2)
        Dim problemNamesFemale As MyCollections.TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "female")
        Dim nameArrayFemale As ArrayList = MyMath.Utilities.GetRandomIndexArray(problemNamesFemale.Count, 2)
        ' One item index feeds both the singular and plural forms, so the two always name the same
        ' object.
        Dim problemItemIndex As Integer = FormWorkspace.MyRandom.Next(problemItems.Count)

        Dim itemSingular As String = problemItems.Item(problemItemIndex).Singular
        Dim itemPlural As String = problemItems.Item(problemItemIndex).Plural
        Dim nameMixed1 As String = problemNamesMixed.Item(CInt(nameArrayMixed.Item(0))).Name
        Dim nameMale1 As String = problemNamesMale.Item(CInt(nameArrayMale.Item(0))).Name
        Dim nameFemale1 As String = problemNamesFemale.Item(CInt(nameArrayFemale.Item(0))).Name
        Dim iFavor As Integer
        Dim percentIncreased, PercentBecomes, PercentDecreased As Decimal
        ' Redraws value, percent and multipliers together on each pass. For example, a base of 7
        ' at 15% gives 1.05, which is fractional, so it is drawn again.
        If Me.FavorNonFractionalAnswers = True Then
            iFavor = 0
            Do
                iValue = MyMath.Utilities.GetRandomLong(valueLow, valueHigh, Me.Distribution, ranges)
                If Me.Round = True Then
                    iValue = MyMath.Utilities.RoundToHighestValue(iValue)
                End If
                v = (iValue * valueMultipliers(MyMath.Utilities.GetRandomCounter100))
                percent = (percentArray(MyMath.Utilities.GetRandomCounter100))
                percent *= (percentMultipliers(MyMath.Utilities.GetRandomCounter100))
                p = v : value = percent
                ' value holds the percent, so the increase equals the base times percent/100. For
                ' example, a base of 40 at 15% gives 6, which becomes 46 when increased and 34
                ' when decreased.
                percentIncreased = p * (value * 0.01)
                PercentBecomes = p + percentIncreased
                PercentDecreased = p - percentIncreased

                If Not MyMath.Utilities.IsFractional(percentIncreased) = True Then
                    Exit Do
                End If
                iFavor += 1
                ' The loop stops after 1001 draws at most, and the last draw is kept even if its
                ' increase is still fractional.
                If iFavor > 1000 Then
                    Exit Do
                End If
            Loop
        Else
            iValue = MyMath.Utilities.GetRandomLong(valueLow, valueHigh, Me.Distribution, ranges)
            If Me.Round = True Then
                iValue = MyMath.Utilities.RoundToHighestValue(iValue)
            End If
            v = (iValue * valueMultipliers(MyMath.Utilities.GetRandomCounter100))
            percent = (percentArray(MyMath.Utilities.GetRandomCounter100))
            percent *= (percentMultipliers(MyMath.Utilities.GetRandomCounter100))
            p = v : value = percent
            percentIncreased = p * (value * 0.01)
            PercentBecomes = p + percentIncreased
            PercentDecreased = p - percentIncreased
        End If

        ' The problem text takes the percent and base value; the solution on the next line takes
        ' only the derived results.
        Dim problemText As String = WordProblems.ProblemsPercentUtilities.GetProblemText(value, p, template, nameMixed1, nameMale1, nameFemale1, itemSingular, itemPlural)
        Dim solution As String = WordProblems.ProblemsPercentUtilities.GetSolution(percentIncreased, PercentBecomes, PercentDecreased, template, Me.SolveFor)

        Dim answerText As String
        ' A blank solution shows no answer line. A lone "?" from GetSolution is shown as a
        ' missing-value message. Anything else is prefixed with "Answer: ".
        If solution.Trim = String.Empty Then
            answerText = String.Empty
        ElseIf solution.Trim = "?" Then
            answerText = "Answer: Could not be calculated due to missing value(s)."
        Else
            answerText = "Answer: " & solution
        End If

        ' Two line breaks leave one blank line between the problem and its answer in the preview
        ' box.
        Dim bothTexts As String = problemText & Microsoft.VisualBasic.vbCrLf & Microsoft.VisualBasic.vbCrLf & answerText
        Me.TextBoxCheck.Text = bothTexts

    End Sub

End Class
