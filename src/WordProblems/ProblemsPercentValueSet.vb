' Generates percent word problems from text templates and formats their answers, and stores each
' generated problem with the names used in it. The module supplies default templates, substitutes
' numbers, names and object nouns into a template, and picks one of three precomputed values as
' the answer by a solve-for code of 0, 1 or 2. ProblemsPercentValueSet holds one problem's inputs;
' CreateQuestion runs them through the module to fill ProblemText and Solution, the only fields
' its XML methods save and restore. ProblemName holds a person's name and gender, persisted as a
' shopper element, with pronouns derived on request.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities

Namespace WordProblems
Friend Module ProblemsPercentUtilities
    ''' <summary>
    ''' Builds eight templates in a fixed order, all active. SolveFor uses GetSolution's codes: 0
    ''' answers with the total, 1 with the percent-of amount, 2 with the remaining amount. So the
    ''' tax-on-earnings template (1) asks for the taxed part, while the sales-tax template (0) asks
    ''' for price plus tax. Templates containing &lt;cv&gt; get currency-formatted text and answers.
    ''' </summary>
    Public Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
        Dim problemTemplates As New TCollection(Of WordProblemTemplate)

        Dim newTemplate As WordProblemTemplate
        'Solve for total
        newTemplate = New WordProblemTemplate
        newTemplate.Text = "<nm> earned <cv> for a week's work. If he paid <p> of it in taxes how much did he pay in taxes?"
        newTemplate.Active = True
        newTemplate.SolveFor = 1
        problemTemplates.Add(newTemplate)

        newTemplate = New WordProblemTemplate
        newTemplate.Text = "<nf> bought a jacket for <cv>. If she paid an additional <p> for sales tax, how much in total did she pay for the jacket?"
        newTemplate.Active = True
        newTemplate.SolveFor = 0
        problemTemplates.Add(newTemplate)

        newTemplate = New WordProblemTemplate
        newTemplate.Text = "What is <p> of <v>?"
        newTemplate.Active = True
        newTemplate.SolveFor = 1
        problemTemplates.Add(newTemplate)

        newTemplate = New WordProblemTemplate
        newTemplate.Text = "If the number <v> is decreased by <p>, what is the value of the new number?"
        newTemplate.Active = True
        newTemplate.SolveFor = 2
        problemTemplates.Add(newTemplate)

        newTemplate = New WordProblemTemplate
        newTemplate.Text = "If the number <v> is increased by <p>, what is the value of the new number?"
        newTemplate.Active = True
        newTemplate.SolveFor = 0
        problemTemplates.Add(newTemplate)

        newTemplate = New WordProblemTemplate
        newTemplate.Text = "In a school of <v> students, <p> are boys. How many are boys?"
        newTemplate.Active = True
        newTemplate.SolveFor = 1
        problemTemplates.Add(newTemplate)

        newTemplate = New WordProblemTemplate
        newTemplate.Text = "<nm> bought a bicycle that cost <cv> when it was new. If he eventually sold it for <p> of the original cost, how much was it sold for?"
        newTemplate.Active = True
        newTemplate.SolveFor = 1
        problemTemplates.Add(newTemplate)

        newTemplate = New WordProblemTemplate
        newTemplate.Text = "<nf> had a collection of <v> baseball cards. She gave away <p> of them. How many did she have left?"
        newTemplate.Active = True
        newTemplate.SolveFor = 2
        problemTemplates.Add(newTemplate)

        ' The built collection is returned through its Clone, cast back from Object to the
        ' collection type.
        Return CType(problemTemplates.Clone, TCollection(Of WordProblemTemplate))
    End Function
    ''' <summary>
    ''' Builds a fixed addition template on each call and returns its clone; its &lt;a1&gt; and
    ''' &lt;a2&gt; tokens are not among those GetProblemText replaces.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As WordProblemTemplate
        Dim problemTemplate As New WordProblemTemplate
        problemTemplate.Text = "<a1> apples are on the table. <a2> more apples are put on the table. How many apples are on the table now?"
        problemTemplate.Active = True

        Return CType(problemTemplate.Clone, WordProblemTemplate)
    End Function

    ''' <summary>
    ''' Fills a template by plain substitution: &lt;cv&gt; becomes value as currency with two
    ''' decimals, &lt;p&gt; becomes percent plus a percent sign, &lt;v&gt; becomes value as a
    ''' number, then object nouns and the three name tokens. With percent 15, value 80 and What is
    ''' &lt;p&gt; of &lt;v&gt;?, the text reads What is 15% of 80?, provided the number formatter
    ''' prints those values without decimals. The same value feeds both &lt;cv&gt; and &lt;v&gt;.
    ''' </summary>
    Public Function GetProblemText(ByVal percent As Decimal,
                                   ByVal value As Decimal,
                                   ByVal template As String,
                                   ByVal name As String,
                                   ByVal nameMale As String,
                                   ByVal nameFemale As String,
                                   ByVal singularObject As String,
                                   ByVal pluralobject As String) As String

        Dim sPercent As String = NumberToCurrentCultureFormat(percent) & "%"
        Dim sValue As String = NumberToCurrentCultureFormat(value)
        Dim sValueCurrency As String = FormatCurrency(value, 2)

        Dim newProblemText As String
        newProblemText = template
        newProblemText = newProblemText.Replace("<cv>", sValueCurrency)
        newProblemText = newProblemText.Replace("<p>", sPercent)
        newProblemText = newProblemText.Replace("<v>", sValue)
        ' Object nouns go in with all numbers as numerals, after the numeric tokens are already
        ' replaced.
        newProblemText = ProblemUtilities.InsertObjects(newProblemText, singularObject, pluralobject, NumberFormatType.AllNumbersAsNumerals)
        ' <n>, <nm> and <nf> are distinct tokens, none contained in another, so the order of these
        ' three replacements does not change the result.
        newProblemText = Regex.Replace(newProblemText, "<n>", name)
        newProblemText = Regex.Replace(newProblemText, "<nm>", nameMale)
        newProblemText = Regex.Replace(newProblemText, "<nf>", nameFemale)

        ' Capitalization runs last so it sees the fully substituted text.
        newProblemText = StringUtilities.CapitalizeText(newProblemText)

        Return newProblemText
    End Function

    ''' <summary>
    ''' Chooses the answer from three values the caller has already computed; nothing is calculated
    ''' here. solveFor picks the value (0 total, 1 percent-of, 2 remaining), and a &lt;cv&gt; token
    ''' in the template switches the answer to currency. The bicycle template with solveFor 1 and
    ''' percentOfValue 60 yields FormatCurrency(60, 2), which reads $60.00 under a dollar culture. A
    ''' solveFor outside 0 to 2 matches no case and returns an empty string.
    ''' </summary>
    Public Function GetSolution(ByVal percentOfValue As Decimal,
                                ByVal totalValue As Decimal,
                                ByVal remainingValue As Decimal,
                                ByVal problemTemplate As String,
                                ByVal solveFor As Integer) As String

        'No percent issues rational
        If solveFor = 0 AndAlso totalValue = 0 Then Return "?"
        If solveFor = 1 AndAlso percentOfValue = 0 Then Return "?"
        If solveFor = 2 AndAlso remainingValue = 0 Then Return "?"

        ' Reaching here means the selected value is nonzero; a zero selected value has already
        ' returned a question mark.
        Dim solution As String = String.Empty
        Dim sPercentOfValue As String = NumberToCurrentCultureFormat(percentOfValue)
        Dim sPercentOfValueCurrency As String = FormatCurrency(percentOfValue, 2)
        Dim sTotalValue As String = NumberToCurrentCultureFormat(totalValue)
        Dim sTotalValueCurrency As String = FormatCurrency(totalValue, 2)
        Dim sRemainingValue As String = NumberToCurrentCultureFormat(remainingValue)
        Dim sRemainingValueCurrency As String = FormatCurrency(remainingValue, 2)

        Dim dollarFormat As Boolean = False
        ' Only the template is checked, not the substituted text, so currency is chosen by the
        ' presence of <cv> alone.
        If Regex.IsMatch(problemTemplate, "<cv>") Then
            dollarFormat = True
        End If
        Select Case solveFor
            Case 0 'total
                If dollarFormat Then
                    solution = sTotalValueCurrency
                Else
                    solution = sTotalValue
                End If

            Case 1 'percent of
                If dollarFormat Then
                    solution = sPercentOfValueCurrency
                Else
                    solution = sPercentOfValue
                End If
            Case 2
                If dollarFormat Then
                    solution = sRemainingValueCurrency
                Else
                    solution = sRemainingValue
                End If

        End Select

        Return solution
    End Function

    ''' <summary>
    ''' Returns a new collection holding the same template objects whose Active flag is set, in
    ''' their original order; an empty or all-inactive input yields an empty collection.
    ''' </summary>
    Public Function GetActiveTemplatesCollection(ByVal problemTemplates As TCollection(Of WordProblemTemplate)) As TCollection(Of WordProblemTemplate)
        Dim newList As New TCollection(Of WordProblemTemplate)

        For Each template As WordProblemTemplate In problemTemplates
            If template.Active Then newList.Add(template)
        Next

        Return newList
    End Function

    ''' <summary>
    ''' Maps a solve-for code to its display label; codes other than 0, 1 and 2 give an empty
    ''' string.
    ''' </summary>
    Public Function GetSolveForString(ByVal solveFor As Integer) As String
        Dim solvefors As String = String.Empty
        Select Case solveFor
            Case 0
                solvefors = "Total Value"
            Case 1
                solvefors = "Percent of Value"
            Case 2
                solvefors = "Remaining Value"
        End Select
        Return solvefors
    End Function

    ''' <summary>
    ''' Inverse of GetSolveForString. A label matching none of the cases reaches the end of the
    ''' function and returns 0, the Integer default, which is the Total Value code.
    ''' </summary>
    Public Function GetSolveForInteger(ByVal solveFor As String) As Integer
        Select Case solveFor
            Case "Total Value"
                Return 0
            Case "Percent of Value"
                Return 1
            Case "Remaining Value"
                Return 2
        End Select
    End Function

End Module


''' <summary>
''' Holds one percent problem: the inputs substituted into the text, the three candidate answers,
''' the template and solve-for code, and the generated text and solution.
''' </summary>
Public Class ProblemsPercentValueSet
    Implements ICloneable

#Region "Class data"

    Private _itemIndex As Integer
    Private _value As Decimal
    Private _percent As Decimal
    ''' <summary>
    ''' PercentOfValue, TotalValue and RemainingValue are not derived from Value and Percent in this
    ''' class; the caller sets them, and GetSolution returns one of them as given.
    ''' </summary>
    Private _percentOfValue As Decimal
    Private _total As Decimal
    Private _remainingValue As Decimal
    Private _problemText As String = String.Empty
    Private _problemTemplate As String = String.Empty
    ''' <summary>
    ''' 0, 1 or 2 as in GetSolution; any other value leaves Solution empty after CreateQuestion.
    ''' </summary>
    Private _solveFor As Integer
    Private _solution As String = String.Empty
    Private _singularObject As String = String.Empty
    Private _pluralObject As String = String.Empty
    Private _name As String = String.Empty
    Private _nameMale As String = String.Empty
    Private _nameFemale As String = String.Empty

