' Supplies simple-interest word-problem templates and turns a chosen template into finished
' problem text. Each template holds a question with the placeholders <p>, <r>, <t>, <i> and <b>,
' plus a SolveFor code from 0 to 4 that marks which quantity the question asks for.
' GetSolveForString and GetSolveForInteger convert that code to and from its name. A caller takes
' templates from GetDefaultTemplates, or the single fallback from GetSafetyProblemTemplate. It
' then passes a template's text and the five value strings to GetProblemText.
' ShoppingProblemTemplate is a separate copyable record that holds an index, text, an active flag
' and a SolveFor code.
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.WordProblems

Namespace ConsumerMath
''' <summary>
''' Carries four plain settings and has no behaviour except copying itself through ICloneable.
''' </summary>
Public Class ShoppingProblemTemplate
    Implements ICloneable

    Private _index As Integer
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Private _text As String
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here checks the range of this code. GetSolveForString names only 0 through 4, so any
    ''' other value maps to an empty name.
    ''' </summary>
    Private _solveFor As Integer
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As ShoppingProblemTemplate
        ' MemberwiseClone copies all four fields. The only reference field is an immutable String,
        ' so setting a property on the copy leaves the original unchanged.
        c = DirectCast(Me.MemberwiseClone(), ShoppingProblemTemplate)
        Return c
    End Function

End Class

Module SimpleInterestUtilities
    ''' <summary>
    ''' Builds thirty active templates, six for each SolveFor code in the order 0 through 4. Within
    ''' a group the given quantities differ: one interest question supplies &lt;b&gt; and &lt;p&gt;,
    ''' and one principal question supplies only &lt;b&gt;, &lt;r&gt; and &lt;t&gt;. The caller
    ''' therefore cannot tell from the code alone which values a template needs, and should pass all
    ''' five to GetProblemText.
    ''' </summary>
    Public Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
        Dim result As New TCollection(Of WordProblemTemplate)

        ' The one variable is reused, but each template is created with New before its fields are
        ' set and it is added to the collection.
        Dim t As WordProblemTemplate

        'Interest
        t = New WordProblemTemplate
        t.Text = "How much interest is earned on <p> at <r> for <t>?"
        t.Active = True
        t.SolveFor = 0
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you put <p> into a savings account that earns <r>, how much interest will you receive at the end of <t>?"
        t.Active = True
        t.SolveFor = 0
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "How much interest is earned on a principal of <p> invested at an interest rate of <r> for <t>?"
        t.Active = True
        t.SolveFor = 0
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you borrow <p> for <t> at an interest rate of <r>, how much interest will you pay?"
        t.Active = True
        t.SolveFor = 0
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "How much interest does a <p> investment earn at <r> over <t>?"
        t.Active = True
        t.SolveFor = 0
        result.Add(t)

        t = New WordProblemTemplate
        ' Although this asks for interest, it gives the balance as well as the principal, so the
        ' values passed in must agree with each other for the question to make sense.
        t.Text = "If the balance at the end of <t> on an investment of <p> that has been invested at a rate of <r> is <b>, how much was the interest?"
        t.Active = True
        t.SolveFor = 0
        result.Add(t)

        'Principal
        t = New WordProblemTemplate
        t.Text = "How much principal must be invested to earn <i> in <t> at an interest rate of <r>?"
        t.Active = True
        t.SolveFor = 1
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you put money into a savings account that earns <i> over <t> at a rate of <r>, how much money did you put into the account?"
        t.Active = True
        t.SolveFor = 1
        result.Add(t)

        t = New WordProblemTemplate
        ' This template has no <p> or <i>, so the principal and interest strings passed with it
        ' are not used.
        t.Text = "The ending balance on an investment is <b>. If the principal was invested at <r> for <t>, what was the principal?"
        t.Active = True
        t.SolveFor = 1
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you take out a loan that costs <i> over <t> at an interest rate of <r>, how much was the loan for?"
        t.Active = True
        t.SolveFor = 1
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If an investment over <t> at a rate of <r> results in a final balance of <b>, what was the original investment?"
        t.Active = True
        t.SolveFor = 1
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "<i> is earned on funds invested at a rate of <r> over <t>. What was the amount of the original funds?"
        t.Active = True
        t.SolveFor = 1
        result.Add(t)

        'Time
        t = New WordProblemTemplate
        t.Text = "How long must <p> be invested at a rate of <r> to earn <i> in interest?"
        t.Active = True
        t.SolveFor = 2
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If a loan is taken out for <p> at <r> and costs <i>, how long was the loan for?"
        t.Active = True
        t.SolveFor = 2
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "You put <p> into a savings account with an interest rate of <r> which earns <i> over a period of time. How long was the period of time?"
        t.Active = True
        t.SolveFor = 2
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "Your final balance on an investment of <p> invested at <r> was <b>. For what period of time did you invest?"
        t.Active = True
        t.SolveFor = 2
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you received <i> on <p> invested at a rate of <r>, for how long did you invest the principal?"
        t.Active = True
        t.SolveFor = 2
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If a principal of <p> was invested at a rate of <r> and terminates with a balance of <b>, how long was the money invested for?"
        t.Active = True
        t.SolveFor = 2
        result.Add(t)

        'Rate
        t = New WordProblemTemplate
        t.Text = "What is the interest rate if a principal of <p> earns <i> in interest in <t>?"
        t.Active = True
        t.SolveFor = 3
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "You invested <p> and received <b> after <t>. What was the interest rate?"
        t.Active = True
        t.SolveFor = 3
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you put <p> into a savings account and after <t> the balance is <b>, what was the interest rate?"
        t.Active = True
        t.SolveFor = 3
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "What was the interest rate if your balance on an investment of <p> at the end of <t> is <b>?"
        t.Active = True
        t.SolveFor = 3
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "At what rate was an investment made that obtains <i> on <p> over <t>?"
        t.Active = True
        t.SolveFor = 3
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "The cost of a loan for <p> over <t> is <i>. What was the rate on the loan?"
        t.Active = True
        t.SolveFor = 3
        result.Add(t)

        'Balance
        t = New WordProblemTemplate
        t.Text = "If you put <p> in a savings account that pays <r> for <t> what is the amount of money you will have at the end of the <t>?"
        t.Active = True
        t.SolveFor = 4
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "What will the final balance be for <p> invested at <r> for <t>?"
        t.Active = True
        t.SolveFor = 4
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you invest <p> at an interest rate of <r>, how much money will you have after <t>?"
        t.Active = True
        t.SolveFor = 4
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "You take out a loan for <p> at an interest rate of <r> for <t>. What is the total amount that you will have at the end of the <t>?"
        t.Active = True
        t.SolveFor = 4
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "If you borrow <p> at <r> for <t>, how much will you pay back by the end of the term?"
        t.Active = True
        t.SolveFor = 4
        result.Add(t)

        t = New WordProblemTemplate
        t.Text = "You put <p> into an investment at <r> for <t>. What will the balance be at the end of <t>?"
        t.Active = True
        t.SolveFor = 4
        result.Add(t)

        ' The caller receives the collection returned by TCollection.Clone rather than the list
        ' built here.
        Return DirectCast(result.Clone(), TCollection(Of WordProblemTemplate))
    End Function

    ''' <summary>
    ''' Builds one active interest template whose text matches the first default template, and hands
    ''' back a clone of it. This gives callers a usable template even when they need a single known
    ''' one.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As WordProblemTemplate
        Dim result As New WordProblemTemplate
        result.Text = "How much interest is earned on <p> at <r> for <t>?"
        result.Active = True
        result.SolveFor = 0
        Return DirectCast(result.Clone(), WordProblemTemplate)
    End Function

    ''' <summary>
    ''' Every occurrence of each placeholder is replaced, so a placeholder used twice (the &lt;t&gt;
    ''' in some balance templates) gets the same value both times. Placeholders absent from the
    ''' template are left alone and their values go unused. A null value throws.
    ''' </summary>
    Public Function GetProblemText(principal As String, rate As String, time As String, interest As String, balance As String, template As String) As String
        Dim result As String = String.Empty

        result = template

        ' Each "$" in a value is doubled so the value is copied literally rather than read as a
        ' substitution. The order matters: a value containing a placeholder replaced later (such
        ' as "<t>" inside the interest text) is itself substituted.
        result = Regex.Replace(result, "<i>", interest.Replace("$", "$$"))
        result = Regex.Replace(result, "<p>", principal.Replace("$", "$$"))
        result = Regex.Replace(result, "<r>", rate.Replace("$", "$$"))
        result = Regex.Replace(result, "<t>", time.Replace("$", "$$"))
        result = Regex.Replace(result, "<b>", balance.Replace("$", "$$"))

        ' Capitalization runs only after every substitution, so it works on the finished sentence.
        ' This includes the template that opens with <i>, whose sentence begins with the interest
        ' value.
        result = StringUtilities.CapitalizeText(result)

        Return result
    End Function

    ''' <summary>
    ''' The integer-to-name direction of the SolveFor mapping. A code outside 0 to 4 matches no Case
    ''' and returns an empty string, not an error.
    ''' </summary>
    Public Function GetSolveForString(solveFor As Integer) As String
        Dim result As String = String.Empty

        Select Case solveFor
            Case 0
                result = "Interest"
            Case 1
                result = "Principal"
            Case 2
                result = "Time"
            Case 3
                result = "Rate"
            Case 4
                result = "Balance"
        End Select

        Return result

    End Function

    ''' <summary>
    ''' The reverse of GetSolveForString for its five names, so each code from 0 to 4 survives a
    ''' round trip through both functions. Any other text leaves result at its default of 0. That is
    ''' the same value as "Interest", so an unrecognized name cannot be told apart from Interest.
    ''' </summary>
    Public Function GetSolveForInteger(solveFor As String) As Integer
        Dim result As Integer

        Select Case solveFor
            Case "Interest"
                result = 0
            Case "Principal"
                result = 1
            Case "Time"
                result = 2
            Case "Rate"
                result = 3
            Case "Balance"
                result = 4
        End Select

        Return result
    End Function

End Module

End Namespace
