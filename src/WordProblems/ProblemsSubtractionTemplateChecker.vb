' Builds a single sample of a subtraction word problem so a template can be checked before use.
' CheckTemplate hands TemplateText to PreviewTemplate. PreviewTemplate draws two values, orders
' them so the difference is not negative, and picks one object and two names each from the mixed,
' male and female collections. ProblemsSubtractionUtilities turns these into problem text and an
' answer, which replace the contents of TextBoxCheck. Draws come from FormWorkspace.MyRandom, so
' each check can show a different sample.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities

Namespace WordProblems
Public Class ProblemsSubtractionTemplateChecker
    Inherits ProblemTemplateChecker


    ''' <summary>
    ''' GetProblemText receives this format, but GetSolution gets only the raw values, so the format
    ''' affects the problem text alone. Both ranges default to 2 through 9 inclusive.
    ''' </summary>
    Public Property NumberFormat As NumberFormatType = NumberFormatType.AllNumbersAsWords
    Public Property FirstValueRangeHigh As Int32 = 9
    Public Property FirstValueRangeLow As Int32 = 2
    Public Property SecondValueRangeHigh As Int32 = 9
    Public Property SecondValueRangeLow As Int32 = 2

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Template Check and Preview"
    End Sub


    ''' <summary>
    ''' template check button clicked
    ''' </summary>
    Public Overrides Sub CheckTemplate()
        PreviewTemplate(TemplateText)
    End Sub

    Private Sub PreviewTemplate(ByVal template As String)
        Dim firstValueMin As Int32 = FirstValueRangeLow
        Dim firstValueMax As Int32 = FirstValueRangeHigh
        Dim secondValueMin As Int32 = SecondValueRangeLow
        Dim secondValueMax As Int32 = SecondValueRangeHigh
        ' Each low bound goes through CheckMinValue together with its high bound. The returned
        ' minimum, not the property itself, feeds the draws below.
        firstValueMin = CheckMinValue(firstValueMin, firstValueMax)
        secondValueMin = CheckMinValue(secondValueMin, secondValueMax)

        'get name and object collections
        Dim obColl As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects1)
        Dim mNameColl As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        Dim mNamesIndexList As ArrayList = GetRandomIndexArray(mNameColl.Count, 2)
        Dim mnColl As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
        ' Each name collection is asked for two random indexes, giving the template two distinct
        ' slots per kind of name.
        Dim mnNamesIndexList As ArrayList = GetRandomIndexArray(mnColl.Count, 2)
        Dim fnColl As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
        Dim fnNamesIndexList As ArrayList = GetRandomIndexArray(fnColl.Count, 2)

        'get objects
        Dim obIndex As Int32 = FormWorkspace.MyRandom.Next(obColl.Count)
        Dim obSing As String = obColl(obIndex).Singular
        Dim obPlur As String = obColl(obIndex).Plural

        'get names
        Dim m1Name As String = mNameColl(CInt(mNamesIndexList(0))).Name
        Dim m2Name As String = mNameColl(CInt(mNamesIndexList(1))).Name
        Dim mn1Name As String = mnColl(CInt(mnNamesIndexList(0))).Name
        Dim mn2Name As String = mnColl(CInt(mnNamesIndexList(1))).Name
        Dim fn1Name As String = fnColl(CInt(fnNamesIndexList(0))).Name
        Dim fn2Name As String = fnColl(CInt(fnNamesIndexList(1))).Name

        ' Random.Next excludes its upper bound, so adding 1 makes the configured high value a
        ' possible draw.
        Dim v1 As Int32 = FormWorkspace.MyRandom.Next(firstValueMin, firstValueMax + 1)
        Dim v2 As Int32 = FormWorkspace.MyRandom.Next(secondValueMin, secondValueMax + 1)
        ' The two draws are ordered so the larger comes first and the difference is never
        ' negative; the defaults give 0 to 7.
        If v2 > v1 Then
            ' If the draws are v1 = 3 and v2 = 8, swapValue exchanges them, giving v1 = 8, v2 = 3
            ' and ans = 5. After a swap, v1 holds a value from the second range, so
            ' FirstValueRange does not bound v1 alone.
            Dim swapValue As Int32 = v1
            v1 = v2
            v2 = swapValue
        End If
        Dim ans As Int32 = v1 - v2

        Dim preamble As String = "This is a sample of how your problem will appear when the tags are replaced with data selected from the current value ranges, name collection, and object collection as set in the exercise set options:" & vbCrLf & vbCrLf

        'get the text for the problem and the solution
        Dim problemText As String = ProblemsSubtractionUtilities.GetProblemText(v1, v2, ans, template, m1Name, m2Name, mn1Name, mn2Name, fn1Name, fn2Name, obSing, obPlur, NumberFormat)
        Dim solutionLabel As String = String.Empty

        ' GetSolution receives the values after the swap, so the answer agrees with the problem
        ' text built from the same v1, v2 and ans.
        Dim solutionText As String = ProblemsSubtractionUtilities.GetSolution(template, v1, v2, ans)
        ' Because of Trim, a blank or whitespace-only solution adds no answer line, and a lone ?
        ' is shown as a missing-value message.
        Select Case solutionText.Trim
            Case String.Empty
                solutionLabel = String.Empty
            Case "?"
                solutionLabel = "Answer: Could not be calculated due to missing value(s)."
            Case Else
                solutionLabel = "Answer: " & solutionText
        End Select

        Dim totalText As String = problemText & vbCrLf & vbCrLf & solutionLabel
        Me.TextBoxCheck.Text = totalText

    End Sub
End Class
End Namespace