#End Region

#Region "Class Properties"
    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    Public Property Percent() As Decimal
        Get
            Return _percent
        End Get
        Set(ByVal value As Decimal)
            _percent = value
        End Set
    End Property

    Public Property PercentOfValue() As Decimal
        Get
            Return _percentOfValue
        End Get
        Set(ByVal value As Decimal)
            _percentOfValue = value
        End Set
    End Property

    Public Property TotalValue() As Decimal
        Get
            Return _total
        End Get
        Set(ByVal value As Decimal)
            _total = value
        End Set
    End Property

    Public Property RemainingValue() As Decimal
        Get
            Return _remainingValue
        End Get
        Set(ByVal value As Decimal)
            _remainingValue = value
        End Set
    End Property


    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property

    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal value As String)
            _problemTemplate = value
        End Set
    End Property

    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property SingularObject() As String
        Get
            Return _singularObject
        End Get
        Set(ByVal value As String)
            _singularObject = value
        End Set
    End Property

    Public Property PluralObject() As String
        Get
            Return _pluralObject
        End Get
        Set(ByVal value As String)
            _pluralObject = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property NameMale() As String
        Get
            Return _nameMale
        End Get
        Set(ByVal value As String)
            _nameMale = value
        End Set
    End Property

    Public Property NameFemale() As String
        Get
            Return _nameFemale
        End Get
        Set(ByVal value As String)
            _nameFemale = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Set the inputs, template and solve-for code first; both outputs are overwritten from the
    ''' current properties. Text and solution are produced independently, so they agree only if the
    ''' caller set consistent numbers.
    ''' </summary>
    Public Sub CreateQuestion()
        ProblemText = GetProblemText(Percent, Value, ProblemTemplate, Name, NameMale, NameFemale, SingularObject, PluralObject)
        Solution = GetSolution(PercentOfValue, TotalValue, RemainingValue, ProblemTemplate, SolveFor)
    End Sub

    ''' <summary>
    ''' Writes a valueSet element carrying only problemText and solution; a null writer is skipped.
    ''' The same writer is returned so calls can be chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As System.Xml.XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the attributes of the iterator's current node, matching names regardless of case and
    ''' ignoring others. The first attribute is read before the loop because each loop test moves
    ''' past the current attribute before anything is read.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            myIterator.Current.MoveToFirstAttribute()
            Select Case (myIterator.Current.Name.ToLowerInvariant)
                Case "problemText".ToLowerInvariant
                    ProblemText = (myIterator.Current.Value)
                Case "solution".ToLowerInvariant
                    Solution = (myIterator.Current.Value)
            End Select
            'Read the other attributes
            Do While myIterator.Current.MoveToNextAttribute
                Select Case (myIterator.Current.Name.ToLowerInvariant)
                    Case "problemText".ToLowerInvariant
                        ProblemText = (myIterator.Current.Value)
                    Case "solution".ToLowerInvariant
                        Solution = (myIterator.Current.Value)
                End Select
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Shallow copy; every field is a value type or an immutable String, so later property changes
    ''' on either copy do not affect the other.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone
    End Function

#End Region 'Methods

End Class

''' <summary>
''' A person's name and gender for use in problem text, with an active flag and pronouns derived
''' from the gender.
''' </summary>
Public Class ProblemName
    Implements ICloneable

#Region "Class Data"

    Private _index As Integer
    Private _name As String = String.Empty
    Private _gender As String = String.Empty
    ''' <summary>
    ''' Starts true, so a name read from XML without an active attribute stays active.
    ''' </summary>
    Private _active As Boolean = True
    ''' <summary>
    ''' The three pronoun fields stay Nothing until SetPronouns runs; they are neither written nor
    ''' read as XML.
    ''' </summary>
    Private _objectivePronoun As String
    Private _subjectivePronoun As String
    Private _possessivePronoun As String

