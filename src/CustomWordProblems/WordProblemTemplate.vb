' Turns a custom word-problem template into question text, answer text and a computed solution.
' The three Parse methods scan QuestionTemplate, Formula and AnswerTemplate one character at a
' time into tag collections, and GetTagType classifies each tag. GetExpressionForSolution joins
' FormulaTags into an arithmetic string, using the values held in TemplateTags at that moment. The
' Compute Results methods evaluate that string with a single MathParser owned by the instance.
' ProcessQuestion and ProcessAnswer put tag values back into the templates. ParseTemplateTags must
' run before GetExpressionForSolution and ProcessQuestion, and ParseAnswerTags before
' CalculateSolutionAsString so that the answer tag's decimal limits are in place.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.WordProblems

Namespace CustomWordProblems

    ''' <summary>
    ''' This class has the same name as the base class it inherits, so inside this namespace the
    ''' unqualified name, as in the CType in Clone, means this derived class.
    ''' </summary>
    Public Class WordProblemTemplate
        Inherits WordProblems.WordProblemTemplate
        Implements IWriteRead


        ''' <summary>
        ''' These are the lowest and highest number of decimals for the formatted solution.
        ''' ParseAnswerTags overwrites both from an Answer tag; otherwise they stay at 0 and 2.
        ''' </summary>
        Private m_solutionDecimalsMin As Integer
        Private m_solutionDecimalsMax As Integer = 2

        '' Parser Object
        Private m_myParser As New Bestcode.MathParser.MathParser

