Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports VisualHint.SmartPropertyGrid

Namespace FractionWordProblems

    ''' <summary>
    ''' Fraction word problems of one operation: two fraction operands with their own settings
    ''' (denominators, lowest terms, cardinal numbers), the answer form, templates, names and objects.
    ''' The operand settings, value sets and exercises are the operation's own types.
    ''' </summary>
    Public MustInherit Class FractionProblemActivity
        Inherits WordProblemActivity

        ''' <summary>
        ''' One value set per exercise, in the same order as Items, because CreateExercises gives
        ''' each exercise its position here as ExerciseIndex. Shuffle and Clone assign a new
        ''' collection to this field, so read it through ValueSets each time rather than keeping the
        ''' reference.
        ''' </summary>
        Private _valueSets As New TCollection(Of Object)
        ''' <summary>
        ''' Callers cannot replace the collection, but GenerateNewData and ReadElement clear it and
        ''' add to it in place.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of Object)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' When True, GenerateNewData gives the second operand the same denominator it drew for the
        ''' first, and Operand2's denominators are not used.
        ''' </summary>
        <PropertyValueDisplayedAs("", "")>
        <Browsable(True)>
        Public Property CommonDenominators As Boolean

        ''' <summary>
        ''' Passed to each value set's CalculateSolution, which reduces the result before choosing
        ''' its form.
        ''' </summary>
        <PropertyValueDisplayedAs("", "")>
        <Browsable(True)>
        Public Property AnswersInLowestTerms As Boolean = True

        ''' <summary>
        ''' Passed to CalculateSolution. When False, results are improper fractions unless they are
        ''' whole numbers or have equal numerator and denominator.
        ''' </summary>
        <PropertyValueDisplayedAs("", "")>
        <Browsable(True)>
        Public Property AnswersAsMixedNumber As Boolean = True

        ''' <summary>The settings objects of the two operands and their captions.</summary>
        Protected MustOverride ReadOnly Property Operand1 As Object
        Protected MustOverride ReadOnly Property Operand2 As Object
        ''' <summary>
        ''' Each caption is passed to its operand's GetProperties, together with the operand's
        ''' settings.
        ''' </summary>
        Protected MustOverride ReadOnly Property Operand1Caption As String
        Protected MustOverride ReadOnly Property Operand2Caption As String
        ''' <summary>File type of the template files, e.g. "FractionDivisionProblemTemplates".</summary>
        Protected MustOverride ReadOnly Property FileType As String
        ''' <summary>
        ''' Passed to FractionTemplateEditor, which returns it as its Caption.
        ''' </summary>
        Protected MustOverride ReadOnly Property TemplatesCaption As String
        ''' <summary>
        ''' Used by LoadProblemTemplates when no template file can be loaded or the file holds no
        ''' templates.
        ''' </summary>
        Protected MustOverride Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
        ''' <summary>
        ''' GenerateNewData adds this template when no template is active, so it can always pick
        ''' one.
        ''' </summary>
        Protected MustOverride Function GetSafetyProblemTemplate() As WordProblemTemplate
        ''' <summary>
        ''' Returns Object, so the code here reaches its members through late binding at run time.
        ''' The object must have ProblemTemplate, Value1, Value2, CalculateSolution, the name and
        ''' object properties, CreateQuestion, ReadXml, WriteXml and Clone.
        ''' </summary>
        Protected MustOverride Function NewValueSet() As Object
        ''' <summary>
        ''' Wraps one value set as an exercise; CreateExercises calls it once per value set.
        ''' </summary>
        Protected MustOverride Function NewExercise(ByVal valueSet As Object) As Exercise
        ''' <summary>The checker that previews a template with these settings; Nothing when there is none.</summary>
        Protected MustOverride Function NewChecker() As ProblemTemplateChecker
        ''' <summary>
        ''' Called by Clone after MemberwiseClone so the copy gets its own operand settings instead
        ''' of the references it shares with the original.
        ''' </summary>
        Protected MustOverride Sub CloneOperands(ByVal copy As FractionProblemActivity)

        ''' <summary>Lets an operation reorder the operands, e.g. so a difference is not negative.</summary>
        Protected Overridable Sub AdjustOperands(ByVal valueSet As Object)
        End Sub

        ''' <summary>
        ''' The activity starts with an answer bank and "Solve." as its instructions.
        ''' </summary>
        Protected Sub New()
            HasAnswerBank = True
            Instructions.Text = "Solve."
        End Sub

        ''' <summary>
        ''' Builds the grid in display order: three editor buttons, three answer checkboxes, each
        ''' operand's own settings, and then the base class's final properties. The buttons are
        ''' tagged Refresh, while the checkboxes are tagged ExerciseSetGenerate.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim pInitial As PropertyEnumerator = GetInitialProperties(propGrid)
            Dim p As PropertyEnumerator

            ' Each button is bound to a string property that names the loaded source.
            ' LoadProblemTemplates sets TemplatesEditor to the file name or to "default
            ' templates".
            p = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement1, "Edit Problem Templates", Me, "TemplatesEditor", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            p.Property.ImageIndex = 0
            p.Property.Tag = PropertyTagEnumeration.Refresh
            p.Property.Comment = "Opens the problem templates editor."
            p = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement2, "Edit Problem Objects", Me, "ObjectsEditor1", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            p.Property.ImageIndex = 1
            p.Property.Tag = PropertyTagEnumeration.Refresh
            p.Property.Comment = "Opens the problem objects editor."
            p = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement3, "Edit Problem Names", Me, "NamesEditor", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            p.Property.ImageIndex = 2
            p.Property.Tag = PropertyTagEnumeration.Refresh
            p.Property.Comment = "Opens the problem names editor."

            ' All three checkboxes go through AppendCheckbox and share its checkbox look and
            ' ExerciseSetGenerate tag.
            AppendCheckbox(propGrid, pInitial, "Common Denominators", "CommonDenominators", "Specifies whether both fractions have the same denominator.")
            AppendCheckbox(propGrid, pInitial, "Answers in Lowest Terms", "AnswersInLowestTerms", "Specifies whether answers are reduced to lowest terms.")
            AppendCheckbox(propGrid, pInitial, "Answers as Mixed Numbers", "AnswersAsMixedNumber", "Specifies whether answers are mixed numbers rather than improper fractions.")

            ' Both operands add their own properties under the same category. The calls are late
            ' bound, so each operand type must provide GetProperties(grid, category, caption).
            Operand1.GetProperties(propGrid, pInitial, Operand1Caption)
            Operand2.GetProperties(propGrid, pInitial, Operand2Caption)

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Every checkbox is appended with property id 2. Only the caption, the bound property name
        ''' and the comment differ.
        ''' </summary>
        Private Sub AppendCheckbox(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator, ByVal caption As String, ByVal propertyName As String, ByVal comment As String)
            Dim p As PropertyEnumerator = propGrid.AppendProperty(category, 2, caption, Me, propertyName, "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New PropertyCheckboxLook
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = comment
        End Sub

        ''' <summary>
        ''' Templates, then objects, then names; the last two are loaded by the base class.
        ''' </summary>
        Public Overrides Sub Load()
            LoadProblemTemplates()
            LoadProblemObjects1()
            LoadProblemNames()
        End Sub

        ''' <summary>
        ''' Falls back to the operation's default templates in four cases: the file is missing, it
        ''' cannot be read, it has another operation's file type, or it holds no templates. On
        ''' fallback TemplatesFilePath is emptied, so it no longer names a file whose templates are
        ''' not in use.
        ''' </summary>
        Private Sub LoadProblemTemplates()
            If File.Exists(TemplatesFilePath) Then
                Dim doc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(TemplatesFilePath)
                If doc IsNot Nothing Then
                    Dim nav As XPathNavigator = doc.CreateNavigator()
                    ' The file type check keeps, for example, a "FractionDivisionProblemTemplates"
                    ' file from being loaded into an addition activity.
                    If XmlUtilities.DataFileTypeIsMatch(nav, FileType) Then
                        ProblemTemplates = ProblemUtilities.LoadTemplates(nav)
                        If ProblemTemplates.Count > 0 Then
                            ' This early return is the only way to skip the fallback below.
                            TemplatesEditor = Path.GetFileNameWithoutExtension(TemplatesFilePath)
                            Return
                        End If
                    End If
                End If
            End If
            ProblemTemplates = GetDefaultTemplates()
            TemplatesEditor = "default templates"
            TemplatesFilePath = String.Empty
        End Sub

        ''' <summary>
        ''' Order matters. CreateExercises builds from the ValueSets that GenerateNewData just
        ''' filled, and CreateStructure needs those exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Does not generate data. The exercises are rebuilt from the value sets ReadElement
        ''' restored, then formatted before the base class lays them out at this width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, then every exercise picks up the current fonts and colors
        ''' and is measured again.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>A random fraction of the operand's denominators, numerator below the denominator, and cardinal number.</summary>
        Private Shared Function NewFraction(ByVal settings As Object, ByVal denominator As Integer) As Fraction
            ' The whole part stays 0 unless the operand uses cardinal numbers. For a range of 1 to
            ' 3, the draw uses RangeHigh + 1 as its bound, so 3 can be chosen.
            Dim whole As Integer = 0
            If settings.CardinalNumbers.UseCardinalNumbers Then
                Dim low As Integer = MyMath.Utilities.CheckMinValue(settings.CardinalNumbers.RangeLow, settings.CardinalNumbers.RangeHigh)
                whole = FormWorkspace.MyRandom.Next(low, settings.CardinalNumbers.RangeHigh + 1)
            End If
            ' The numerator is drawn from 1 up to one below the denominator, so denominator 4
            ' gives 1/4, 2/4 or 3/4. Math.Max keeps the bound at least 2, so a denominator of 1
            ' still yields numerator 1, that is 1/1, instead of an empty range.
            Dim value As New Fraction(FormWorkspace.MyRandom.Next(1, Math.Max(2, denominator)), denominator, whole)
            If settings.LowestTerms Then value.NormalizeNumerator()
            If settings.CardinalNumbers.UseCardinalNumbers Then
                ' ImproperFraction folds the whole part into the numerator and disallows a zero
                ' whole part. StandAlone calls ToStandAloneWholeNumber. Any other display choice
                ' keeps the mixed form built above.
                If settings.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.ImproperFraction Then
                    value.ToImproperFraction()
                    value.AllowCardinalNumberZero = False
                ElseIf settings.CardinalNumbers.DisplayAs = FractionStyleEnumerationExpanded.StandAlone Then
                    value.ToStandAloneWholeNumber()
                End If
            End If
            Return value
        End Function

        Public Overrides Sub GenerateNewData()
            ' Each operand's denominators are spread over a pool of 200 entries. The loop below
            ' picks from each pool by an index from GetRandomCounter200.
            Dim denominators1 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Operand1.Denominators, 200)
            Dim denominators2 As Integer() = MyMath.Utilities.GetRandomIntegerArray(Operand2.Denominators, 200)

            ' If no template is active, the safety template is added, so the random pick below
            ' never draws from an empty list.
            Dim templateList As TCollection(Of WordProblemTemplate) = ProblemUtilities.GetActiveTemplatesCollection(ProblemTemplates)
            If templateList.Count = 0 Then templateList.Add(GetSafetyProblemTemplate())
            Dim objectList As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects1)
            ' Names are filtered into three lists by the keys "mixed", "male" and "female". The
            ' <n>, <nm> and <nf> tags are filled from these lists.
            Dim nameMixList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
            Dim nameMaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
            Dim nameFemaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")

            ' IsDuplicate compares against ValueSets. Clearing it here means only problems from
            ' this run count as duplicates.
            DuplicateCount = 0
            ValueSets.Clear()
            For j As Integer = 0 To NumberOfExercises - 1
                Dim valueSet As Object = NewValueSet()
                ' The template is fixed before the retry loop, so retries change only the
                ' operands.
                valueSet.ProblemTemplate = templateList(FormWorkspace.MyRandom.Next(templateList.Count)).Text
                ' Up to 101 tries, counter 0 through 100. If every try is a duplicate, the draw
                ' from the last try is kept and DuplicateCount goes up by one for that exercise.
                For counter As Integer = 0 To 100
                    Dim d1 As Integer = denominators1(MyMath.Utilities.GetRandomCounter200())
                    Dim d2 As Integer = If(CommonDenominators, d1, denominators2(MyMath.Utilities.GetRandomCounter200()))
                    valueSet.Value1 = NewFraction(Operand1, d1)
                    valueSet.Value2 = NewFraction(Operand2, d2)
                    ' Operands are adjusted before the duplicate check, so the check sees them in
                    ' their final order.
                    AdjustOperands(valueSet)
                    If Not IsDuplicate(valueSet) Then Exit For
                    If counter = 100 Then DuplicateCount += 1
                Next
                ' The solution is calculated once, after the loop, on the operands that were kept.
                ' CreateQuestion later reads the Result it sets.
                valueSet.CalculateSolution(AnswersInLowestTerms, AnswersAsMixedNumber)

                Dim item As ProblemObject = objectList(FormWorkspace.MyRandom.Next(objectList.Count))
                valueSet.SingularObject = item.Singular
                valueSet.PluralObject = item.Plural
                ' Two indexes are drawn from each name list, giving each exercise two mixed names,
                ' two male names and two female names.
                Dim mix As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMixList.Count, 2)
                Dim male As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMaleList.Count, 2)
                Dim female As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameFemaleList.Count, 2)
                valueSet.Name1 = nameMixList(CInt(mix(0))).Name
                valueSet.Name2 = nameMixList(CInt(mix(1))).Name
                valueSet.NameMale1 = nameMaleList(CInt(male(0))).Name
                valueSet.NameMale2 = nameMaleList(CInt(male(1))).Name
                valueSet.NameFemale1 = nameFemaleList(CInt(female(0))).Name
                valueSet.NameFemale2 = nameFemaleList(CInt(female(1))).Name

                ' Comes last because the question text and solution read the template, values,
                ' result, names and objects set above.
                valueSet.CreateQuestion()
                ValueSets.Add(valueSet)
            Next

            ' Only sets the flag when duplicates remain; a run without duplicates leaves it as it
            ' was.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>The same template with the same two operands as an earlier problem of this run.</summary>
        Private Function IsDuplicate(ByVal valueSet As Object) As Boolean
            ' Operands are compared by decimal value, so 1/2 and 2/4 count as the same operand.
            ' The template text must match exactly.
            For Each other As Object In ValueSets
                If other.ProblemTemplate = valueSet.ProblemTemplate AndAlso
                   other.Value1.ToDecimal() = valueSet.Value1.ToDecimal() AndAlso other.Value2.ToDecimal() = valueSet.Value2.ToDecimal() Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Rebuilds Items from scratch. Each exercise's ExerciseIndex is its position, and EditItem
        ''' passes that index to the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            For i As Integer = 0 To ValueSets.Count - 1
                Dim item As Exercise = NewExercise(ValueSets(i))
                item.ExerciseIndex = i
                Items.Add(item)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each exerciseItem As Exercise In Items
                exerciseItem.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Every item gets its font, colors and number first; dimensions are calculated in a second
        ''' pass, after all items are formatted.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each problem As Object In Items
                problem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                problem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each problem As Exercise In Items
                problem.CalculateDimensions()
            Next
        End Sub

        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            ' The solution sits under the problem at the problem's width, so no answer width is taken off.
            Dim newWidth As Integer = columnWidth - 4
            If numberOfItemColumns > 1 Then newWidth -= 8
            For Each problem As Exercise In Items
                problem.ReCalculateDimensions(newWidth)
            Next
            ' Answer lines are set after the recalculation, because SetAnswerLines measures the
            ' answer labels of the resized exercises.
            SetAnswerLines()
        End Sub

        Public Sub SetAnswerLines()
            ' The width starts at the width of "99" in the appearance font and grows to the widest
            ' answer label. Every exercise then gets that one width, so all answer lines match.
            Dim lineWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)
            For Each problem As Exercise In Items
                lineWidth = Math.Max(lineWidth, problem.AcquireAnswerLabelWidth())
            Next
            For Each problem As Exercise In Items
                problem.AnswerLineWidth = lineWidth
                problem.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' The same scrambled order is applied to ValueSets and Items, so each value set stays
        ''' paired with its exercise. This needs both collections to have the same count.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim order As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim newValueSets As New TCollection(Of Object)
            Dim newItems As New List(Of Exercise)
            For k As Integer = 0 To ValueSets.Count - 1
                newValueSets.Add(ValueSets(order(k)))
                newItems.Add(Items(order(k)))
            Next
            _valueSets = newValueSets
            Items.Clear()
            For Each exerciseItem As Exercise In newItems
                Items.Add(exerciseItem)
            Next
        End Sub

        ''' <summary>
        ''' Writes the activity element, its options, and a ValueSets element holding one child per
        ''' value set. ReadElement looks for these names in the same namespace.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = WriteOptions(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As Object In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Section names "General", "Operand1" and "Operand2" must match the ones ReadOptions
        ''' reads.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Operand1.WriteProperties(writer, "Operand1")
            writer = Operand2.WriteProperties(writer, "Operand2")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Options are read first, then one value set is created per child element of the first
        ''' ValueSets element found. For the value sets shown here, ReadXml restores only the
        ''' problem text and solution.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            ReadOptions(iterator)
            ' The search includes the current node itself. If no ValueSets element is found, only
            ' the options are restored.
            Dim sets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            If Not sets.MoveNext() Then Return
            sets = sets.Current.SelectChildren(XPathNodeType.Element)
            While sets.MoveNext()
                Dim valueSet As Object = NewValueSet()
                ' Select(".") followed by MoveNext gives an iterator positioned on this one
                ' element, which is what ReadXml reads through Current.
                Dim one As XPathNodeIterator = sets.Current.Select(".")
                one.MoveNext()
                valueSet.ReadXml(one)
                ValueSets.Add(valueSet)
            End While
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            Operand1.ReadProperties(iterator, "Operand1")
            Operand2.ReadProperties(iterator, "Operand2")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Only exercise items are edited. After a successful edit, the answer bank entry at the
        ''' exercise's index is replaced with its new solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
            Dim ex As Exercise = TryCast(item, Exercise)
            If ex Is Nothing OrElse Not ex.Edit() Then Return False
            AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
            Return True
        End Function

        Public Overrides Function EditElement1() As Boolean
            ' The editor gets a clone of the templates, so its changes reach the activity only
            ' through UpdateProblemTemplates. NewChecker is passed as a delegate, so a new checker
            ' is made for each check.
            Dim editor As New FractionTemplateEditor(TemplatesCaption, FileType, DirectCast(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), ProblemNames, ProblemObjects1, TemplatesFilePath, AddressOf NewChecker)
            Return UpdateProblemTemplates(editor)
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references, so the copy gets a new collection of cloned value
            ' sets and its own operands before the Clone(f) overload completes it.
            Dim f As FractionProblemActivity = DirectCast(Me.MemberwiseClone, FractionProblemActivity)
            f._valueSets = New TCollection(Of Object)
            For Each valueSet As Object In ValueSets
                f._valueSets.Add(valueSet.Clone())
            Next
            CloneOperands(f)
            Return Me.Clone(f)
        End Function
    End Class

    ''' <summary>Template editor of the fraction word problems; Check Template uses the activity's checker.</summary>
    Public Class FractionTemplateEditor
        Inherits TemplateGridEditor

        Private ReadOnly _caption As String
        Private ReadOnly _fileType As String
        Private ReadOnly _newChecker As Func(Of ProblemTemplateChecker)

        ''' <summary>
        ''' Names and objects are stored in the base properties that CheckTemplate hands to the
        ''' checker.
        ''' </summary>
        Public Sub New(ByVal caption As String, ByVal fileType As String, ByVal templates As TCollection(Of WordProblemTemplate), ByVal names As TCollection(Of ProblemName),
                       ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String, ByVal newChecker As Func(Of ProblemTemplateChecker))
            MyBase.New(templates, filePath)
            _caption = caption
            _fileType = fileType
            _newChecker = newChecker
            ProblemNames = names
            ProblemObjects = objects
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return _caption
            End Get
        End Property

        Protected Overrides ReadOnly Property FileType As String
            Get
                Return _fileType
            End Get
        End Property

        ''' <summary>
        ''' A new checker is made for each check. When the activity supplies none, an info message
        ''' is shown instead. Using disposes the checker once its dialog closes.
        ''' </summary>
        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Dim checker As Global.ZallaLor.MathResourceStudio7.ProblemTemplateChecker = _newChecker()
            If checker Is Nothing Then
                Utilities.ShowInfoMessage(Me, "There is no preview for these templates.")
                Return
            End If
            Using checker
                checker.TemplateText = template
                checker.ProblemNames = ProblemNames
                checker.ProblemObjects1 = ProblemObjects
                checker.ShowDialog(Me)
            End Using
        End Sub
    End Class

    Public Class ProblemsAddition
        Inherits FractionProblemActivity

        ''' <summary>
        ''' These are settable so CloneOperands can give a copy its own addends.
        ''' </summary>
        Public Property Addend1 As New FractionsAdditionAddend
        Public Property Addend2 As New FractionsAdditionAddend

        Public Sub New()
            ' WriteElement uses ElementName as the name of the activity's start element.
            ElementName = "FractionWordProblems.ProblemsAddition"
            Name = "Word Problems - Fractions Addition"
            Title.Text = Name
        End Sub

        Protected Overrides ReadOnly Property Operand1 As Object
            Get
                Return Addend1
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2 As Object
            Get
                Return Addend2
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand1Caption As String
            Get
                Return "Addend 1"
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2Caption As String
            Get
                Return "Addend 2"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "FractionAdditionProblemTemplates"
            End Get
        End Property
        Protected Overrides ReadOnly Property TemplatesCaption As String
            Get
                Return "Fraction Addition Problem Templates"
            End Get
        End Property
        Protected Overrides Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemsAdditionUtilities.GetDefaultTemplates()
        End Function
        Protected Overrides Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemsAdditionUtilities.GetSafetyProblemTemplate()
        End Function
        Protected Overrides Function NewValueSet() As Object
            Return New ProblemsAdditionValueSet
        End Function
        Protected Overrides Function NewExercise(ByVal valueSet As Object) As Exercise
            Return New ProblemsAdditionExercise(DirectCast(valueSet, ProblemsAdditionValueSet))
        End Function
        ''' <summary>
        ''' Addition has no checker, so CheckTemplate shows the "no preview" message.
        ''' </summary>
        Protected Overrides Function NewChecker() As ProblemTemplateChecker
            Return Nothing
        End Function
        Protected Overrides Sub CloneOperands(ByVal copy As FractionProblemActivity)
            DirectCast(copy, ProblemsAddition).Addend1 = DirectCast(Addend1.Clone, FractionsAdditionAddend)
            DirectCast(copy, ProblemsAddition).Addend2 = DirectCast(Addend2.Clone, FractionsAdditionAddend)
        End Sub
    End Class

End Namespace
