' Builds the compound-interest word-problem templates and turns them into finished problem text.
' Each template has placeholder tags and a SolveFor code for the unknown quantity: 0 Interest, 1
' Principal, 2 Time, 3 Rate, 4 Balance. GetProblemText fills the tags with formatted values. The
' compounding helpers share integer codes 0–5, annually through daily.
' GetSelectedCompoundingRatesArray turns a flag set into those codes. GetNumberOfPeriods and
' GetCompoundRate turn one code into periods per year or the word used for the <cp> tag.
Imports ZallaLor.MathResourceStudio7.WordProblems

Namespace ConsumerMath
Module CompoundInterestUtilities
    ''' <summary>
    ''' Returns 29 active templates grouped by SolveFor: six for Interest, six for Principal, six
    ''' for Time, six for Rate and five for Balance. Each template is built on the reused
    ''' tempTemplate variable, but a New instance is made before each Add. Because of that, the
    ''' entries are separate objects rather than one object changed 29 times.
    ''' </summary>
    Public Function GetDefaultTemplates() As MyCollections.TCollection(Of WordProblemTemplate)

        Dim tempTemplate As WordProblemTemplate
        Dim defaultTemplates As New MyCollections.TCollection(Of WordProblemTemplate)

        tempTemplate = New WordProblemTemplate
        ' The tags stand for principal <p>, rate <r>, time <t>, interest <i>, balance <b> and
        ' compounding <cp>; GetProblemText replaces each one. A template names only the values its
        ' question gives, and its SolveFor says which quantity the reader must find.
        tempTemplate.Text = "How much interest is earned on <p> at <r> compounded <cp> for <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 0
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you put <p> into a savings account that earns <r> compounded <cp>, how much interest will you receive at the end of <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 0
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "How much interest is earned on a principal of <p> invested at an interest rate of <r> compounded <cp> for <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 0
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you borrow <p> for <t> at an interest rate of <r> compounded <cp>, how much interest will you pay?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 0
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "How much interest does a <p> investment earn at <r> compounded <cp> over <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 0
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        ' This Interest template gives the balance <b> instead of asking for it, so the interest
        ' is the balance minus the principal. Other groups likewise mix templates that give <i>
        ' with templates that give <b>.
        tempTemplate.Text = "If the balance at the end of <t> on an investment of <p> that has been invested at a rate of <r> compounded <cp> is <b>, how much was the interest?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 0
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "How much principal must be invested to earn <i> in <t> at an interest rate of <r> compounded <cp>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 1
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you put money into a savings account that earns <i> over <t> at a rate of <r> compounded <cp>, how much money did you put into the account?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 1
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "The ending balance on an investment is <b>. If the principal was invested at <r> compounded <cp> for <t>, what was the principal?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 1
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you take out a loan that costs <i> over <t> at an interest rate of <r> compounded <cp>, how much was the loan for?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 1
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If an investment over <t> at a rate of <r> compounded <cp> results in a final balance of <b>, what was the original investment?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 1
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "<i> is earned on funds invested at a rate of <r> compounded <cp> over <t>. What was the amount of the original investment?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 1
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "How long must <p> be invested at a rate of <r> compounded <cp> to earn <i> in interest?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 2
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If a loan is taken out for <p> at <r> compounded <cp> and costs <i>, how long was the loan for?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 2
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "You put <p> into a savings account with an interest rate of <r> compounded <cp> which earns <i> over a period of time. How long was the period of time?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 2
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "Your final balance on an investment of <p> invested at <r> compounded <cp> was <b>. For what period of time did you invest?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 2
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you received <i> on <p> invested at a rate of <r> compounded <cp>, for how long did you invest the principal?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 2
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If a principal of <p> was invested at a rate of <r> compounded <cp> and terminates with a balance of <b>, how long was the money invested for?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 2
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "What is the interest rate if a principal of <p> earns <i> in interest compounded <cp> in <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 3
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "You invested <p> and after <t> the total amount of the investment was <b>. What was the interest rate if it was compounded <cp>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 3
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you put <p> into a savings account and after <t> the balance is <b>, what was the interest rate if it was compounded <cp>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 3
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "What was the interest rate if your balance on an investment of <p> at the end of <t> is <b> and the interest was compounded <cp>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 3
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "At what rate was an investment made that obtains <i> in interest compounded <cp> on <p> over <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 3
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "The cost of a loan for <p> over <t> is <i> compounded <cp>. What was the rate on the loan?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 3
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        ' <t> appears twice here, and GetProblemText replaces both with the same time text.
        tempTemplate.Text = "If you put <p> in a savings account that pays <r> compounded <cp> for <t> what is the amount of money you will have at the end of the <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 4
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "What will the final balance be for <p> invested at <r> compounded <cp> for <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 4
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you invest <p> at an interest rate of <r> compounded <cp>, how much money will you have after <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 4
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "You take out a loan for <p> at an interest rate of <r> compounded <cp> for <t>. What is the total amount that you will have at the end of the <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 4
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "If you borrow <p> at <r> compounded <cp> for <t>, how much will you pay back by the end of the term?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 4
        defaultTemplates.Add(tempTemplate)

        tempTemplate = New WordProblemTemplate
        tempTemplate.Text = "You put <p> into an investment at <r> compounded <cp> for <t>. What will the balance be at the end of <t>?"
        tempTemplate.Active = True
        tempTemplate.SolveFor = 4
        defaultTemplates.Add(tempTemplate)

        ' The caller receives the result of the collection's Clone rather than the local
        ' collection itself.
        Return defaultTemplates.Clone

    End Function

    ''' <summary>
    ''' Builds a single template with the same text, Active flag and SolveFor 0 as the first default
    ''' template. A new instance is made on every call, and its Clone is returned.
    ''' </summary>
    Function GetSafetyProblemTemplate() As WordProblemTemplate

        Dim safetyTemplate As New WordProblemTemplate
        safetyTemplate.Text = "How much interest is earned on <p> at <r> compounded <cp> for <t>?"
        safetyTemplate.Active = True
        safetyTemplate.SolveFor = 0

        Return safetyTemplate.Clone

    End Function

    ''' <summary>
    ''' Fills a template's tags with values that are already formatted, then capitalizes the result.
    ''' Each replacement uses Regex.Replace. The tags contain no regex metacharacters, so they match
    ''' literally, and every occurrence is replaced. Every argument must be non-Nothing: the money
    ''' strings have .Replace called on them, and Regex.Replace rejects a null input or replacement.
    ''' </summary>
    Public Function GetProblemText(principal As String, rate As String, time As String, interest As String, balance As String, compounding As String, template As String) As String

        Dim problem As String = String.Empty

        problem = template
        ' Each "$" in a money value is doubled so the value is copied literally rather than read
        ' as a substitution (a bare "$0.50" would insert the matched "<p>" in place of "$0").
        problem = Text.RegularExpressions.Regex.Replace(problem, "<p>", principal.Replace("$", "$$"))
        ' The rate, time and compounding strings are passed as replacements without doubling "$".
        problem = Text.RegularExpressions.Regex.Replace(problem, "<r>", rate)
        problem = Text.RegularExpressions.Regex.Replace(problem, "<t>", time)
        problem = Text.RegularExpressions.Regex.Replace(problem, "<i>", interest.Replace("$", "$$"))
        problem = Text.RegularExpressions.Regex.Replace(problem, "<b>", balance.Replace("$", "$$"))
        problem = Text.RegularExpressions.Regex.Replace(problem, "<cp>", compounding)
        ' Capitalization runs after all substitutions, so it sees the final text. This matters for
        ' templates that begin with a tag, such as "<i> is earned…", which then begin with the
        ' inserted value.
        problem = StringUtilities.CapitalizeText(problem)

        Return problem

    End Function

    ''' <summary>
    ''' Converts a flag combination into the ascending list of compounding codes that
    ''' GetNumberOfPeriods and GetCompoundRate accept. For example, Quarterly Or Monthly gives [2,
    ''' 3]. The list holds boxed Integers.
    ''' </summary>
    Function GetSelectedCompoundingRatesArray(compoundingRates As CompoundingRatesEnumerations) As ArrayList

        Dim rates As New ArrayList

        If (compoundingRates And CompoundingRatesEnumerations.Annually) = CompoundingRatesEnumerations.Annually Then rates.Add(0)
        If (compoundingRates And CompoundingRatesEnumerations.Semiannually) = CompoundingRatesEnumerations.Semiannually Then rates.Add(1)
        If (compoundingRates And CompoundingRatesEnumerations.Quarterly) = CompoundingRatesEnumerations.Quarterly Then rates.Add(2)
        If (compoundingRates And CompoundingRatesEnumerations.Monthly) = CompoundingRatesEnumerations.Monthly Then rates.Add(3)
        If (compoundingRates And CompoundingRatesEnumerations.Weekly) = CompoundingRatesEnumerations.Weekly Then rates.Add(4)
        If (compoundingRates And CompoundingRatesEnumerations.Daily) = CompoundingRatesEnumerations.Daily Then rates.Add(5)

        ' If no flag is set, the list falls back to [0], annual compounding, so callers never
        ' receive an empty list.
        If rates.Count = 0 Then rates.Add(0)
        Return rates

    End Function

    ''' <summary>
    ''' Maps a compounding code to periods per year: 0→1, 1→2, 2→4, 3→12, 4→52, 5→365. Any other
    ''' code leaves n at its default of 0.
    ''' </summary>
    Function GetNumberOfPeriods(compoundingRate As Integer) As Integer

        Dim n As Integer

        Select Case compoundingRate
            Case 0
                n = 1
            Case 1
                n = 2
            Case 2
                n = 4
            Case 3
                n = 12
            Case 4
                n = 52
            Case 5
                n = 365
        End Select

        Return n

    End Function

    ''' <summary>
    ''' Gives the adverb that GetProblemText inserts for &lt;cp&gt;; for example, code 3 becomes
    ''' "monthly". Codes outside 0–5 give an empty string.
    ''' </summary>
    Function GetCompoundRate(compoundingRate As Integer) As String

        Dim rate As String = String.Empty

        Select Case compoundingRate
            Case 0
                rate = "annually"
            Case 1
                rate = "semiannually"
            Case 2
                rate = "quarterly"
            Case 3
                rate = "monthly"
            Case 4
                rate = "weekly"
            Case 5
                rate = "daily"
        End Select

        Return rate

    End Function

    ''' <summary>
    ''' Inverse of GetSolveForInteger for codes 0–4. Any other code returns an empty string.
    ''' </summary>
    Function GetSolveForString(solveFor As Integer) As String

        Dim solveForString As String = String.Empty

        Select Case solveFor
            Case 0
                solveForString = "Interest"
            Case 1
                solveForString = "Principal"
            Case 2
                solveForString = "Time"
            Case 3
                solveForString = "Rate"
            Case 4
                solveForString = "Balance"
        End Select

        Return solveForString

    End Function

    ''' <summary>
    ''' Inverse of GetSolveForString. A string that matches none of the five names returns 0, which
    ''' is the same result as "Interest".
    ''' </summary>
    Function GetSolveForInteger(solveFor As String) As Integer

        Dim solveForInteger As Integer

        Select Case solveFor
            Case "Interest"
                solveForInteger = 0
            Case "Principal"
                solveForInteger = 1
            Case "Time"
                solveForInteger = 2
            Case "Rate"
                solveForInteger = 3
            Case "Balance"
                solveForInteger = 4
        End Select

        Return solveForInteger

    End Function

End Module
End Namespace
