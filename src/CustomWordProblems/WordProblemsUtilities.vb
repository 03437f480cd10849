Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml.XPath
Imports System.Text.RegularExpressions

Namespace CustomWordProblems
''' <summary>
''' Helpers for word problem templates: loading, defaults, tag parsing, random values and
''' number-to-words text.
''' </summary>
Module WordProblemsUtilities


    ''' <summary>
    ''' For loading the templates from an XML file
    ''' </summary>
    ''' <param name="navigator">XpathNavigator, must be at the name
    ''' space for templates that have been saved to file.</param>
    ''' <returns>TCollection(Of WordProblemTemplate)</returns>
    Public Function LoadTemplates(ByVal navigator As XPathNavigator) As TCollection(Of WordProblemTemplate)
        Dim returnCollection As New TCollection(Of WordProblemTemplate)
        Dim template As WordProblemTemplate
        ' Only the first "Templates" element in this namespace under the navigator is used. Each
        ' of its child elements becomes one template.
        Dim iter As XPathNodeIterator = navigator.SelectDescendants("Templates", "http://templates.example", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        If iter.Count > 0 Then
            Do While iter.MoveNext()
                template = New WordProblemTemplate
                ' Attributes are read by position, not by name. The first is parsed as Active,
                ' which keeps its default when it does not parse, and the second becomes Text.
                iter.Current.MoveToFirstAttribute()
                Dim active As Boolean
                If Boolean.TryParse(iter.Current.Value, active) = True Then
                    template.Active = active
                End If
                iter.Current.MoveToNextAttribute()
                template.Text = iter.Current.Value
                returnCollection.Add(template)
                ' This puts the navigator back from the attribute onto the template element before
                ' the iterator advances.
                iter.Current.MoveToParent()
            Loop
        End If

        Return returnCollection
    End Function

    ''' <summary>
    ''' returns a default template collection that can be used by the
    ''' exercise builder if there is no stored templates information available
    ''' </summary>
    ''' <returns></returns>
    Public Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
        Dim returnCollection As New TCollection(Of WordProblemTemplate)
        Dim template As WordProblemTemplate
        template = New WordProblemTemplate
        template.QuestionTemplate = "<nm1> can cycle <num1(3:15)> miles per hour. How far can <nm1> cycle in <num2(2:20)> hours?"
        template.Formula = "<num1>*<num2>"
        template.AnswerTemplate = "<nm1> can cycle <ans(0:0)> miles."
        template.Active = True
        returnCollection.Add(template)

        template = New WordProblemTemplate
        template.QuestionTemplate = "<num1(2:9)> <obj> were in the basket. More <obj> were added to the basket. Now there are <num2(10:20)> <obj>. How many <obj> were added to the basket?"
        template.Formula = "<num2>-<num1>"
        template.AnswerTemplate = "<ans(0:0)> <obj> were added to the basket."
        template.Active = True
        returnCollection.Add(template)

        template = New WordProblemTemplate
        template.QuestionTemplate = "A store sells barrettes for $<num1(.25:.95)> each and combs for $<num2(1.10:3.00)>. Shelby buys <num3(2:5)> barrettes and <num4(2:5)> combs. Kendra buys <num5(2:5)> barrettes and <num6(2:5)> combs. How much did the two girls spend in total?"
        template.Formula = "(<num3>*<num1>)+(<num4>*<num2>)+(<num5>*<num1>)+(<num6>*<num2>)"
        template.AnswerTemplate = "They spent $<ans(2:2)> in total."
        template.Active = True
        returnCollection.Add(template)

        template = New WordProblemTemplate
        template.QuestionTemplate = "If <nm1> wanted to pour a rectangular concrete area that is <num1(50-75)> feet by <num2(50-75)> feet by <num3(4-8)> inches deep to surround a circular pool that is <num4(8-12)> yds in diameter, how many cubic yards of concrete will <nm1> need?"
        template.Formula = "(((<num1>*<num2>)-((p*(<num4>/<2>)^<2>)*<9>))*<num3>/<12>)/<27>"
        template.AnswerTemplate = "<nm1> will need <ans(0:1)> cubic yards of concrete."
        template.Active = True
        returnCollection.Add(template)

        template = New WordProblemTemplate
        template.QuestionTemplate = "<nm1> bought <num1(10:20)> candies. On the way home <nm1> ate <num2(2:4)> of his candies and gave <num3(2:5)> to a friend. How many candies does <nm1> have left?"
        template.Formula = "<num1>-<num2>-<num3>"
        template.AnswerTemplate = "<nm1> has <ans(0:0)> candies left."
        template.Active = True
        returnCollection.Add(template)

        template = New WordProblemTemplate
        template.QuestionTemplate = "<nm1> had <num1(2:9)> red <obj> and <num2(2:9)> blue <obj> and <num3(2:9)> green <obj> and <num4(2:9)> black <obj>. How many <obj> did <nm1> have altogether?"
        template.Formula = "<num1>+<num2>+<num3>+<num4>"
        template.AnswerTemplate = "<nm1> has <ans(0:0)> <obj> altogether."
        template.Active = True
        returnCollection.Add(template)

        template = New WordProblemTemplate
        template.QuestionTemplate = "<num1(1:5)> red <obj> and <num2(6:10)> green <obj> are in the basket. How many <obj> are in the basket?"
        template.Formula = "<num1>+<num2>"
        template.AnswerTemplate = "There are <ans(0:0)> <obj> in the basket."
        template.Active = True
        returnCollection.Add(template)

        template = New WordProblemTemplate
        template.QuestionTemplate = "What three digit number is same as <num1(1:5)> hundreds, <num2(1:9)> tens, and <num3(1:9)> ones?"
        template.Formula = "(<num1> * <100>) + (<num2> * <10>) + <num3>"
        template.AnswerTemplate = "<ans>"
        template.Active = True
        returnCollection.Add(template)

        Return DirectCast(returnCollection.Clone, TCollection(Of WordProblemTemplate))
    End Function

    Public Function GetSafetyProblemTemplate() As WordProblemTemplate
        Dim template As New WordProblemTemplate
        template.QuestionTemplate = "<num1(2:9)><obj> were in the basket. More <obj> were added to the basket. Now there are <num2(10:20)><obj>. How many <obj> were added to the basket?"
        template.Formula = "<num2>-<num1>"
        template.AnswerTemplate = "<ans(0:0)><obj> were added to the basket."
        template.Active = True
        Return DirectCast(template.Clone, WordProblemTemplate)
    End Function

    ''' <summary>
    ''' takes a template string and fills in the various parts of it
    ''' </summary>
    ''' <param name="value1">value of the first number</param>
    ''' <param name="value2">value of the second number</param>
    ''' <param name="result">value of the result</param>
    '''<param name="template">the problem text template with brackets for substitution variables</param>
    '''<param name="name1">the value of a name to be inserted into the problem text</param>
    ''' <param name="name2">the value of another name to be inserted into the problem text</param>
    ''' <param name="singularObject">the singular word used to fill out the phrase in the template containing &lt;obj&gt;</param>
    ''' <param name="pluralobject">the plural form of the object used in a &lt;objs&gt; phrase</param>
    ''' <param name="numberFormat">indicates which numbers should converted to words</param>
    ''' <returns></returns>
    Public Function GetProblemText(value1 As Integer, _
                                    value2 As Integer, _
                                   result As Integer, _
                                   template As String, _
                                   name1 As String, _
                                   name2 As String, _
                                   singularObject As String, _
                                   pluralobject As String, _
                                   numberFormat As NumberFormatType) As String
        Dim num1Value As String = String.Empty
        Dim num2Value As String = String.Empty
        Dim resultValue As String = String.Empty
        Select Case numberFormat
            Case NumberFormatType.AllNumbersAsNumerals
                num1Value = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                num2Value = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                resultValue = MyMath.Utilities.NumberToCurrentCultureFormat(result)

            ' Thresholds by mode: this mode turns values below 10 into words, and the next two
            ' turn values up to 20 into words. For example, 7 becomes a word in every mode but
            ' numerals. 15 becomes a word only in the last two modes, and 35 only in
            ' AllNumbersAsWords.
            Case NumberFormatType.NumbersLessThanTenAsWords
                If value1 < 10 Then num1Value = ProblemUtilities.SmallNumToWord(value1).Trim
                If value1 >= 10 Then num1Value = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                If value2 < 10 Then num2Value = ProblemUtilities.SmallNumToWord(value2).Trim
                If value2 >= 10 Then num2Value = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                If result < 10 Then resultValue = ProblemUtilities.SmallNumToWord(result).Trim
                If result >= 10 Then resultValue = MyMath.Utilities.NumberToCurrentCultureFormat(result)

            Case NumberFormatType.NumbersToTwentyAsWords
                If value1 < 21 Then num1Value = ProblemUtilities.SmallNumToWord(value1).Trim
                If value1 >= 21 Then num1Value = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                If value2 < 21 Then num2Value = ProblemUtilities.SmallNumToWord(value2).Trim
                If value2 >= 21 Then num2Value = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                If result < 21 Then resultValue = ProblemUtilities.SmallNumToWord(result).Trim
                If result >= 21 Then resultValue = MyMath.Utilities.NumberToCurrentCultureFormat(result)

            Case NumberFormatType.AllNumbersAsWords
                If value1 < 21 Then num1Value = ProblemUtilities.SmallNumToWord(value1).Trim
                If value1 >= 21 Then num1Value = ProblemUtilities.NumberToWords(value1).Trim
                If value2 < 21 Then num2Value = ProblemUtilities.SmallNumToWord(value2).Trim
                If value2 >= 21 Then num2Value = ProblemUtilities.NumberToWords(value2).Trim
                If result < 21 Then resultValue = ProblemUtilities.SmallNumToWord(result).Trim
                If result >= 21 Then resultValue = ProblemUtilities.NumberToWords(result).Trim

        End Select

        ' Numbers are replaced first, then object words through InsertObjects, which also gets
        ' numberFormat, then names. Capitalizing comes last so it sees the finished text.
        Dim s As String = String.Empty
        s = template
        s = Regex.Replace(s, "<a1>", num1Value)
        s = Regex.Replace(s, "<a2>", num2Value)
        s = Regex.Replace(s, "<s>", resultValue)
        s = ProblemUtilities.InsertObjects(s, singularObject, pluralobject, numberFormat)
        s = Regex.Replace(s, "<nm1>", name1)
        s = Regex.Replace(s, "<nm2>", name2)
        s = StringUtilities.CapitalizeText(s)
        Return s
    End Function

    ''' <summary>
    ''' Retrieves the numeric value from a substitution variable (aka "tag")
    ''' </summary>
    ''' <param name="tag">String, some text that contains a
    ''' substitution variable.</param>
    ''' <returns>decimal, the numeric value </returns>
    Public Function GetNumericValue(ByVal tag As String) As Decimal
        ' A tag of fewer than 3 characters has no inner text, so it counts as 1. Inner text that
        ' does not parse also gives 1. For example, "<12>" gives 12 and "<x>" gives 1.
        If tag.Length < 3 Then Return 1

        Dim tagValueText As String = String.Empty

        ' This drops the first and last characters, which are the angle brackets.
        tagValueText = tag.Substring(1, tag.Length - 2)
        Dim tagValue As Decimal
        If Decimal.TryParse(tagValueText, tagValue) = False Then
            tagValue = 1
        End If

        Return tagValue
    End Function

    ''' <summary>
    ''' Takes a substitution variable (tag) such as &lt;num2(4:20)&gt; and
    ''' extracts from it either the high or low values, depending on
    ''' which index is provided.
    ''' </summary>
    ''' <param name="tag">String, the substitution variable text</param>
    ''' <param name="valueIndex">Integer, should be 0 for low value or 1 for high value.
    ''' </param>
    ''' <returns>decimal, the low or high value</returns>
    Public Function GetValueFromTag(ByVal tag As String, ByVal valueIndex As Integer) As Decimal
        Dim valuesText As String = String.Empty
        Dim valuesArray() As String
        Dim tagValue As Decimal

        ' For example, "<num2(4:20)>" gives 4 for index 0 and 20 for index 1. A tag with no
        ' parentheses, empty parentheses, or no separator gives 0. A part that fails to parse also
        ' gives 0, because TryParse sets the result to 0 on failure.
        Dim openIndex As Integer = tag.IndexOf("(")

        If openIndex = -1 Then Return 0

        openIndex += 1
        Dim closing As Integer = tag.IndexOf(")")

        If closing = -1 Then Return 0

        Dim length As Integer = closing - openIndex

        If length < 1 Then Return 0

        valuesText = tag.Substring(openIndex, length)

        ' The colon is checked first, so a range like (-5:5) still splits on the colon and keeps
        ' its minus sign.
        If valuesText.Contains(":") Then
            valuesArray = valuesText.Split(":"c)
            Decimal.TryParse(valuesArray(valueIndex), tagValue)
        ElseIf valuesText.Contains("-") Then
            valuesArray = valuesText.Split("-"c)
            Decimal.TryParse(valuesArray(valueIndex), tagValue)
        Else
            tagValue = 0
        End If

        Return tagValue

    End Function

    ''' <summary>
    ''' Retrieves the largest number of decimal places for the two
    ''' provided values.
    ''' </summary>
    ''' <param name="lowValue">decimal, value of the low end of a range </param>
    ''' <param name="highValue">decimal, value of the high end of a range</param>
    ''' <returns>integer, the largest number of decimal places.</returns>
    Public Function GetGreatestNumberOfDecimalPlaces(ByVal lowValue As Decimal, ByVal highValue As Decimal) As Integer

        ' Decimal keeps the scale it was parsed with, so 3.00 turns into "3.00" and counts as 2
        ' places. For example, (1.10:3.00) gives 2.
        Dim lowString As String = CType(lowValue, String)
        Dim highString As String = CType(highValue, String)

        Dim lowPlaces As Integer = MyMath.Utilities.GetNumberOfDecimalPlaces(lowString)
        Dim highPlaces As Integer = MyMath.Utilities.GetNumberOfDecimalPlaces(highString)

        If lowPlaces > highPlaces Then
            Return lowPlaces
        Else
            Return highPlaces
        End If
    End Function

    ''' <summary>
    ''' Retrieves a random decimal value between low and high values using the number
    ''' of decimal places required by the most restrictive value.
    ''' </summary>
    ''' <param name="lowValue">Decimal, value from which to select a random value</param>
    ''' <param name="highValue">Decimal, value at the high end of the range from which
    ''' to select a random value.</param>
    ''' <returns>Decimal, the randomly selected value</returns>
    ''' <remarks>Decimal values closer to .00005 will not provide
    ''' enough satisfactory precision, and values with more than 3
    ''' decimal places will not be supported in this method.
    ''' </remarks>
    Public Function GetRandomDecimal(ByVal lowValue As Decimal, ByVal highValue As Decimal, _
                                     ByVal decimalPlaces As Integer) As Decimal

        ' Values are scaled to whole numbers, one is picked uniformly, and it is scaled back. For
        ' example, 0.25 to 0.95 with 2 places becomes 25 to 95, and a pick of 63 returns 0.63.
        ' Each bound times 10^decimalPlaces must fit in Integer, or the conversion throws
        ' OverflowException.
        Dim integerFactor As Integer = CType(10 ^ decimalPlaces, Integer)

        ' The conversion to Integer rounds, so bounds with more places than decimalPlaces snap to
        ' the nearest step.
        Dim lowInteger As Integer = CType(lowValue * integerFactor, Integer)
        Dim highInteger As Integer = CType(highValue * integerFactor, Integer)
        ' A reversed range collapses to the low value instead of making Next throw.
        If highInteger < lowInteger Then highInteger = lowInteger

        ' The upper bound of Next is exclusive, so the + 1 makes highInteger a possible result.
        Dim randomInt As Integer = My.Forms.FormWorkspace.MyRandom.Next(lowInteger, highInteger + 1)
        Dim decimalConversionValue As Decimal = CType(0.1 ^ decimalPlaces, Decimal)
        Dim returnValue As Decimal = CType(randomInt, Decimal) * decimalConversionValue

        Return returnValue

    End Function

    ''' <summary>
    ''' Prepares the template text for saving
    ''' </summary>
    ''' <param name="templateText">String, template text to prepare</param>
    ''' <returns>String</returns>
    ''' <remarks>The capitalization of &lt;Obj&gt; and &lt;objs&gt; is maintained when the
    ''' text is saved.
    ''' </remarks>
    Public Function CleanTemplateText(ByVal templateText As String) As String
        Dim t As String = templateText
        Return t
    End Function

    ''' <summary>
    ''' Preps a formula for saving. This includes stripping spaces, tabs,
    ''' and any extraneous carriage returns or line feeds.
    ''' </summary>
    ''' <param name="formula">String, the formula to prep</param>
    ''' <returns>String</returns>
    Public Function CleanFormula(ByVal formula As String) As String
        ' Removing whitespace saves the formula as one compact string. For example, "(<num1> *
        ' <100>)" becomes "(<num1>*<100>)".
        Dim s As String = formula
        s = StringUtilities.StripSpaces(s)
        s = StringUtilities.StripTabs(s)
        s = StringUtilities.StripLineReturnsFeeds(s)
        Return s
    End Function

    Public Function UpdatePronounGender(ByVal problemText As String, ByVal gender As String) As String
        Dim s As String = problemText
        Dim regexRules As New System.Text.RegularExpressions.RegexOptions
        regexRules = RegexOptions.IgnoreCase
        ' The match on "male" is exact and case-sensitive. Any other gender value, including
        ' Nothing, takes the female branch.
        If gender = "male" Then
            s = Regex.Replace(s, "\bher's\b", "his", regexRules)
            s = Regex.Replace(s, "\bher\b", "him", regexRules)
            s = Regex.Replace(s, "\bshe\b", "he", regexRules)
        Else
            s = Regex.Replace(s, "\bhim\b", "her", regexRules)
            s = Regex.Replace(s, "\bhe\b", "she", regexRules)
            s = Regex.Replace(s, "\bhis\b", "her's", regexRules)
        End If
        Return s
    End Function

    ''' <summary>
    ''' A value with decimal places comes back as its plain string whatever numberFormat is. Whole
    ''' values follow the same thresholds as GetProblemText and must fit in Integer.
    ''' </summary>
    Public Function NumberValueToWords(ByVal value As Decimal, numberFormat As NumberFormatType) As String
        Dim s As String = String.Empty

        If MyMath.Utilities.GetNumberOfDecimalPlaces(value) <> 0 Then

            s = CType(value, String)
            Return s

        End If

        Dim v As Integer = CType(value, Integer)

        Select Case numberFormat

            Case NumberFormatType.AllNumbersAsNumerals
                s = MyMath.Utilities.NumberToCurrentCultureFormat(v)

            Case NumberFormatType.NumbersLessThanTenAsWords
                If v < 10 Then
                    s = ProblemUtilities.SmallNumToWord(v).Trim
                Else
                    s = MyMath.Utilities.NumberToCurrentCultureFormat(v)
                End If

            Case NumberFormatType.NumbersToTwentyAsWords
                If v < 21 Then
                    s = ProblemUtilities.SmallNumToWord(v).Trim
                Else
                    s = MyMath.Utilities.NumberToCurrentCultureFormat(v)
                End If
            Case NumberFormatType.AllNumbersAsWords
                If v < 21 Then
                    s = ProblemUtilities.SmallNumToWord(v).Trim
                Else
                    s = ProblemUtilities.NumberToWords(v).Trim
                End If

        End Select

        Return s

    End Function

    ''' <summary>
    ''' This overload returns decimal text unchanged, along with text that does not parse as Long,
    ''' such as "abc". Whole values follow the same thresholds as the Decimal overload.
    ''' </summary>
    Public Function NumberValueToWords(ByVal value As String, numberFormat As NumberFormatType) As String

        Dim d As String = String.Empty
        If MyMath.Utilities.GetNumberOfDecimalPlaces(value) <> 0 Then

            Return value

        End If

        Dim v As Long

        If Long.TryParse(value, v) = False Then
            Return value
        End If

        Select Case numberFormat

            Case NumberFormatType.AllNumbersAsNumerals
                d = MyMath.Utilities.NumberToCurrentCultureFormat(CDec(v))

            Case NumberFormatType.NumbersLessThanTenAsWords
                If v < 10 Then
                    d = ProblemUtilities.SmallNumToWord(CInt(v)).Trim
                Else
                    d = MyMath.Utilities.NumberToCurrentCultureFormat(CDec(v))
                End If

            Case NumberFormatType.NumbersToTwentyAsWords
                If v < 21 Then
                    d = ProblemUtilities.SmallNumToWord(CInt(v)).Trim
                Else
                    d = MyMath.Utilities.NumberToCurrentCultureFormat(CDec(v))
                End If
            Case NumberFormatType.AllNumbersAsWords
                If v < 21 Then
                    d = ProblemUtilities.SmallNumToWord(CInt(v)).Trim
                Else
                    d = ProblemUtilities.NumberToWords(v).Trim
                End If

        End Select

        Return d

    End Function


End Module
End Namespace