#Region "Properties"

        '' Question Items            ******************************************************
        Private _parseComponents As New TCollection(Of WordProblemsParseComponent)
        Public ReadOnly Property ParseComponents() As TCollection(Of WordProblemsParseComponent)
            Get
                Return _parseComponents
            End Get
        End Property

        Private _templateTags As New TCollection(Of WordProblemsTemplateTag)
        ''' <summary>
        ''' ParseTemplateTags fills this collection from QuestionTemplate, appending without
        ''' clearing it first. GetExpressionForSolution, ProcessQuestion and ProcessAnswer read each
        ''' entry's Value, or its ValueFormatted. The setter replaces the whole collection.
        ''' </summary>
        Public Property TemplateTags() As TCollection(Of WordProblemsTemplateTag)
            Get
                Return _templateTags
            End Get
            Set(ByVal value As TCollection(Of WordProblemsTemplateTag))
                _templateTags = value
            End Set
        End Property

        Private _formulaTags As New TCollection(Of WordProblemsTemplateTag)
        ''' <summary>
        ''' ParseFormulaTags rebuilds this collection on every call. The entries keep the token
        ''' order of Formula, which is the order GetExpressionForSolution joins them in.
        ''' </summary>
        Public Property FormulaTags() As TCollection(Of WordProblemsTemplateTag)
            Get
                Return _formulaTags
            End Get
            Set(ByVal value As TCollection(Of WordProblemsTemplateTag))
                _formulaTags = value
            End Set
        End Property

        Private _answerTags As New TCollection(Of WordProblemsTemplateTag)
        ''' <summary>
        ''' ParseAnswerTags appends to this collection without clearing it, so a second call adds
        ''' the same tags again.
        ''' </summary>
        Public Property AnswerTags() As TCollection(Of WordProblemsTemplateTag)
            Get
                Return _answerTags
            End Get
            Set(ByVal value As TCollection(Of WordProblemsTemplateTag))
                _answerTags = value
            End Set
        End Property

        Private _questionTemplate As String = String.Empty
        ''' <summary>
        ''' This is the source text with tags in angle brackets, e.g. "&lt;num1&gt; &lt;obj1&gt;".
        ''' ParseTemplateTags keeps only the tags, while ProcessQuestion rewrites the full text.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property QuestionTemplate() As String
            Get
                Return _questionTemplate
            End Get
            Set(ByVal value As String)
                _questionTemplate = value
            End Set
        End Property

        Private _templateRtf As String = String.Empty
        Public Property TemplateRtf() As String
            Get
                Return _templateRtf
            End Get
            Set(ByVal value As String)
                _templateRtf = value
            End Set
        End Property

        Private _questionText As String = String.Empty
        Public Property QuestionText() As String
            Get
                Return _questionText
            End Get
            Set(ByVal value As String)
                _questionText = value
            End Set
        End Property

        Private _active As Boolean
        <ComponentModel.Browsable(True)>
        Public Property Active() As Boolean
            Get
                Return _active
            End Get
            Set(ByVal value As Boolean)
                _active = value
            End Set
        End Property

        '' Answer Items           ******************************************************

        Private _formula As String = String.Empty
        ''' <summary>
        ''' The expression is written with tags and literal characters, e.g.
        ''' "&lt;num1&gt;+&lt;num2&gt;". Each character outside angle brackets becomes its own
        ''' FormulaTags entry.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property Formula() As String
            Get
                Return _formula
            End Get
            Set(ByVal value As String)
                _formula = value
            End Set
        End Property

        Private _answerTemplate As String = String.Empty
        ''' <summary>
        ''' In ProcessAnswer, any tag here that matches no TemplateTags entry is replaced by the
        ''' formatted solution.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property AnswerTemplate() As String
            Get
                Return _answerTemplate
            End Get
            Set(ByVal value As String)
                _answerTemplate = value
            End Set
        End Property

        Private _answerText As String = String.Empty
        Public Property AnswerText() As String
            Get
                Return _answerText
            End Get
            Set(ByVal value As String)
                _answerText = value
            End Set
        End Property

        Private _solution As String = String.Empty
        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal value As String)
                _solution = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Classifies a tag by its lowercased prefix, testing longer prefixes first so that
        ''' "&lt;num" and "&lt;nm" win over "&lt;n", and "&lt;n" wins over a bare "&lt;". Each
        ''' length test is strict, so a prefix counts only when at least one more character follows
        ''' it. For example, "&lt;num1&gt;" (6 chars) fails the "&lt;obj1"/"&lt;obj2" test and then
        ''' matches "&lt;num" as Number, while "&lt;7&gt;" falls through to NumericValue. Single
        ''' characters map to operators, "p" or "P" to Pi, and brackets to their types. Any other
        ''' input, including digits and spaces, gives None.
        ''' </summary>
        Private Function GetTagType(ByVal tag As String) As TagTypeEnumeration

            If tag.Length > 5 Then
                Select Case tag.Substring(0, 5).ToLowerInvariant
                    Case "<obj1"
                        Return TagTypeEnumeration.ProblemObject1
                    Case "<obj2"
                        Return TagTypeEnumeration.ProblemObject2
                End Select
            End If
            If tag.Length > 4 Then
                Select Case tag.Substring(0, 4).ToLowerInvariant
                    Case "<obj"
                        Return TagTypeEnumeration.ProblemObject1
                    Case "<num"
                        Return TagTypeEnumeration.Number
                    Case "<ans"
                        Return TagTypeEnumeration.Answer
                End Select
            End If
            If tag.Length > 3 Then
                Select Case tag.Substring(0, 3).ToLowerInvariant
                    Case "<nm"
                        Return TagTypeEnumeration.NameMale
                    Case "<nf"
                        Return TagTypeEnumeration.NameFemale
                End Select
            End If
            If tag.Length > 2 Then
                Select Case tag.Substring(0, 2).ToLowerInvariant
                    Case "<n"
                        Return TagTypeEnumeration.Name
                End Select
            End If
            If tag.Length > 1 Then
                Select Case tag.Substring(0, 1).ToLowerInvariant
                    Case "<"
                        Return TagTypeEnumeration.NumericValue
                End Select
            End If
            If tag.Length = 1 Then
                Select Case tag.Substring(0, 1).ToLowerInvariant
                    Case "+", "*", "/", "-"
                        Return TagTypeEnumeration.Symbol
                    Case "p"
                        Return TagTypeEnumeration.Pi
                    Case "^"
                        Return TagTypeEnumeration.Exponent
                    Case "("
                        Return TagTypeEnumeration.LeftParenthesis
                    Case ")"
                        Return TagTypeEnumeration.RightParenthesis
                    Case "["
                        Return TagTypeEnumeration.LeftBracket
                    Case "]"
                        Return TagTypeEnumeration.RightBracket
                End Select
            End If
            Return TagTypeEnumeration.None

        End Function

        ''' <summary>
        ''' Copies each "&lt;...&gt;" in QuestionTemplate into TemplateTags. Text outside the
        ''' brackets is ignored, and a "&lt;" inside an open tag starts the tag again.
        ''' </summary>
        Public Sub ParseTemplateTags()

            Dim inTag As Boolean
            Dim tag As String = String.Empty
            Dim kvp As WordProblemsTemplateTag

            For i As Integer = 0 To QuestionTemplate.Length - 1
                Select Case QuestionTemplate.Substring(i, 1)
                    Case "<"
                        inTag = True
                        tag = "<"
                    Case ">"
                        inTag = False
                        tag += ">"
                        tag = StringUtilities.StripSpaces(tag)
                        kvp = New WordProblemsTemplateTag
                        kvp.Tag = tag
                        '' All except Number
                        kvp.TagType = GetTagType(tag)
                        ' Number tags get a key made of their first five characters plus ">", so
                        ' "<num12>" is keyed "<num1>". Only one character after "num" tells number
                        ' keys apart, and this short form is what GetExpressionForSolution looks
                        ' up from Formula.
                        If kvp.TagType = TagTypeEnumeration.Number Then
                            kvp.Key = tag.Substring(0, 5) & ">"
                        Else
                            kvp.Key = tag
                        End If
                        TemplateTags.Add(kvp)
                    Case Else  '' Not a tag & not <>
                        If inTag Then
                            tag &= QuestionTemplate.Substring(i, 1)
                        End If
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Splits Formula into tokens in order. Each bracketed tag becomes one entry and every
        ''' other character becomes a one-character entry typed by GetTagType, so "12+&lt;num1&gt;"
        ''' yields "1", "2", "+", "&lt;num1&gt;". The collection is cleared first, so calling again
        ''' rebuilds it instead of appending.
        ''' </summary>
        Public Sub ParseFormulaTags()

            Dim inTag As Boolean
            Dim tag As String = String.Empty
            Dim kvp As WordProblemsTemplateTag

            FormulaTags.Clear()

            For i As Integer = 0 To Formula.Length - 1
                Select Case Formula.Substring(i, 1)
                    Case "<"
                        inTag = True
                        tag = "<"
                    Case ">"
                        inTag = False
                        tag += ">"
                        tag = StringUtilities.StripSpaces(tag)
                        kvp = New WordProblemsTemplateTag
                        kvp.TagType = GetTagType(tag)
                        kvp.Tag = tag
                        kvp.Key = tag
                        ' Bracketed literal values (NumericValue) are resolved once here through
                        ' GetNumericValue and stored as text in Value.
                        If kvp.TagType = TagTypeEnumeration.NumericValue Then
                            kvp.Value = CStr(WordProblemsUtilities.GetNumericValue(tag))
                        End If
                        FormulaTags.Add(kvp)
                    Case Else
                        If inTag Then
                            tag &= Formula.Substring(i, 1)
                        Else
                            kvp = New WordProblemsTemplateTag
                            kvp.Key = Formula.Substring(i, 1)
                            kvp.Tag = kvp.Key
                            kvp.TagType = GetTagType(kvp.Tag)
                            FormulaTags.Add(kvp)
                        End If
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Collects the tags in AnswerTemplate the same way ParseTemplateTags does, and also reads
        ''' the decimal range from an Answer tag. If there are several Answer tags, the last one
        ''' sets the limits.
        ''' </summary>
        Public Sub ParseAnswerTags()

            Dim inTag As Boolean
            Dim tag As String = String.Empty
            Dim kvp As WordProblemsTemplateTag

            For i As Integer = 0 To AnswerTemplate.Length - 1
                Select Case AnswerTemplate.Substring(i, 1)
                    Case "<"
                        inTag = True
                        tag = "<"
                    Case ">"
                        inTag = False
                        tag += ">"
                        tag = StringUtilities.StripSpaces(tag)
                        kvp = New WordProblemsTemplateTag
                        kvp.TagType = GetTagType(tag)
                        kvp.Tag = tag
                        kvp.Key = tag
                        If kvp.TagType = TagTypeEnumeration.Answer Then
                            ' Positions 0 and 1 of the tag give the minimum and maximum decimal
                            ' counts that CalculateSolutionAsString later uses for rounding and
                            ' formatting.
                            m_solutionDecimalsMin = Convert.ToInt32(WordProblemsUtilities.GetValueFromTag(tag, 0))
                            m_solutionDecimalsMax = Convert.ToInt32(WordProblemsUtilities.GetValueFromTag(tag, 1))
                        End If
                        AnswerTags.Add(kvp)
                    Case Else
                        If inTag Then
                            tag &= AnswerTemplate.Substring(i, 1)
                        End If
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Joins FormulaTags into a parser expression. A Number entry becomes the Value of the
        ''' TemplateTags entry with the same Key, a bracketed literal becomes its stored Value, and
        ''' Pi becomes "3.1416". Every other entry, including spaces and parentheses, adds its own
        ''' text. With template values "3" and "4", the tokens "&lt;num1&gt;", "+", "&lt;num2&gt;"
        ''' give "3+4".
        ''' </summary>
        Public Function GetExpressionForSolution() As String

            Dim result As String = String.Empty
            Dim key As String = String.Empty
            Dim value As String = String.Empty
            Dim objKvp As WordProblemsTemplateTag
            Dim template As String = String.Empty

            For i As Integer = 0 To FormulaTags.Count - 1
                key = FormulaTags(i).Key
                Select Case FormulaTags(i).TagType
                    Case TagTypeEnumeration.Number
                        '' get the number value from the name of the number object
                        objKvp = TemplateTags.Find(Function(t) t.Key = key)
                        ' A Number tag with no matching template tag adds nothing, which can leave
                        ' the operators on either side of it next to each other.
                        If objKvp IsNot Nothing Then
                            value = objKvp.Value
                            template &= value
                        End If
                    Case TagTypeEnumeration.NumericValue
                        template &= FormulaTags(i).Value
                    Case TagTypeEnumeration.Pi
                        template &= "3.1416"
                    Case TagTypeEnumeration.Symbol
                        template &= key
                    Case TagTypeEnumeration.Exponent
                        template &= key
                    Case Else
                        template &= key
                End Select
            Next
            ' Drops one trailing "+", so "3+4+" becomes "3+4". The Trim check stops Substring from
            ' running on an empty string.
            If template.Trim <> String.Empty Then
                If template.Substring(template.Length - 1, 1) = "+" Then
                    template = template.Substring(0, template.Length - 1)
                End If
            End If
            Return template

        End Function