#End Region

#Region "Class Properties"

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Gender() As String
        Get
            Return _gender
        End Get
        Set(ByVal value As String)
            _gender = value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Public Property ObjectivePronoun() As String
        Get
            Return _objectivePronoun
        End Get
        Set(ByVal value As String)
            _objectivePronoun = value
        End Set
    End Property

    Public Property SubjectivePronoun() As String
        Get
            Return _subjectivePronoun
        End Get
        Set(ByVal value As String)
            _subjectivePronoun = value
        End Set
    End Property

    Public Property PossessivePronoun() As String
        Get
            Return _possessivePronoun
        End Get
        Set(ByVal value As String)
            _possessivePronoun = value
        End Set
    End Property

#End Region

#Region "Methods"


    ''' <summary>
    ''' Gender is compared in lower case, so Female and FEMALE both give she, her, her; every other
    ''' value, including an empty one, gives the he, him, his forms.
    ''' </summary>
    Public Sub SetPronouns()

        Select Case Gender.ToLower(System.Globalization.CultureInfo.InvariantCulture)
            Case "female"
                ObjectivePronoun = "her"
                SubjectivePronoun = "she"
                PossessivePronoun = "her"
            Case "male"
                ObjectivePronoun = "him"
                SubjectivePronoun = "he"
                PossessivePronoun = "his"
            Case Else
                ObjectivePronoun = "him"
                SubjectivePronoun = "he"
                PossessivePronoun = "his"
        End Select
    End Sub

    ''' <summary>
    ''' Active is written through CStr, giving True or False, which ReadXml converts back with
    ''' CType. Gender is stored in lower case.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As System.Xml.XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("shopper")
            writer.WriteAttributeString("active", CStr(Active))
            writer.WriteAttributeString("name", Name)
            writer.WriteAttributeString("gender", Gender.ToLower(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Each attribute of the current node goes through SelectAttribute; a node with no attributes
    ''' leaves all properties unchanged. Pronouns are not restored, so SetPronouns must be called
    ''' afterwards to fill them.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            If myIterator.Current.HasAttributes Then
                myIterator.Current.MoveToFirstAttribute()
                SelectAttribute(myIterator.Current.Name, myIterator.Current.Value)
                Do While myIterator.Current.MoveToNextAttribute
                    SelectAttribute(myIterator.Current.Name, myIterator.Current.Value)
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unknown attribute names are ignored. An active value that does not convert to Boolean makes
    ''' CType throw an InvalidCastException.
    ''' </summary>
    Private Sub SelectAttribute(ByVal name As String, ByVal value As String)
        Select Case (name.ToLowerInvariant)
            Case "active"
                Active = CType(value, Boolean)
            Case "name"
                Name = value
            Case "gender"
                Gender = value.ToLower(System.Globalization.CultureInfo.InvariantCulture)
        End Select
    End Sub

    ''' <summary>
    ''' Returns a clone of the object
    ''' </summary>
    ''' <returns>A clone of the object converted to type object</returns>
    ''' <remarks>Users must convert object. Simple implementation relies on 
    ''' object having no references and us using memberwise clone</remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone
    End Function

#End Region

End Class

End Namespace
