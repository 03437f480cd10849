Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace WordProblems
    ''' <summary>
    ''' Shared helpers of the word problems: template, object, name and shopping item lists (files and
    ''' defaults), the active entries of each list, number words and tags.
    ''' </summary>
    Public Module ProblemUtilities

        ''' <summary>
        ''' Namespace of the Collection and list elements that SaveList writes; ChildElements finds
        ''' the list element only in this namespace.
        ''' </summary>
        Private Const XmlNamespace As String = "http://www.zallalor.com"

        ''' <summary>Reads "active" and "text" attributes, in that order, of each template.</summary>
        Public Function LoadTemplates(ByVal navigator As XPathNavigator) As TCollection(Of WordProblemTemplate)
            ' Reads from a navigator already opened, unlike the other loaders below, which take a
            ' path.
            Return ReadTemplates(navigator, False)
        End Function

        ''' <summary>Reads "active", "solveFor" and "text" attributes, in that order, of each template.</summary>
        Public Function LoadTemplates2(ByVal navigator As XPathNavigator) As TCollection(Of WordProblemTemplate)
            Return ReadTemplates(navigator, True)
        End Function

        ''' <summary>
        ''' Shared by both template loaders; withSolveFor decides whether the solveFor attribute is
        ''' read at all.
        ''' </summary>
        Private Function ReadTemplates(ByVal navigator As XPathNavigator, ByVal withSolveFor As Boolean) As TCollection(Of WordProblemTemplate)
            Dim templates As New TCollection(Of WordProblemTemplate)
            For Each element As XPathNavigator In ChildElements(navigator, "Templates")
                Dim template As New WordProblemTemplate
                Dim active As Boolean
                ' An attribute that is missing or not "True" or "False" in some letter case leaves
                ' Active at the template's own default; WriteTemplates writes it through CStr,
                ' which gives "True" or "False".
                If Boolean.TryParse(element.GetAttribute("active", String.Empty), active) Then template.Active = active
                If withSolveFor Then
                    Dim solveFor As Integer
                    ' A missing or non-numeric solveFor likewise leaves the default; the number is
                    ' not checked against any range here.
                    If Integer.TryParse(element.GetAttribute("solveFor", String.Empty), solveFor) Then template.SolveFor = solveFor
                End If
                ' GetAttribute returns an empty string for a missing attribute, so a template
                ' without text reads as empty, which GetActiveTemplatesCollection later skips.
                template.Text = element.GetAttribute("text", String.Empty)
                templates.Add(template)
            Next
            Return templates
        End Function

        Private Function ChildElements(ByVal navigator As XPathNavigator, ByVal listName As String) As List(Of XPathNavigator)
            Dim elements As New List(Of XPathNavigator)
            ' Finds the first descendant named listName at any depth, the start node included; an
            ' absent list element gives no entries rather than an error, so the loaders return an
            ' empty collection.
            Dim iter As XPathNodeIterator = navigator.SelectDescendants(listName, XmlNamespace, True)
            If Not iter.MoveNext() Then Return elements
            ' Element children of any name are taken, so comments and text are skipped and the
            ' entry element name is not checked.
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            While iter.MoveNext()
                ' Clone is needed because the iterator moves the same Current navigator on each
                ' MoveNext; without it every stored entry would end at the last position.
                elements.Add(iter.Current.Clone())
            End While
            Return elements
        End Function

        ''' <summary>An iterator whose Current is the element itself, as the ReadXml methods of the list entries read it.</summary>
        Private Function OnElement(ByVal element As XPathNavigator) As XPathNodeIterator
            ' Select(".") matches only the element itself; MoveNext places Current on it before
            ' the iterator is handed to ReadXml.
            Dim iter As XPathNodeIterator = element.Select(".")
            iter.MoveNext()
            Return iter
        End Function

        ''' <summary>Opens a list file of the given type; Nothing when it cannot be read or is of another type.</summary>
        Private Function OpenList(ByVal filePath As String, ByVal fileType As String) As XPathNavigator
            Dim doc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(filePath)
            If doc Is Nothing Then Return Nothing
            Dim nav As XPathNavigator = doc.CreateNavigator()
            ' A file whose stored type differs is treated like an unreadable one.
            If Not XmlUtilities.DataFileTypeIsMatch(nav, fileType) Then Return Nothing
            Return nav
        End Function

        Public Function LoadObjects(ByVal filePath As String) As TCollection(Of ProblemObject)
            Dim nav As XPathNavigator = OpenList(filePath, "ProblemObjects")
            ' A missing, unreadable or wrong-type file gives the default objects; a readable file
            ' of the right type with no entries gives an empty list.
            If nav Is Nothing Then Return GetDefaultObjects1()
            Dim objects As New TCollection(Of ProblemObject)
            For Each element As XPathNavigator In ChildElements(nav, "Objects")
                Dim item As New ProblemObject
                item.ReadXml(OnElement(element))
                ' Index is set after ReadXml to the position in the loaded list.
                item.Index = objects.Count
                objects.Add(item)
            Next
            Return objects
        End Function

        Public Function LoadNames(ByVal filePath As String) As TCollection(Of ProblemName)
            Dim nav As XPathNavigator = OpenList(filePath, "ProblemNames")
            If nav Is Nothing Then Return GetDefaultNames()
            Dim names As New TCollection(Of ProblemName)
            For Each element As XPathNavigator In ChildElements(nav, "Names")
                Dim item As New ProblemName
                item.ReadXml(OnElement(element))
                item.Index = names.Count
                ' Pronouns are set after ReadXml so they follow the gender just read.
                item.SetPronouns()
                names.Add(item)
            Next
            Return names
        End Function

        Public Function LoadShoppingItems(ByVal filePath As String) As TCollection(Of ConsumerMath.ShoppingItem)
            Dim nav As XPathNavigator = OpenList(filePath, "ShoppingItems")
            ' Falls back the same way; items read here get no Index.
            If nav Is Nothing Then Return GetDefaultShoppingItems()
            Dim items As New TCollection(Of ConsumerMath.ShoppingItem)
            For Each element As XPathNavigator In ChildElements(nav, "ShoppingItems")
                Dim item As New ConsumerMath.ShoppingItem
                item.ReadXml(OnElement(element))
                items.Add(item)
            Next
            Return items
        End Function

        ''' <summary>
        ''' Writes a list file: the file type in the application info, then one element per entry
        ''' under the list element. Returns False when the file cannot be written.
        ''' </summary>
        Public Function SaveList(ByVal filePath As String, ByVal fileType As String, ByVal listName As String, ByVal writeEntries As Action(Of XmlWriter)) As Boolean
            Dim settings As New XmlWriterSettings With {.Indent = True}
            Try
                Using stream As IO.FileStream = FileUtilities.OpenFileStreamWrite(filePath, True)
                    ' An unopened stream returns False with no message from this function.
                    If stream Is Nothing Then Return False
                    Using writer As XmlWriter = XmlWriter.Create(stream, settings)
                        writer.WriteStartDocument()
                        XmlUtilities.WriteComments(writer)
                        writer.WriteStartElement("Collection", XmlNamespace)
                        ' The application info carries fileType, which DataFileTypeIsMatch checks
                        ' when the file is opened again.
                        XmlUtilities.WriteApplicationInfo(writer, fileType)
                        writer.WriteStartElement(listName, XmlNamespace)
                        ' The delegate is the editor's WriteEntries; it must write whole elements
                        ' so the two WriteEndElement calls close the list element and then
                        ' Collection.
                        writeEntries(writer)
                        writer.WriteEndElement()
                        writer.WriteEndElement()
                        writer.WriteEndDocument()
                    End Using
                End Using
                ' Reached after both Using blocks dispose, so the writer has been flushed and the
                ' stream closed before True is returned.
                Return True
            Catch ex As IO.IOException
                ' Only IO and access errors become a warning with the reason and False; other
                ' exceptions reach the caller.
                Utilities.ShowWarningMessage("The file could not be saved. Reason: " & ex.Message)
                Return False
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage("The file could not be saved. Reason: " & ex.Message)
                Return False
            End Try
        End Function

        Public Sub WriteTemplates(ByVal writer As XmlWriter, ByVal templates As TCollection(Of WordProblemTemplate), ByVal withSolveFor As Boolean)
            For Each template As WordProblemTemplate In templates
                writer.WriteStartElement("template")
                ' CStr gives "True" or "False", which Boolean.TryParse reads back in
                ' ReadTemplates.
                writer.WriteAttributeString("active", CStr(template.Active))
                ' Written only when the reader will look for it, keeping files for LoadTemplates
                ' free of the attribute.
                If withSolveFor Then writer.WriteAttributeString("solveFor", CStr(template.SolveFor))
                writer.WriteAttributeString("text", template.Text)
                writer.WriteEndElement()
            Next
        End Sub

        Public Function GetActiveTemplatesCollection(ByVal problemTemplates As TCollection(Of WordProblemTemplate)) As TCollection(Of WordProblemTemplate)
            Dim active As New TCollection(Of WordProblemTemplate)
            If problemTemplates Is Nothing Then Return active
            For Each template As WordProblemTemplate In problemTemplates
                ' A template counts only if active and its text is not blank; Nothing or no match
                ' gives an empty collection, with no fallback to defaults.
                If template.Active AndAlso template.Text.Trim <> String.Empty Then active.Add(template)
            Next
            Return active
        End Function

        ''' <summary>The active objects; a list with no active object gives the first default object.</summary>
        Public Function GetActiveObjectsCollection(ByVal problemObjects As TCollection(Of ProblemObject)) As TCollection(Of ProblemObject)
            Dim active As New TCollection(Of ProblemObject)
            If problemObjects IsNot Nothing Then
                For Each item As ProblemObject In problemObjects
                    If item.Active Then active.Add(item)
                Next
            End If
            ' GetDefaultObjects1()(0) is "apple", so a list that is Nothing, empty or all inactive
            ' yields that single object.
            If active.Count = 0 Then active.Add(GetDefaultObjects1()(0))
            Return active
        End Function

        ''' <summary>
        ''' The active names of the gender "male" or "female", or of both for "mixed". A list with no
        ''' such name gives the default ones.
        ''' </summary>
        Public Function GetActiveNamesCollection(ByVal problemNames As TCollection(Of ProblemName), ByVal gender As String) As TCollection(Of ProblemName)
            Dim active As New TCollection(Of ProblemName)
            If problemNames IsNot Nothing Then
                For Each item As ProblemName In problemNames
                    ' "mixed" must be lower case and keeps every active name; other genders match
                    ' ignoring case, e.g. "female" keeps an active "Anna" whose gender is
                    ' "Female".
                    If item.Active AndAlso (gender = "mixed" OrElse String.Equals(item.Gender, gender, StringComparison.OrdinalIgnoreCase)) Then active.Add(item)
                Next
            End If
            ' The defaults are used only when the given list has entries but none match; Nothing
            ' or an empty list returns the empty result. The recursive call finds names for
            ' "male", "female" or "mixed", since every default name is active and both genders
            ' occur.
            If active.Count = 0 AndAlso problemNames IsNot Nothing AndAlso problemNames.Count > 0 Then Return GetActiveNamesCollection(GetDefaultNames(), gender)
            Return active
        End Function

        ''' <summary>Copies of the active shopping items, each with a unit price drawn and rounded to roundTo.</summary>
        Public Function GetActiveShoppingItems(ByVal items As TCollection(Of ConsumerMath.ShoppingItem), ByVal roundTo As String) As TCollection(Of ConsumerMath.ShoppingItem)
            Dim active As New TCollection(Of ConsumerMath.ShoppingItem)
            If items IsNot Nothing Then
                For Each item As ConsumerMath.ShoppingItem In items
                    ' Active items go in as clones, and it is the clones that SetUnitPrice changes
                    ' below.
                    If item.Active Then active.Add(DirectCast(item.Clone, ConsumerMath.ShoppingItem))
                Next
            End If
            ' With no active item the defaults are used; they are built anew on each call, so
            ' pricing them changes no stored list.
            If active.Count = 0 Then active = GetDefaultShoppingItems()
            For Each item As ConsumerMath.ShoppingItem In active
                item.SetUnitPrice(roundTo)
            Next
            Return active
        End Function

        Public Function GetDefaultObjects1() As TCollection(Of ProblemObject)
            ' Singular and plural in pairs, ten objects; GetActiveObjectsCollection depends on
            ' "apple" staying first.
            Return MakeObjects({"apple", "apples", "book", "books", "marble", "marbles", "pencil", "pencils", "stamp", "stamps", "cookie", "cookies", "card", "cards", "shell", "shells", "flower", "flowers", "sticker", "stickers"})
        End Function

        Public Function GetDefaultObjects2() As TCollection(Of ProblemObject)
            ' Built the same way; LoadObjects and the active-objects fallback use only the first
            ' set.
            Return MakeObjects({"box", "boxes", "bag", "bags", "basket", "baskets", "jar", "jars", "shelf", "shelves", "plate", "plates", "bowl", "bowls", "crate", "crates"})
        End Function

        Private Function MakeObjects(ByVal words As String()) As TCollection(Of ProblemObject)
            Dim objects As New TCollection(Of ProblemObject)
            ' Step 2 takes one pair per pass, so the array needs an even length; e.g. 20 words
            ' give 10 objects indexed 0 to 9. Active is not set here.
            For i As Integer = 0 To words.Length - 1 Step 2
                objects.Add(New ProblemObject With {.Index = objects.Count, .Singular = words(i), .Plural = words(i + 1)})
            Next
            Return objects
        End Function

        Public Function GetDefaultNames() As TCollection(Of ProblemName)
            Dim names As New TCollection(Of ProblemName)
            ' Eight male then eight female names, so Index runs 0 to 7 for male and 8 to 15 for
            ' female.
            For Each name As String In {"Adam", "Ben", "Carlos", "David", "Ethan", "Frank", "Juan", "Liam"}
                names.Add(MakeName(names.Count, name, "male"))
            Next
            For Each name As String In {"Anna", "Beth", "Chloe", "Diana", "Emma", "Grace", "Maria", "Sofia"}
                names.Add(MakeName(names.Count, name, "female"))
            Next
            Return names
        End Function

        Private Function MakeName(ByVal index As Integer, ByVal name As String, ByVal gender As String) As ProblemName
            Dim item As New ProblemName
            item.Index = index
            item.Name = name
            item.Gender = gender
            item.Active = True
            ' Called after Gender is set, the same order LoadNames uses.
            item.SetPronouns()
            Return item
        End Function

        Public Function GetDefaultShoppingItems() As TCollection(Of ConsumerMath.ShoppingItem)
            Dim items As New TCollection(Of ConsumerMath.ShoppingItem)
            ' Groups of four values: singular, plural, low price and high price, with D marking
            ' Decimal literals; 32 values give 8 items.
            Dim data As Object() = {"loaf of bread", "loaves of bread", 1D, 4D, "carton of milk", "cartons of milk", 1D, 3D,
                                    "notebook", "notebooks", 1D, 5D, "T-shirt", "T-shirts", 5D, 20D, "pair of socks", "pairs of socks", 2D, 8D,
                                    "box of cereal", "boxes of cereal", 2D, 6D, "basketball", "basketballs", 10D, 30D, "umbrella", "umbrellas", 5D, 15D}
            ' Step 4 reads one group per pass; e.g. i = 12 reads the T-shirt, priced 5 to 20.
            For i As Integer = 0 To data.Length - 1 Step 4
                Dim item As New ConsumerMath.ShoppingItem
                item.Singular = CStr(data(i))
                item.Plural = CStr(data(i + 1))
                item.LowPrice = CDec(data(i + 2))
                item.HighPrice = CDec(data(i + 3))
                item.UnitPrice = item.LowPrice
                ' Unlike MakeObjects, every default item is made active.
                item.Active = True
                items.Add(item)
            Next
            Return items
        End Function

        ''' <summary>Words for 0 to 20 ("zero" for 0); other numbers as digits.</summary>
        Public Function SmallNumToWord(ByVal number As Integer) As String
            ' Zero is answered here, so StringUtilities.NumberToWords gets only 1 to 20 from this
            ' function; e.g. 7 gives its word while 21 and -3 give "21" and "-3".
            If number = 0 Then Return "zero"
            If number > 0 AndAlso number <= 20 Then Return StringUtilities.NumberToWords(number)
            Return CStr(number)
        End Function

        Public Function NumberToWords(ByVal number As Integer) As String
            If number = 0 Then Return "zero"
            ' Every nonzero number, negatives and numbers above 20 included, goes to
            ' StringUtilities.NumberToWords.
            Return StringUtilities.NumberToWords(number)
        End Function

        ''' <summary>
        ''' Replaces the object tags: &lt;os&gt; by the singular and &lt;op&gt; by the plural of the object.
        ''' </summary>
        Public Function InsertObjects(ByVal text As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal numberFormat As NumberFormatType) As String
            text = text.Replace("<os>", singularObject)
            ' String.Replace is ordinal and replaces every occurrence, so "<OS>" in another letter
            ' case stays as it is.
            text = text.Replace("<op>", pluralObject)
            Return text
        End Function

        ''' <summary>
        ''' The first tag that starts with baseTag, with its fixed value, e.g. "&lt;dvs(3/4)&gt;" for
        ''' "&lt;dvs"; empty when the template has none.
        ''' </summary>
        Public Function GetExtendedTagFromTemplate(ByVal baseTag As String, ByVal template As String) As String
            ' Regex.Escape makes baseTag literal; the pattern then needs "(", any text without
            ' ")", and ")>", so for "<dvs" the text "Take <dvs(3/4)> away" gives "<dvs(3/4)>",
            ' while a plain "<dvs>" does not match.
            Dim m As Match = Regex.Match(template, Regex.Escape(baseTag) & "\([^)]*\)>")
            If m.Success Then Return m.Value
            Return String.Empty
        End Function

        ''' <summary>
        ''' The fraction written in an extended tag: "(n/d)", "(w n/d)" or "(w)". Nothing when it
        ''' cannot be read.
        ''' </summary>
        Public Function GetFixedFractionFromTag(ByVal tag As String) As Fractions.Fraction
            ' Group 1 is an optional number followed by spaces, group 2 a number and group 3 an
            ' optional number after "/"; the match is not anchored, so the first such parentheses
            ' in the tag are used.
            Dim m As Match = Regex.Match(tag, "\(\s*(?:(\d+)\s+)?(\d+)\s*(?:/\s*(\d+)\s*)?\)")
            If Not m.Success Then Return Nothing
            If m.Groups(3).Success Then
                Dim denominator As Long = CLng(m.Groups(3).Value)
                ' A zero denominator such as "(3/0)" gives Nothing.
                If denominator = 0 Then Return Nothing
                Dim whole As Long = 0
                If m.Groups(1).Success Then whole = CLng(m.Groups(1).Value)
                ' E.g. "(1 3/4)" passes 3, 4 and 1 to the Fraction constructor, and "(3/4)" passes
                ' 3, 4 and 0.
                Return New Fractions.Fraction(CLng(m.Groups(2).Value), denominator, whole)
            End If
            ' Two numbers without "/", such as "(1 3)", cannot be read and give Nothing.
            If m.Groups(1).Success Then Return Nothing
            ' A single number such as "(5)" passes 0, 1 and 5.
            Return New Fractions.Fraction(0, 1, CLng(m.Groups(2).Value))
        End Function

        Public Function ResetExtendedTagToBaseTag(ByVal tag As String, ByVal baseTag As String, ByVal template As String) As String
            ' Ordinal Replace swaps every occurrence of the full tag for baseTag; e.g. tag
            ' "<dvs(3/4)>" with baseTag "<dvs" turns "<dvs(3/4)>" into "<dvs".
            Return template.Replace(tag, baseTag)
        End Function

    End Module
End Namespace
