' Supplies the built-in wages word-problem templates and turns a template into finished problem
' text by swapping its placeholders for formatted values. Each template pairs text holding tokens
' such as <hr>, <hw>, <gp>, <np>, <d>, <dp>, <nm> and <nf> with the quantity the learner must
' find. WagesValueSet.CreateQuestion computes the values and calls GetProblemText to fill them in.
' GetSolveForString and GetSolveForInteger convert between SolveForOption values and their display
' names in both directions.
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Text.RegularExpressions

Namespace ConsumerMath
Module WagesUtilities

    ''' <summary>
    ''' Builds eight active templates: two ask for gross pay, three for net pay, two for the hourly
    ''' rate and one for hours worked. Where a pronoun appears, &lt;nm&gt; templates use male
    ''' pronouns and &lt;nf&gt; templates female ones. A clone of the list is returned.
    ''' </summary>
    Public Function GetDefaultTemplates() As MyCollections.TCollection(Of MathResourceStudio7.WordProblems.WordProblemTemplate)
        Dim templates As New MyCollections.TCollection(Of MathResourceStudio7.WordProblems.WordProblemTemplate)
        Dim newTemplate As WordProblems.WordProblemTemplate

        newTemplate = New WordProblems.WordProblemTemplate
        newTemplate.Text = "How much will <nm> earn if he earns <hr> per hour and works <hw>?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.GrossPay
        templates.Add(newTemplate)

        newTemplate = New WordProblems.WordProblemTemplate
        newTemplate.Text = "<nf> baby-sat for <hw> over two weeks. She earned <hr> an hour. What was her gross pay?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.GrossPay
        templates.Add(newTemplate)

        newTemplate = New WordProblems.WordProblemTemplate
        newTemplate.Text = "How much will <nf> earn if she earns <hr> for each hour worked, works <hw>, and has payroll deductions of <d>?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.NetPay
        templates.Add(newTemplate)

        newTemplate = New WordProblems.WordProblemTemplate
        newTemplate.Text = "What is <nm>'s net pay if he earns <hr> for each hour worked, works <hw>, and has payroll deductions of <dp>?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.NetPay
        templates.Add(newTemplate)

        newTemplate = New WordProblems.WordProblemTemplate
        newTemplate.Text = "<nf>'s gross pay is <gp>. After deductions of <dp> what is her net pay?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.NetPay
        templates.Add(newTemplate)

        newTemplate = New WordProblems.WordProblemTemplate
        ' A template can quote net pay while asking for the rate because CreateQuestion derives
        ' every amount from the same rate and hours, so all quoted values agree.
        newTemplate.Text = "If <nm> earns <np> after deductions of <d> and after working <hw> what is the hourly rate?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.HourlyRate
        templates.Add(newTemplate)

        newTemplate = New WordProblems.WordProblemTemplate
        newTemplate.Text = "If <nf> earns <gp> after working <hw> what is the hourly rate?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.HourlyRate
        templates.Add(newTemplate)

        newTemplate = New WordProblems.WordProblemTemplate
        newTemplate.Text = "<nm>'s net pay is <np> after deductions of <d>. He makes <hr> per hour. How many hours did he work?"
        newTemplate.Active = True
        newTemplate.SolveFor = WagesValueSet.SolveForOption.HoursWorked
        templates.Add(newTemplate)

        Return templates.Clone
    End Function

    ''' <summary>
    ''' Returns one active gross-pay template, built anew on each call and separate from the default
    ''' list.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As MathResourceStudio7.WordProblems.WordProblemTemplate
        Dim targetTemplate As New WordProblems.WordProblemTemplate
        targetTemplate.Text = "How much will <nm> earn if he earns <hr> and works <hw>?"
        targetTemplate.Active = True
        targetTemplate.SolveFor = WagesValueSet.SolveForOption.GrossPay
        Return targetTemplate.Clone
    End Function

    Public Function GetProblemText(ByVal problemTemplate As String, ByVal grossPay As String, ByVal netPay As String, ByVal hourlyRate As String, ByVal hoursWorked As String, ByVal deductionsPercent As String, ByVal deductions As String, ByVal name1 As String, ByVal nameMale1 As String, ByVal nameFemale1 As String, ByVal solveFor As Integer) As String
        Dim returnValue As String = String.Empty
        returnValue = problemTemplate
        ' Regex.Replace treats $ in the replacement as a substitution marker, so each $ in a
        ' currency string is doubled to come out as one literal $; for example $12.50 is passed as
        ' $$12.50.
        returnValue = Regex.Replace(returnValue, "<gp>", grossPay.Replace("$", "$$"))
        returnValue = Regex.Replace(returnValue, "<np>", netPay.Replace("$", "$$"))
        returnValue = Regex.Replace(returnValue, "<hr>", hourlyRate.Replace("$", "$$"))
        ' Hours and the percent string are inserted as they are, with no $ doubling.
        returnValue = Regex.Replace(returnValue, "<hw>", hoursWorked)
        returnValue = Regex.Replace(returnValue, "<dp>", deductionsPercent)
        ' Replacing <dp> before <d> does not matter, since the closing > keeps <d> from matching
        ' inside <dp>; the same holds for <n> and <nm>.
        returnValue = Regex.Replace(returnValue, "<d>", deductions.Replace("$", "$$"))
        returnValue = Regex.Replace(returnValue, "<n>", name1)
        returnValue = Regex.Replace(returnValue, "<nm>", nameMale1)
        returnValue = Regex.Replace(returnValue, "<nf>", nameFemale1)
        ' Capitalization runs after all substitutions, so it sees names and values already in
        ' place.
        returnValue = StringUtilities.CapitalizeText(returnValue)
        Return returnValue
    End Function

    ''' <summary>
    ''' An integer outside the six SolveForOption values matches no case and yields an empty string.
    ''' </summary>
    Public Function GetSolveForString(ByVal solveFor As Integer) As String
        Dim returnValue As String = String.Empty
        Select Case solveFor
            Case WagesValueSet.SolveForOption.GrossPay
                returnValue = "Gross Pay"
            Case WagesValueSet.SolveForOption.NetPay
                returnValue = "Net Pay"
            Case WagesValueSet.SolveForOption.HourlyRate
                returnValue = "Hourly Rate"
            Case WagesValueSet.SolveForOption.HoursWorked
                returnValue = "Hours Worked"
            Case WagesValueSet.SolveForOption.DeductionsPercent
                returnValue = "Deductions Percent"
            Case WagesValueSet.SolveForOption.Deductions
                returnValue = "Deductions"
        End Select
        Return returnValue
    End Function

    ''' <summary>
    ''' Inverse of GetSolveForString; an unrecognized name leaves the result at 0, which is the
    ''' value of GrossPay.
    ''' </summary>
    Public Function GetSolveForInteger(ByVal solveFor As String) As Integer
        Dim returnValue As Integer
        Select Case solveFor
            Case "Gross Pay"
                returnValue = WagesValueSet.SolveForOption.GrossPay
            Case "Net Pay"
                returnValue = WagesValueSet.SolveForOption.NetPay
            Case "Hourly Rate"
                returnValue = WagesValueSet.SolveForOption.HourlyRate
            Case "Hours Worked"
                returnValue = WagesValueSet.SolveForOption.HoursWorked
            Case "Deductions Percent"
                returnValue = WagesValueSet.SolveForOption.DeductionsPercent
            Case "Deductions"
                returnValue = WagesValueSet.SolveForOption.Deductions
        End Select
        Return returnValue
    End Function

End Module
End Namespace