#Region "Compute Results"

        ''' <summary>
        ''' Returns True only when the parser evaluates the expression to text that Decimal.TryParse
        ''' or Double.TryParse accepts. An empty or whitespace expression, or any of the three
        ''' caught exception types, gives False; other exceptions pass through. myExpression must
        ''' not be Nothing, because Trim is called on it.
        ''' </summary>
        Public Function IsSolutionValid(ByVal myExpression As String) As Boolean

            If myExpression.Trim <> String.Empty Then
                Dim result As Boolean
                Dim resultAsString As String = String.Empty
                Try
                    '' Replace Comma with Period
                    If m_myParser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                        myExpression = myExpression.Replace(",", ".")
                    End If
                    ' Every Compute Results method sets Expression on the same parser, replacing
                    ' what the previous call left there, so calls on one instance work one after
                    ' another.
                    m_myParser.Expression = myExpression
                    resultAsString = m_myParser.ValueAsString
                    Dim valueAsDecimal As Decimal
                    Dim valueAsDouble As Double
                    If Not Decimal.TryParse(resultAsString, valueAsDecimal) Then
                        If Double.TryParse(resultAsString, valueAsDouble) Then
                            result = True
                        End If
                    Else
                        result = True
                    End If
                Catch ex As Bestcode.MathParser.ParserException
                    Return False
                Catch ex As OverflowException
                    Return False
                Catch ex As InvalidCastException
                    Return False
                End Try
                Return result
            End If
            Return False

        End Function

        ''' <summary>
        ''' Evaluates the expression through ValueAsDouble and passes the number to
        ''' MyMath.Utilities.IsFractional. Empty input, parser errors, overflow and cast errors all
        ''' return False instead of throwing.
        ''' </summary>
        Public Function IsSolutionFractional(ByVal myExpression As String) As Boolean

            If myExpression.Trim <> String.Empty Then
                Dim result As Boolean
                Try
                    '' Replace Comma with Period
                    If m_myParser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                        myExpression = myExpression.Replace(",", ".")
                    End If
                    m_myParser.Expression = myExpression
                    result = ZallaLor.MathResourceStudio7.MyMath.Utilities.IsFractional(m_myParser.ValueAsDouble)
                Catch ex As Bestcode.MathParser.ParserException
                    Return False
                Catch ex As OverflowException
                    Return False
                Catch ex As InvalidCastException
                    Return False
                End Try
                Return result
            End If
            Return False

        End Function

        ''' <summary>
        ''' Returns either the formatted solution or a message. Every message produced here,
        ''' including the parser's own text, begins with "#".
        ''' </summary>
        Public Function CalculateSolutionAsString(ByVal myExpression As String) As String

            '' Since this is a custom problem, we'll use the same Decimal and Output Type as in Custom Word Problem
            Dim formatResult As String = String.Empty
            Dim resultAsDecimal As Decimal
            Dim resultAsDouble As Double
            Dim resultAsString As String = String.Empty
            ' The decimal limits come from the last ParseAnswerTags run, or are 0 and 2 by
            ' default.
            Dim decimalsMax As Integer = m_solutionDecimalsMax
            Dim decimalsMin As Integer = m_solutionDecimalsMin

            Try
                '' Replace Comma with Period
                If m_myParser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    myExpression = myExpression.Replace(",", ".")
                End If

                If myExpression.Trim = String.Empty Then
                    formatResult = "#Sorry, formula is empty."
                    resultAsDecimal = Nothing
                    Return formatResult
                End If
                m_myParser.Expression = myExpression
                resultAsString = m_myParser.ValueAsString
                ' Decimal is tried first. Double is the fallback for text Decimal rejects, such as
                ' exponent notation like "1E+30", because Decimal's default number style does not
                ' allow exponents.
                If Not Decimal.TryParse(resultAsString, resultAsDecimal) Then
                    If Not Double.TryParse(resultAsString, resultAsDouble) Then
                        formatResult = "#Sorry, formula has unidentified error(s)."
                        resultAsDecimal = 0
                        Return formatResult
                    End If
                End If
            Catch ex As Bestcode.MathParser.ParserException
                formatResult = "#" & ex.Message
                resultAsDecimal = Nothing
                Return formatResult
            Catch ex As OverflowException
                formatResult = "#Sorry, formula has unidentified error(s)."
                resultAsDecimal = Nothing
                Return formatResult
            Catch ex As InvalidCastException
                formatResult = "#Sorry, formula has unidentified error(s)."
                resultAsDecimal = Nothing
                Return formatResult
            End Try
            ' resultAsDouble is non-zero only when Decimal parsing failed, so this branch prints
            ' the Double as it is, ignoring the decimal limits. A Double result of exactly 0 takes
            ' the Decimal branch with the Decimal at 0, since a failed TryParse leaves it 0.
            If resultAsDouble <> 0 Then
                formatResult = resultAsDouble.ToString
            Else
                ' Rounding happens only when there are more places than decimalsMax. With a
                ' maximum of 2, 3.14159 becomes 3.14, and because Math.Round on Decimal rounds
                ' half to even, 2.345 becomes 2.34. FormatNumber then receives decimalsMin and
                ' True.
                If ZallaLor.MathResourceStudio7.MyMath.Utilities.GetNumberOfDecimalPlaces(resultAsDecimal) > decimalsMax Then
                    resultAsDecimal = Math.Round(resultAsDecimal, decimalsMax)
                End If
                formatResult = ZallaLor.MathResourceStudio7.MyMath.Utilities.FormatNumber(resultAsDecimal, decimalsMin, True)
            End If
            Return formatResult

        End Function

#End Region

        '' Question Items            ******************************************************

        Public Sub ProcessQuestion()


            Dim kvp As WordProblemsTemplateTag
            Dim tag As String = String.Empty
            Dim value As String = String.Empty
            Dim template As String = QuestionTemplate

            ' Replaces every occurrence of each template tag in a copy of QuestionTemplate: Number
            ' tags use ValueFormatted and all others use Value. Because the whole tag text is
            ' matched, later entries for the same tag find nothing left to replace.
            For i As Integer = 0 To TemplateTags.Count - 1
                kvp = TemplateTags(i)
                tag = kvp.Tag
                '' escape any brackets
                tag = System.Text.RegularExpressions.Regex.Escape(tag)
                If kvp.TagType = TagTypeEnumeration.Number Then
                    value = kvp.ValueFormatted
                Else
                    value = kvp.Value
                End If
                template = System.Text.RegularExpressions.Regex.Replace(template, tag, value)
            Next

            '' Capitalize First Letter
            template = StringUtilities.CapitalizeText(template)

            '' Set Question Text
            QuestionText = template

        End Sub

        ''' <summary>
        ''' Builds AnswerText in two passes. First, each AnswerTags entry whose text equals a
        ''' TemplateTags tag is replaced with that template tag's Value (not ValueFormatted). Then
        ''' every remaining "&lt;...&gt;" becomes solutionFormattedString. For "You have &lt;ans&gt;
        ''' &lt;obj1&gt;", with &lt;obj1&gt; valued "apples" and the solution "12", the result is
        ''' "You have 12 apples" before capitalization.
        ''' </summary>
        Public Sub ProcessAnswer(ByVal solution As String, _
                            ByVal solutionFormattedString As String, _
                            ByVal objectString As String)

            Dim kvp As WordProblemsTemplateTag
            Dim tag As String = String.Empty
            Dim value As String = String.Empty
            Dim template As String = AnswerTemplate

            For i As Integer = 0 To AnswerTags.Count - 1
                kvp = AnswerTags(i)
                tag = kvp.Tag

                For j As Integer = 0 To TemplateTags.Count - 1
                    ' Only the first matching template tag is used; a tag with no match is left
                    ' for the catch-all pass below.
                    If tag = TemplateTags(j).Tag Then
                        value = TemplateTags(j).Value
                        '' escape any brackets
                        tag = System.Text.RegularExpressions.Regex.Escape(tag)
                        template = System.Text.RegularExpressions.Regex.Replace(template, tag, value)
                        Exit For
                    End If
                Next

            Next

            '' Process the Answer
            tag = "\<.*?\>"
            ' The lazy pattern stops at the first ">", so each leftover tag is replaced on its own
            ' rather than the whole span from the first "<" to the last ">".
            template = System.Text.RegularExpressions.Regex.Replace(template, tag, solutionFormattedString)

            '' Capitalize First Letter
            template = StringUtilities.CapitalizeText(template)

            '' Set Answer Text
            AnswerText = template

        End Sub

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy: the copy and the original share the same tag
        ''' collections and parser. Calling ParseFormulaTags on one of them therefore clears the
        ''' other's FormulaTags.
        ''' </summary>
        Public Overrides Function Clone() As Object

            '' Copy Main Properties
            Dim obj As WordProblemTemplate = CType(MemberwiseClone(), WordProblemTemplate)

            Return obj

        End Function

        ''' <summary>
        ''' A Nothing iterator leaves the object unchanged; otherwise the iterator and this instance
        ''' are passed to XmlUtilities.ReadProperties.
        ''' </summary>
        Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me)
            End If
        End Sub

        ''' <summary>
        ''' Returns the writer that WriteProperties hands back for this instance under the name
        ''' "WordProblemTemplate". A Nothing writer is returned unchanged.
        ''' </summary>
        Public Function WriteXml(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter Implements IWriteRead.WriteXml
            If Not myWriter Is Nothing Then
                myWriter = XmlUtilities.WriteProperties(myWriter, Me, "WordProblemTemplate")
            End If
            Return myWriter
        End Function

    End Class

End Namespace
