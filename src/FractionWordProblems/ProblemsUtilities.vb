Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.WordProblems

Namespace FractionWordProblems
    ''' <summary>
    ''' Problem text and solution of the fraction word problems. Each operation names its first
    ''' value, second value and result with its own tags (e.g. &lt;dvs&gt;, &lt;dvd&gt; and &lt;q&gt; for
    ''' division); names and objects use the tags of the whole-number word problems. The solution is
    ''' the one value whose tag the template leaves out; "?" when none or more than one is left out.
    ''' </summary>
    Friend NotInheritable Class FractionTextUtilities
        ''' <summary>"3/4", "1 3/4" or "2".</summary>
        Public Shared Function FractionText(ByVal value As Fraction) As String
            ' With a zero numerator or denominator only the whole part is shown: numerator 0 with
            ' whole 2 gives "2", and with whole 0 gives "0". Otherwise 3/4 with whole 1 gives "1
            ' 3/4", and with whole 0 gives "3/4".
            If value Is Nothing Then Return String.Empty
            If value.Numerator = 0 OrElse value.Denominator = 0 Then Return CStr(value.CardinalNumber)
            Dim part As String = value.Numerator & "/" & value.Denominator
            If value.CardinalNumber <> 0 Then Return value.CardinalNumber & " " & part
            Return part
        End Function

        ''' <summary>
        ''' The tags array must hold three tags in this order: first value, second value, result.
        ''' Value tags are replaced first, then objects, then names, and the text is capitalized
        ''' last.
        ''' </summary>
        Public Shared Function GetProblemText(ByVal tags As String(), ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal template As String,
                                       ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String,
                                       ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String) As String
            Dim s As String = template
            ' The result tag is replaced too, so a template may show the result and ask for one of
            ' the operands. Replace swaps every occurrence of a tag.
            s = s.Replace(tags(0), FractionText(value1)).Replace(tags(1), FractionText(value2)).Replace(tags(2), FractionText(result))
            ' Objects are inserted with every number written as numerals.
            s = ProblemUtilities.InsertObjects(s, singularObject, pluralObject, NumberFormatType.AllNumbersAsNumerals)
            s = s.Replace("<n1>", name1).Replace("<n2>", name2)
            s = s.Replace("<nm1>", nameMale1).Replace("<nm2>", nameMale2)
            s = s.Replace("<nf1>", nameFemale1).Replace("<nf2>", nameFemale2)
            Return StringUtilities.CapitalizeText(s)
        End Function

        ''' <summary>
        ''' Example: a template with &lt;a1&gt; and &lt;a2&gt; but no &lt;s&gt; leaves only the
        ''' result missing, so the answer is the result's text. A template with all three tags, or
        ''' with two left out, gives "?". Tags are matched exactly, so a misspelled tag counts as
        ''' left out.
        ''' </summary>
        Public Shared Function GetSolution(ByVal tags As String(), ByVal template As String, ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction) As String
            Dim missing As New List(Of Fraction)
            If Not template.Contains(tags(0)) Then missing.Add(value1)
            If Not template.Contains(tags(1)) Then missing.Add(value2)
            If Not template.Contains(tags(2)) Then missing.Add(result)
            If missing.Count <> 1 Then Return "?"
            Return FractionText(missing(0))
        End Function

        Public Shared Function MakeTemplates(ByVal texts As String()) As TCollection(Of WordProblemTemplate)
            Return ProblemTextUtilities.MakeTemplates(texts)
        End Function
    End Class

    ''' <summary>Addition: &lt;a1&gt; + &lt;a2&gt; = &lt;s&gt;.</summary>
    Public NotInheritable Class ProblemsAdditionUtilities
        ''' <summary>
        ''' Index 0 is filled from value1, index 1 from value2 and index 2 from the result.
        ''' </summary>
        Private Shared ReadOnly Tags As String() = {"<a1>", "<a2>", "<s>"}
        Public Shared Function GetProblemText(ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetProblemText(Tags, value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetSolution(Tags, template, value1, value2, result)
        End Function
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            ' Each default uses both addend tags and leaves out <s>, so its solution is the sum.
            Return FractionTextUtilities.MakeTemplates({
                "<n1> ate <a1> of a pizza and <n2> ate <a2> of another pizza. How much pizza did they eat in all?",
                "<nm1> walked <a1> miles in the morning and <a2> miles in the afternoon. How far did he walk altogether?",
                "<nf1> used <a1> cups of flour for bread and <a2> cups for muffins. How many cups of flour did she use?"})
        End Function
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            ' The safety template names <n1> twice; both occurrences are filled with the same
            ' name.
            Return FractionTextUtilities.MakeTemplates({"<n1> has <a1> of a cake and gets <a2> of a cake more. How much cake does <n1> have now?"})(0)
        End Function
    End Class

    ''' <summary>Subtraction: &lt;min&gt; - &lt;sub&gt; = &lt;d&gt;.</summary>
    Public NotInheritable Class ProblemsSubtractionUtilities
        ''' <summary>
        ''' &lt;min&gt; is value1 and &lt;sub&gt; is value2, matching the Value1 - Value2 of the
        ''' subtraction value set.
        ''' </summary>
        Private Shared ReadOnly Tags As String() = {"<min>", "<sub>", "<d>"}
        Public Shared Function GetProblemText(ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetProblemText(Tags, value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetSolution(Tags, template, value1, value2, result)
        End Function
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            ' Every default leaves out <d>, so the solution is the difference.
            Return FractionTextUtilities.MakeTemplates({
                "<n1> had <min> of a pie and ate <sub> of a whole pie. How much of the pie is left?",
                "<nm1> had <min> yards of rope. He cut off <sub> yards. How much rope does he have left?",
                "<nf1> had <min> cups of milk. She used <sub> cups in a recipe. How much milk is left?"})
        End Function
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return FractionTextUtilities.MakeTemplates({"<n1> had <min> of a cake and gave <sub> of a cake away. How much cake is left?"})(0)
        End Function
    End Class

    ''' <summary>Multiplication: &lt;f1&gt; × &lt;f2&gt; = &lt;p&gt;.</summary>
    Public NotInheritable Class ProblemsMultiplicationUtilities
        ''' <summary>
        ''' &lt;f1&gt; is value1 and &lt;f2&gt; is value2; the defaults leave out &lt;p&gt;, so the
        ''' solution is the product.
        ''' </summary>
        Private Shared ReadOnly Tags As String() = {"<f1>", "<f2>", "<p>"}
        Public Shared Function GetProblemText(ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetProblemText(Tags, value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetSolution(Tags, template, value1, value2, result)
        End Function
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return FractionTextUtilities.MakeTemplates({
                "<n1> has <f1> of a bag of <op>. <n1> gives away <f2> of what is in the bag. What part of the whole bag is given away?",
                "<nm1> runs <f1> miles each day. How many miles does he run in <f2> days?",
                "A recipe needs <f1> cups of sugar. <nf1> makes <f2> of the recipe. How many cups of sugar does she use?"})
        End Function
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            ' Like the other safety templates, this leaves out the result tag, so GetSolution
            ' returns the computed result.
            Return FractionTextUtilities.MakeTemplates({"What is <f1> of <f2>?"})(0)
        End Function
    End Class

    ''' <summary>Division: &lt;dvd&gt; ÷ &lt;dvs&gt; = &lt;q&gt; (the first value is the divisor).</summary>
    Public NotInheritable Class ProblemsDivisionUtilities
        ''' <summary>
        ''' The first tag is the divisor, so value1 fills &lt;dvs&gt;. Example: &lt;dvd&gt; 3 and
        ''' &lt;dvs&gt; 1/2 give Value2 / Value1 = 6.
        ''' </summary>
        Private Shared ReadOnly Tags As String() = {"<dvs>", "<dvd>", "<q>"}
        Public Shared Function GetProblemText(ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetProblemText(Tags, value1, value2, result, template, name1, name2, nameMale1, nameMale2, nameFemale1, nameFemale2, singularObject, pluralObject)
        End Function
        Public Shared Function GetSolution(ByVal template As String, ByVal value1 As Fraction, ByVal value2 As Fraction, ByVal result As Fraction, ByVal forWorksheet As Boolean) As String
            Return FractionTextUtilities.GetSolution(Tags, template, value1, value2, result)
        End Function
        Public Shared Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            ' Every default leaves out <q>, so the solution is the quotient.
            Return FractionTextUtilities.MakeTemplates({
                "<n1> has <dvd> pounds of <op>. <n1> puts them into bags that each hold <dvs> of a pound. How many bags does <n1> fill?",
                "<nm1> has <dvd> yards of ribbon. He cuts it into pieces <dvs> of a yard long. How many pieces does he get?",
                "<nf1> has <dvd> cups of juice. Each glass holds <dvs> of a cup. How many glasses can she fill?"})
        End Function
        Public Shared Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return FractionTextUtilities.MakeTemplates({"How many <dvs> are there in <dvd>?"})(0)
        End Function
    End Class

    ''' <summary>
    ''' One fraction word problem of subtraction, multiplication or division: the values, names and
    ''' object it is built from, and the problem text and solution kept in the worksheet.
    ''' </summary>
    Public MustInherit Class FractionProblemValueSet
        Implements ICloneable

        ''' <summary>
        ''' Value1 and Value2 are set during generation and Result by CalculateSolution. WriteXml
        ''' and ReadXml keep only ProblemText and Solution.
        ''' </summary>
        Public Property Value1 As Fraction
        Public Property Value2 As Fraction
        Public Property Result As Fraction
        Public Property ProblemText As String = String.Empty
        Public Property ProblemTemplate As String = String.Empty
        Public Property Solution As String = String.Empty
        Public Property SingularObject As String = String.Empty
        Public Property PluralObject As String = String.Empty
        Public Property Name1 As String = String.Empty
        Public Property Name2 As String = String.Empty
        Public Property NameMale1 As String = String.Empty
        Public Property NameMale2 As String = String.Empty
        Public Property NameFemale1 As String = String.Empty
        Public Property NameFemale2 As String = String.Empty

        ''' <summary>
        ''' Returns a new fraction from Value1 and Value2. CalculateSolution then changes its form.
        ''' </summary>
        Protected MustOverride Function Calculate() As Fraction
        ''' <summary>
        ''' Must run after CalculateSolution. If Result is still Nothing, FractionText turns it into
        ''' an empty string.
        ''' </summary>
        Public MustOverride Sub CreateQuestion()

        ''' <summary>The result in lowest terms when asked, as a mixed number or an improper fraction.</summary>
        Public Sub CalculateSolution(ByVal answerInLowestTerms As Boolean, ByVal answerAsMixedNumber As Boolean)
            ' Example: 6/4 in lowest terms becomes 3/2, then 1 1/2 when mixed numbers are asked
            ' for, or stays 3/2 when they are not. Whole results, and results whose numerator
            ' equals their denominator, always go through ToMixedNumber.
            Dim newResult As Fraction = Calculate()
            If answerInLowestTerms Then newResult.ToLowestTerms()
            If answerAsMixedNumber OrElse newResult.Denominator = 1 OrElse newResult.Numerator = newResult.Denominator Then
                newResult.ToMixedNumber()
            Else
                newResult.ToImproperFraction()
            End If
            Result = newResult
        End Sub

        ''' <summary>
        ''' Writes a "valueSet" element with no namespace, carrying two attributes. With no writer,
        ''' nothing is written and Nothing is returned.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("problemText", ProblemText)
                writer.WriteAttributeString("solution", Solution)
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>Reads the problem text and solution of the element the iterator is on.</summary>
        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
            ' A missing attribute reads as an empty string.
            If myIterator Is Nothing Then Return
            ProblemText = myIterator.Current.GetAttribute("problemText", String.Empty)
            Solution = myIterator.Current.GetAttribute("solution", String.Empty)
        End Sub

        ''' <summary>
        ''' A shallow copy: every property of the copy refers to the same objects as the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    Public Class ProblemsSubtractionValueSet
        Inherits FractionProblemValueSet
        Protected Overrides Function Calculate() As Fraction
            Return Value1 - Value2
        End Function
        Public Overrides Sub CreateQuestion()
            ' Both the solution and the text read Result, so CalculateSolution must have run
            ' first.
            Solution = ProblemsSubtractionUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result, True)
            ProblemText = ProblemsSubtractionUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, True)
        End Sub
    End Class

    Public Class ProblemsMultiplicationValueSet
        Inherits FractionProblemValueSet
        Protected Overrides Function Calculate() As Fraction
            Return Value1 * Value2
        End Function
        Public Overrides Sub CreateQuestion()
            Solution = ProblemsMultiplicationUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result, True)
            ProblemText = ProblemsMultiplicationUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, True)
        End Sub
    End Class

    ''' <summary>Value1 is the divisor and Value2 the dividend.</summary>
    Public Class ProblemsDivisionValueSet
        Inherits FractionProblemValueSet
        Protected Overrides Function Calculate() As Fraction
            ' Value2 is divided by Value1, matching the divisor-first tag order of the division
            ' utilities.
            Return Value2 / Value1
        End Function
        Public Overrides Sub CreateQuestion()
            Solution = ProblemsDivisionUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result, True)
            ProblemText = ProblemsDivisionUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, True)
        End Sub
    End Class
End Namespace
