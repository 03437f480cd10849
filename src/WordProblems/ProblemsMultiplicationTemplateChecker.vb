' Builds a single sample of a multiplication word problem so a template can be checked before use.
' CheckTemplate hands the form's TemplateText to PreviewTemplate. PreviewTemplate draws two
' factors from the configured ranges and picks one object and two names each from the mixed, male
' and female collections. ProblemsMultiplicationUtilities turns these and the product into problem
' text and an answer, which replace whatever TextBoxCheck showed. Every draw uses
' FormWorkspace.MyRandom, so repeated checks can show different samples.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities

Namespace WordProblems
Public Class ProblemsMultiplicationTemplateChecker
    Inherits ProblemTemplateChecker


    ''' <summary>
    ''' Only GetProblemText receives this format, so it changes how numbers appear in the problem
    ''' text but not the answer from GetSolution.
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
        ' Each low bound goes through CheckMinValue together with its high bound before any
        ' drawing. The returned value, not the raw property, is what the Random.Next calls below
        ' use.
        firstValueMin = CheckMinValue(firstValueMin, firstValueMax)
        secondValueMin = CheckMinValue(secondValueMin, secondValueMax)

        'get name and object collections
        Dim obColl As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects1)
        Dim mNameColl As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        ' Two indexes are requested per collection because the template may name two people of
        ' each kind. They come back in an ArrayList and are converted with CInt when used.
        Dim mNamesIndexList As ArrayList = GetRandomIndexArray(mNameColl.Count, 2)
        Dim mnColl As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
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

        ' Random.Next excludes its upper bound, so the +1 keeps the high value reachable. With the
        ' defaults both factors lie in 2 to 9 and ans ranges from 4 to 81; for example, 7 and 6
        ' give 42.
        Dim v1 As Int32 = FormWorkspace.MyRandom.Next(firstValueMin, firstValueMax + 1)
        Dim v2 As Int32 = FormWorkspace.MyRandom.Next(secondValueMin, secondValueMax + 1)
        Dim ans As Int32 = v1 * v2

        Dim preamble As String = "This is a sample of how your problem will appear when the tags are replaced with data selected from the current value ranges, name collection, and object collection as set in the exercise set options:" & vbCrLf & vbCrLf

        'get the text for the problem and the solution
        Dim problemText As String = ProblemsMultiplicationUtilities.GetProblemText(v1, v2, ans, template, m1Name, m2Name, mn1Name, mn2Name, fn1Name, fn2Name, obSing, obPlur, NumberFormat)
        Dim solutionLabel As String = String.Empty

        Dim solutionText As String = ProblemsMultiplicationUtilities.GetSolution(template, v1, v2, ans)
        ' Because of Trim, a blank or whitespace-only solution yields no answer line. A lone ?
        ' from GetSolution becomes the missing-value message instead of being shown as the answer.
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
