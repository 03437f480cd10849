' Shared helpers for shopping word problems: a module-wide problem name collection, the built-in
' templates, placeholder checks, and formatters that turn item names, quantities and prices into
' text. GetProblemText is the last step: it puts every value into a template with Regex.Replace
' and then calls StringUtilities.CapitalizeText. Because those values are used as regex
' replacement strings, currency text must first go through PrepareCurrencyStringForRegex. SolveFor
' codes 0, 1 and 2 mean total cost, sales tax and discount, and GetSolveForString and
' GetSolveForInteger convert between codes and labels.
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace ConsumerMath
    Friend Module ShoppingProblems2Utilities
        ''' <summary>
        ''' As a module field, this one collection is shared by every caller for the life of the
        ''' application; the property hands out this same instance, so anything added through it is
        ''' seen everywhere.
        ''' </summary>
        Private _problemNames As New TCollection(Of ProblemName)
        Public ReadOnly Property ProblemNames() As TCollection(Of ProblemName)
            Get
                Return _problemNames
            End Get
        End Property
#Region "Template Collections"
        ''' <summary>
        ''' Builds a new collection holding only the templates whose Active flag is set, in their
        ''' original order; the templates are the same objects, so editing one also changes the
        ''' source. An empty or all-inactive input gives an empty collection.
        ''' </summary>
        Public Function GetActiveTemplatesCollection(ByVal problemTemplates As TCollection(Of WordProblemTemplate)) As TCollection(Of WordProblemTemplate)
            Dim templates As New TCollection(Of WordProblemTemplate)
            For Each template As WordProblemTemplate In problemTemplates
                If template.Active Then
                    templates.Add(template)
                End If
            Next
            Return templates
        End Function
        ''' <summary>
        ''' Seven built-in templates, all active; SolveFor is 0 except the sales tax question (1)
        ''' and the savings question (2). The first and third use the male name placeholder
        ''' &lt;nm&gt; and the rest use &lt;nf&gt;, to match the fixed "he" or "she" in their text.
        ''' </summary>
        Public Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Dim templates As New TCollection(Of WordProblemTemplate)
            Dim template As WordProblemTemplate
            template = New WordProblemTemplate
            template.Text = "If <nm> buys <iq1> <i1> at <ip1> each and <iq2> <i2> at <ip2> each, how much will he spend?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)
            template = New WordProblemTemplate
            template.Text = "If <nf> buys <iq1> <i1> at <ip1> each, how much will she spend?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)
            template = New WordProblemTemplate
            template.Text = "<nm> buys <iq1> <i1> at <ip1> each, <iq2> <i2> at <ip2> each, and <iq3> <i3> at <ip3> each. What is the total cost?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)
            template = New WordProblemTemplate
            template.Text = "How much will <nf> spend if she buys <iq1> <i1> at <ip1> each and the sales tax is <st>?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)
            template = New WordProblemTemplate
            template.Text = "What will the sales tax be if <nf> buys <iq1> <i1> at <ip1> each and the sales tax rate is <st>?"
            template.Active = True
            template.SolveFor = 1
            templates.Add(template)
            template = New WordProblemTemplate
            template.Text = "How much will <nf> spend if she buys <iq1> <i1> at <ip1> each with a discount of <d> and the sales tax is <st>?"
            template.Active = True
            template.SolveFor = 0
            templates.Add(template)
            template = New WordProblemTemplate
            template.Text = "If there is a store wide discount of <d> and <nf> buys <iq1> <i1> at <ip1> each, how much will she save?"
            template.Active = True
            template.SolveFor = 2
            templates.Add(template)
            ' Every call builds new template objects, so callers never share defaults between
            ' calls.
            Return DirectCast(templates.Clone(), TCollection(Of WordProblemTemplate))
        End Function
#End Region
        ''' <summary>
        ''' One active total-cost template (SolveFor 0), built new and cloned on each call.
        ''' </summary>
        Public Function GetSafetyProblemTemplate() As WordProblemTemplate
            Dim template As WordProblemTemplate
            template = New WordProblemTemplate
            template.Text = "How much will <nm> earn if he earns <hr> and works <hw>?"
            template.Active = True
            template.SolveFor = 0
            Return DirectCast(template.Clone(), WordProblemTemplate)
        End Function

        ''' <summary>
        ''' The pattern has no metacharacters, so this is a plain substring test for the sales tax
        ''' placeholder that GetProblemText fills.
        ''' </summary>
        Public Function HasSalesTaxInTemplate(ByVal template As String) As Boolean
            Dim hasSalesTax As Boolean
            If Regex.IsMatch(template, "<st>") Then
                hasSalesTax = True
            End If
            Return hasSalesTax
        End Function

        ''' <summary>
        ''' The same literal test, for the discount placeholder.
        ''' </summary>
        Public Function HasDiscountInTemplate(ByVal template As String) As Boolean
            Dim hasDiscount As Boolean
            If Regex.IsMatch(template, "<d>") Then
                hasDiscount = True
            End If
            Return hasDiscount
        End Function
        ''' <summary>
        ''' Returns the numbers of the item name placeholders present, in ascending order;
        ''' "&lt;ip1&gt;" and "&lt;iq1&gt;" do not contain "&lt;i1&gt;", so only name placeholders
        ''' count. The third default template gives {1, 2, 3}, the second gives {1}, and a template
        ''' with no item gives an empty list.
        ''' </summary>
        Public Function GetActiveShoppingItemsInTemplate(ByVal template As String) As List(Of Integer)

            Dim activeItems As New List(Of Integer)
            If Regex.IsMatch(template, "<i1>") Then
                activeItems.Add(1)
            End If
            If Regex.IsMatch(template, "<i2>") Then
                activeItems.Add(2)
            End If
            If Regex.IsMatch(template, "<i3>") Then
                activeItems.Add(3)
            End If
            Return activeItems
        End Function
        ''' <summary>
        ''' Only a quantity of exactly 1 gives the singular; 0 and every other value give the
        ''' plural, e.g. 1 apple but 0 apples.
        ''' </summary>
        Public Function GetItemNameString(ByVal item As ShoppingItem, ByVal quantity As Integer) As String
            Dim itemName As String = String.Empty
            If quantity = 1 Then
                itemName = item.Singular
            Else
                itemName = item.Plural
            End If
            Return itemName
        End Function
        ''' <summary>
        ''' In a Regex.Replace replacement string, "$0" means the whole match, and doubling the
        ''' dollar sign makes it literal. For example, "$0.75" becomes "$$0.75", which
        ''' GetProblemText writes back as "$0.75" instead of "&lt;ip1&gt;.75".
        ''' </summary>
        Public Function PrepareCurrencyStringForRegex(ByVal currencyString As String) As String
            Dim formattedString As String = currencyString
            If currencyString.Contains("$0") Then
                formattedString = currencyString.Replace("$0", "$$0")
            End If
            Return formattedString
        End Function
        ''' <summary>
        ''' With NumbersLessThanTenAsWords, 7 becomes the trimmed SmallNumToWord text and 12 stays a
        ''' current-culture numeral. The twenty and all-words formats switch at 21, and only
        ''' AllNumbersAsWords uses NumberToWords above that. A format not listed here returns an
        ''' empty string.
        ''' </summary>
        Public Function GetQuantityFormattedString(quantity As Integer, quantityFormat As NumberFormatType) As String
            Dim quantityString As String = String.Empty
            Select Case quantityFormat
                Case NumberFormatType.AllNumbersAsNumerals
                    quantityString = MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(quantity)
                Case NumberFormatType.NumbersLessThanTenAsWords
                    If quantity < 10 Then
                        quantityString = ProblemUtilities.SmallNumToWord(quantity).Trim
                    Else
                        quantityString = MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(quantity)
                    End If
                Case NumberFormatType.NumbersToTwentyAsWords
                    If quantity < 21 Then
                        quantityString = ProblemUtilities.SmallNumToWord(quantity).Trim
                    Else
                        quantityString = MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(quantity)
                    End If
                Case NumberFormatType.AllNumbersAsWords
                    If quantity < 21 Then
                        quantityString = ProblemUtilities.SmallNumToWord(quantity).Trim
                    Else
                        quantityString = ProblemUtilities.NumberToWords(quantity).Trim
                    End If
            End Select
            Return quantityString
        End Function
        ''' <summary>
        ''' Replaces the fourteen placeholders in turn. A placeholder missing from the template is
        ''' left alone, and one whose argument is empty disappears from the text. The order does not
        ''' matter because no placeholder is a substring of another; for example, "&lt;n&gt;" cannot
        ''' match inside "&lt;nm&gt;".
        ''' </summary>
        Public Function GetProblemText(ByVal problemTemplate As String, ByVal item1Name As String,
                                             item1Price As String, ByVal item1quantity As String,
                                             item2Name As String, ByVal item2Price As String, ByVal item2quantity As String,
                                             item3Name As String, ByVal item3Price As String, ByVal item3quantity As String,
                                             salesTaxPercentString As String, ByVal discountPercentString As String,
                                             name1 As String, ByVal nameMale1 As String, ByVal nameFemale1 As String) As String
            Dim problemString As String = String.Empty
            problemString = problemTemplate
            problemString = Regex.Replace(problemString, "<i1>", item1Name)
            problemString = Regex.Replace(problemString, "<ip1>", item1Price)
            problemString = Regex.Replace(problemString, "<iq1>", item1quantity)
            problemString = Regex.Replace(problemString, "<i2>", item2Name)
            problemString = Regex.Replace(problemString, "<ip2>", item2Price)
            problemString = Regex.Replace(problemString, "<iq2>", item2quantity)
            problemString = Regex.Replace(problemString, "<i3>", item3Name)
            problemString = Regex.Replace(problemString, "<ip3>", item3Price)
            problemString = Regex.Replace(problemString, "<iq3>", item3quantity)
            problemString = Regex.Replace(problemString, "<st>", salesTaxPercentString)
            problemString = Regex.Replace(problemString, "<d>", discountPercentString)
            problemString = Regex.Replace(problemString, "<n>", name1)
            problemString = Regex.Replace(problemString, "<nm>", nameMale1)
            problemString = Regex.Replace(problemString, "<nf>", nameFemale1)
            'Format Problem String
            problemString = StringUtilities.CapitalizeText(problemString)
            Return problemString
        End Function
        ''' <summary>
        ''' Maps the SolveFor codes to labels; any other code gives an empty string.
        ''' </summary>
        Public Function GetSolveForString(ByVal solveFor As Integer) As String
            Dim solveForString As String = String.Empty
            Select Case solveFor
                Case 0
                    solveForString = "Total Cost"
                Case 1
                    solveForString = "Sales Tax"
                Case 2
                    solveForString = "Discount"
            End Select
            Return solveForString
        End Function
        ''' <summary>
        ''' The inverse of GetSolveForString, with exact, case-sensitive matching; an unknown label
        ''' falls through to the Integer default of 0, the total cost code.
        ''' </summary>
        Public Function GetSolveForInteger(ByVal solveFor As String) As Integer
            Select Case solveFor
                Case "Total Cost"
                    Return 0
                Case "Sales Tax"
                    Return 1
                Case "Discount"
                    Return 2
            End Select
        End Function

    End Module
End Namespace
