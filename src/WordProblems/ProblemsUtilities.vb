Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace WordProblems
    ''' <summary>
    ''' Problem text and solution of the whole-number word problems. Tags: &lt;a1&gt; first value,
    ''' &lt;a2&gt; second value, &lt;s&gt; result, &lt;n1&gt;/&lt;n2&gt; names, &lt;nm1&gt;/&lt;nm2&gt; male
    ''' and &lt;nf1&gt;/&lt;nf2&gt; female names, &lt;os&gt;/&lt;op&gt; the object. The solution is the
    ''' one value whose tag the template leaves out; "?" when none or more than one is left out.
    ''' </summary>
    Friend NotInheritable Class ProblemTextUtilities
        ''' <summary>
        ''' Words are used only when 0 &lt;= value &lt;= limit. The limit is 9, 20 or 999999 by
        ''' format; any other format gets -1, so it always yields numerals. Example: 15 with
        ''' NumbersLessThanTenAsWords gives numerals, 15 with NumbersToTwentyAsWords goes through
        ''' SmallNumToWord, and 45 with AllNumbersAsWords goes through NumberToWords. Negative
        ''' values are always numerals.
        ''' </summary>
        Public Shared Function FormatValue(ByVal value As Integer, ByVal numberFormat As NumberFormatType) As String
            Dim limit As Integer
            Select Case numberFormat
                Case NumberFormatType.NumbersLessThanTenAsWords : limit = 9
                Case NumberFormatType.NumbersToTwentyAsWords : limit = 20
                Case NumberFormatType.AllNumbersAsWords : limit = 999999
                Case Else : limit = -1
            End Select
            If value >= 0 AndAlso value <= limit Then
                If value <= 20 Then Return ProblemUtilities.SmallNumToWord(value).Trim
                Return ProblemUtilities.NumberToWords(value).Trim
            End If
            Return MyMath.Utilities.NumberToCurrentCultureFormat(value)
        End Function

        ''' <summary>
        ''' Replace swaps every occurrence of a tag. Numbers are substituted first, then objects
        ''' through InsertObjects with the same format, then names, which are inserted as given.
        ''' CapitalizeText runs last on the finished text.
        ''' </summary>
        Public Shared Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String,
                                       ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String,
                                       ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String,
                                       ByVal pluralObject As String, ByVal numberFormat As NumberFormatType) As String
            Dim s As String = template
            s = s.Replace("<a1>", FormatValue(value1, numberFormat))
            s = s.Replace("<a2>", FormatValue(value2, numberFormat))
            s = s.Replace("<s>", FormatValue(result, numberFormat))
            s = ProblemUtilities.InsertObjects(s, singularObject, pluralObject, numberFormat)
            s = s.Replace("<n1>", name1).Replace("<n2>", name2)
            s = s.Replace("<nm1>", nameMale1).Replace("<nm2>", nameMale2)
            s = s.Replace("<nf1>", nameFemale1).Replace("<nf2>", nameFemale2)
            Return StringUtilities.CapitalizeText(s)
        End Function

        ''' <summary>
        ''' Returns the one value whose tag the template leaves out. Example: the subtraction
        ''' template containing &lt;a1&gt; and &lt;s&gt; but no &lt;a2&gt; returns value2. A
        ''' template with all three tags, or with two or three missing, returns "?". The answer is
        ''' always numerals, whatever the problem's number format.
        ''' </summary>
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
            Dim missing As New List(Of Integer)
            If Not template.Contains("<a1>") Then missing.Add(value1)
            If Not template.Contains("<a2>") Then missing.Add(value2)
            If Not template.Contains("<s>") Then missing.Add(result)
            If missing.Count <> 1 Then Return "?"
            Return MyMath.Utilities.NumberToCurrentCultureFormat(missing(0))
        End Function

        ''' <summary>
        ''' Every template is created Active. An empty array yields an empty collection.
        ''' </summary>
        Public Shared Function MakeTemplates(ByVal texts As String()) As TCollection(Of WordProblemTemplate)
            Dim templates As New TCollection(Of WordProblemTemplate)
            For Each text As String In texts
                templates.Add(New WordProblemTemplate With {.Text = text, .Active = True})
            Next
            Return templates
        End Function
    End Class

    ''' <summary>Addition: &lt;a1&gt; + &lt;a2&gt; = &lt;s&gt;.</summary>
    Public NotInheritable Class ProblemsAdditionUtilities
        ''' <summary>
        ''' Delegates unchanged to ProblemTextUtilities. The operation only decides which numbers
        ''' the caller passes as value1, value2 and result.
        ''' </summary>
        Public Shared Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal numberFormat As NumberFormatType) As String
            Return ProblemTextUtilities.GetProblemText(value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject, numberFormat)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
            Return ProblemTextUtilities.GetSolution(template, value1, value2, result)
        End Function
        ''' <summary>
        ''' Three defaults omit &lt;s&gt;, so their answer is the result. The third includes
        ''' &lt;s&gt; and omits &lt;a2&gt;, so its answer is value2.
        ''' </summary>
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemTextUtilities.MakeTemplates({
                "<n1> has <a1> <op>. <n2> gives <n1> <a2> more <op>. How many <op> does <n1> have now?",
                "<nm1> picked <a1> <op> in the morning and <a2> <op> in the afternoon. How many <op> did he pick in all?",
                "<nf1> had <a1> <op>. After <nf2> gave her some more, she had <s> <op>. How many <op> did <nf2> give her?",
                "There are <a1> <op> in one box and <a2> <op> in another. How many <op> are there altogether?"})
        End Function
        ''' <summary>
        ''' The caller takes element 0 of the one-item collection. The template has no &lt;s&gt;, so
        ''' its solution is the result.
        ''' </summary>
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemTextUtilities.MakeTemplates({"<n1> has <a1> <op> and gets <a2> more. How many <op> does <n1> have now?"})(0)
        End Function
    End Class

    ''' <summary>Subtraction: &lt;a1&gt; - &lt;a2&gt; = &lt;s&gt;.</summary>
    Public NotInheritable Class ProblemsSubtractionUtilities
        ''' <summary>
        ''' Delegates to the shared text builder like the other operations.
        ''' </summary>
        Public Shared Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal numberFormat As NumberFormatType) As String
            Return ProblemTextUtilities.GetProblemText(value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject, numberFormat)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
            Return ProblemTextUtilities.GetSolution(template, value1, value2, result)
        End Function
        ''' <summary>
        ''' The third template omits &lt;a2&gt;, so its answer is the amount given away, value2. The
        ''' other three ask for the result.
        ''' </summary>
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemTextUtilities.MakeTemplates({
                "<n1> had <a1> <op>. <n1> gave <a2> <op> to <n2>. How many <op> does <n1> have left?",
                "<nm1> had <a1> <op>. He lost <a2> of them. How many <op> does he have now?",
                "<nf1> had <a1> <op>. After she gave some to <nf2>, she had <s> <op> left. How many <op> did she give away?",
                "There were <a1> <op> on the table. <a2> <op> were taken away. How many <op> are on the table now?"})
        End Function
        ''' <summary>
        ''' Used by GenerateNewData when no template is active. It has no &lt;s&gt;, so the answer
        ''' is value1 - value2.
        ''' </summary>
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemTextUtilities.MakeTemplates({"<n1> had <a1> <op> and gave away <a2>. How many <op> are left?"})(0)
        End Function
    End Class

    ''' <summary>Multiplication: &lt;a1&gt; × &lt;a2&gt; = &lt;s&gt;.</summary>
    Public NotInheritable Class ProblemsMultiplicationUtilities
        Public Shared Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal numberFormat As NumberFormatType) As String
            Return ProblemTextUtilities.GetProblemText(value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject, numberFormat)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
            Return ProblemTextUtilities.GetSolution(template, value1, value2, result)
        End Function
        ''' <summary>
        ''' Three defaults, all omitting &lt;s&gt;, so each answer is the product.
        ''' </summary>
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemTextUtilities.MakeTemplates({
                "<n1> has <a1> bags. Each bag holds <a2> <op>. How many <op> does <n1> have in all?",
                "<nm1> buys <a1> packs of <op>. There are <a2> <op> in each pack. How many <op> did he buy?",
                "<nf1> put <a2> <op> in each of <a1> rows. How many <op> did she use?"})
        End Function
        ''' <summary>
        ''' The template has no &lt;s&gt;, so its answer is the result.
        ''' </summary>
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemTextUtilities.MakeTemplates({"There are <a1> groups of <a2> <op>. How many <op> are there in all?"})(0)
        End Function
    End Class

    ''' <summary>Division: &lt;a2&gt; ÷ &lt;a1&gt; = &lt;s&gt; (the first value is the divisor).</summary>
    Public NotInheritable Class ProblemsDivisionUtilities
        ''' <summary>
        ''' The dividend is value2 and the divisor is value1, so templates put &lt;a2&gt; before
        ''' &lt;a1&gt;.
        ''' </summary>
        Public Shared Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal numberFormat As NumberFormatType) As String
            Return ProblemTextUtilities.GetProblemText(value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject, numberFormat)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
            Return ProblemTextUtilities.GetSolution(template, value1, value2, result)
        End Function
        ''' <summary>
        ''' The third template has &lt;a2&gt; and &lt;s&gt; but no &lt;a1&gt;, so its answer is
        ''' value1, the number of boxes. The others ask for the quotient.
        ''' </summary>
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemTextUtilities.MakeTemplates({
                "<n1> has <a2> <op> to share equally among <a1> friends. How many <op> does each friend get?",
                "<nm1> put <a2> <op> into <a1> equal groups. How many <op> are in each group?",
                "<nf1> has <a2> <op>. She puts <s> <op> in each box. How many boxes does she fill?",
                "A teacher shares <a2> <op> equally among <a1> students. How many <op> does each student get?"})
        End Function
        ''' <summary>
        ''' The template has no &lt;s&gt;, so its answer is the quotient.
        ''' </summary>
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemTextUtilities.MakeTemplates({"<n1> shares <a2> <op> equally among <a1> friends. How many <op> does each friend get?"})(0)
        End Function
    End Class
End Namespace
