' Builds division word problems in which a divisor and a quotient are drawn from two configurable
' ranges, and their product becomes the dividend. Load fills the template, object and name lists.
' GenerateNewData turns them into one ProblemsDivisionValueSet per exercise and stores the sets in
' ValueSets. CreateExercises wraps each set in an exercise in Items, and CreateStructure and
' RefreshStructure then lay those exercises out. ValueSets and Items are kept aligned by position,
' and ValueSets is what WriteElement saves and ReadElement restores. After a file is opened,
' SetupAfterOpen rebuilds the exercises from those restored sets without drawing new numbers.
Imports System.ComponentModel
Imports System.IO

Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Diagnostics
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Extensions
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace WordProblems

Public Class ProblemsDivision
    Inherits WordProblemActivity

#Region " Properties "

#Region " Nonbrowsable "

    ''' <summary>
    ''' Holds the generated numbers, template text, objects and names for each exercise, in exercise
    ''' order; it is the source for Items and for the saved XML.
    ''' </summary>
    Private _valueSets As TCollection(Of ProblemsDivisionValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of ProblemsDivisionValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

#Region " Browsable "

    ''' <summary>Gets or sets the high end of the divisor value range.</summary>
    ''' <remarks>Valid values: 1 to 9999.</remarks>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property DivisorValueRangeHigh As Integer = 9

    ''' <summary>Gets or sets the low end of the divisor value range.</summary>
    ''' <remarks>Valid values: 1 to 9999.</remarks>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property DivisorValueRangeLow As Integer = 2

    ''' <summary>Gets or sets the high end of the quotient value range.</summary>
    ''' <remarks>Valid values: 1 to 9999.</remarks>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property QuotientValueRangeHigh As Integer = 9

    ''' <summary>Gets or sets the low end of the quotient value range.</summary>
    ''' <remarks>Valid values: 1 to 9999.</remarks>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property QuotientValueRangeLow As Integer = 2


    ''' <summary>
    ''' Supplies the radio-button captions for NumberFormatType; the default shows numbers below ten
    ''' as words.
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"All Numbers as Numerals", "Numbers Less than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words"})>
    <Browsable(True)>
    Public Property NumberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

#End Region

#End Region

#Region " Methods "

#Region " Overridable Methods "

    ''' <summary>
    ''' Fills the property grid: the shared leading properties come first, then three edit buttons,
    ''' the number format, and the Divisor and Quotient range subcategories, then the shared
    ''' trailing properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pInitial As PropertyEnumerator = Nothing
        Dim pUppers As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        pInitial = GetInitialProperties(propGrid)

        ' Each edit button is bound to a string property (TemplatesEditor, ObjectsEditor1,
        ' NamesEditor), so its text shows the current source, such as a file name or "default
        ' templates", and it is tagged Refresh rather than ExerciseSetGenerate.
        pUppers = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement1, "Edit Problem Templates", Me, "TemplatesEditor", "")
        pUppers.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pUppers.Property.ImageIndex = 0
        pUppers.Property.Tag = PropertyTagEnumeration.Refresh
        pUppers.Property.Comment = "Opens the problem templates editor."

        pUppers = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement2, "Edit Problem Objects", Me, "ObjectsEditor1", "")
        pUppers.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pUppers.Property.ImageIndex = 1
        pUppers.Property.Tag = PropertyTagEnumeration.Refresh
        pUppers.Property.Comment = "Opens the problem objects editor."

        pUppers = propGrid.AppendProperty(pInitial, PropertyIdEnumeration.ButtonEditElement3, "Edit Problem Names", Me, "NamesEditor", "")
        pUppers.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pUppers.Property.ImageIndex = 2
        pUppers.Property.Tag = PropertyTagEnumeration.Refresh
        pUppers.Property.Comment = "Opens the problem names editor."

        p = propGrid.AppendProperty(pInitial, 3, "Number Format", Me, "NumberFormat", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed values so that every radio option is
        ' visible; with the four captions above, the row is four rows tall.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        ' Tagged ExerciseSetGenerate because a changed format only reaches the problems when the
        ' value sets are built again.
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the formatting for numbers in the problems."

        pUppers = propGrid.AppendSubCategory(pInitial, 1, "Divisor")
        p = propGrid.AppendProperty(pUppers, 1, "Range High", Me, "DivisorValueRangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Range Low", Me, "DivisorValueRangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pUppers = propGrid.AppendSubCategory(pInitial, 1, "Quotient")
        p = propGrid.AppendProperty(pUppers, 1, "Range High", Me, "QuotientValueRangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Range Low", Me, "QuotientValueRangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#End Region

#Region " Constructors "

    Public Sub New()
        _valueSets = New TCollection(Of ProblemsDivisionValueSet)

        ElementName = "WordProblems.ProblemsDivision"

        Name = "Word Problems - Division"
        Instructions.Text = "Solve."
        Title.Text = Me.Name

        HasAnswerBank = True
    End Sub

#End Region

#Region " Other Methods "

    ''' <summary>
    ''' Loads templates, then problem objects, then names; GenerateNewData needs all three lists.
    ''' </summary>
    Public Overrides Sub Load()
        LoadProblemTemplates()
        LoadProblemObjects1()
        LoadProblemNames()
    End Sub
    ''' <summary>
    ''' Falls back to the built-in templates in four cases: the file is missing, the document cannot
    ''' be read, the data file type is not DivisionProblemTemplates, or the file yields no
    ''' templates. Otherwise the editor button shows the file name without its extension.
    ''' </summary>
    Private Sub LoadProblemTemplates()
        If Not File.Exists(TemplatesFilePath) Then
            LoadDefaultTemplates()
        Else
            Dim doc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(TemplatesFilePath)
            If doc Is Nothing Then
                LoadDefaultTemplates()
            Else
                Dim nav As XPathNavigator = doc.CreateNavigator()
                If Not XmlUtilities.DataFileTypeIsMatch(nav, "DivisionProblemTemplates") Then
                    LoadDefaultTemplates()
                Else
                    ProblemTemplates = ProblemUtilities.LoadTemplates(nav)
                    If ProblemTemplates.Count > 0 Then
                        TemplatesEditor = Path.GetFileNameWithoutExtension(TemplatesFilePath)
                    Else
                        LoadDefaultTemplates()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub LoadDefaultTemplates()
        ProblemTemplates = ProblemsDivisionUtilities.GetDefaultTemplates()
        TemplatesEditor = "default templates"
        ' Clears the path so that later saves or edits do not point at a file whose templates were
        ' not used.
        TemplatesFilePath = String.Empty
    End Sub
    ''' <summary>
    ''' The order matters: new value sets must exist before exercises are built from them, and
    ''' exercises must exist before their structure is created.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' ValueSets has already been restored by ReadElement, so no new data is generated; the
    ''' exercises are rebuilt from the saved sets and formatted before the base class sizes them to
    ''' the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Draws a divisor (Value1) and a quotient (Result) and multiplies them to get the dividend
    ''' (Value2), so every problem divides evenly. For example, divisor 4 and quotient 7 give 28 ÷ 4
    ''' = 7. At the 9999 maximums the product is 99,980,001, which fits in an Integer.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim minValue As Integer = DivisorValueRangeLow
        Dim maxValue As Integer = DivisorValueRangeHigh
        Dim range2Low As Integer = QuotientValueRangeLow
        Dim range2High As Integer = QuotientValueRangeHigh
        ' Each low bound is passed through CheckMinValue against its high bound before Random.Next
        ' uses the pair.
        minValue = MyMath.Utilities.CheckMinValue(minValue, maxValue)
        range2Low = MyMath.Utilities.CheckMinValue(range2Low, range2High)

        Dim templateList As TCollection(Of WordProblemTemplate) = ProblemUtilities.GetActiveTemplatesCollection(ProblemTemplates)
        ' A fallback template is added when none is active, so templateIndexes always has an entry
        ' to pick.
        If templateList.Count = 0 Then templateList.Add(ProblemsDivisionUtilities.GetSafetyProblemTemplate())
        ' One random template index is taken per exercise; the object and name lists below are
        ' indexed the same way.
        Dim templateIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(templateList.Count, NumberOfExercises)
        Dim templateIndex As Integer


        Dim objectList As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects1)
        Dim objectIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(objectList.Count, NumberOfExercises)
        Dim objectIndex As Integer


        Dim nameMixList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        ' Each exercise uses two mixed names, so 2 × NumberOfExercises indexes are drawn and read
        ' through a running counter.
        Dim nameMixIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMixList.Count, NumberOfExercises * 2)

        Dim nameMaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
        Dim nameMaleIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMaleList.Count, NumberOfExercises * 6)

        Dim nameFemaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
        Dim nameFemaleIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameFemaleList.Count, NumberOfExercises * 6)


        Dim nameMixIndexCounter As Integer = 0
        Dim nameMaleIndexCounter As Integer = 0
        Dim nameFemaleIndexCounter As Integer = 0
        Dim nameIndex As Integer

        Dim valueSetList As ProblemsDivisionValueSet
        Dim counter As Integer

        ' The counters and ValueSets are reset so that duplicate checks compare only against sets
        ' from this run.
        DuplicateCount = 0
        ValueSets.Clear()
        For j As Integer = 0 To NumberOfExercises - 1
            valueSetList = New ProblemsDivisionValueSet

            templateIndex = CInt(templateIndexes(j))
            valueSetList.ProblemTemplate = templateList(templateIndex).Text

            ' Allows up to 101 draws to find a set that is not a duplicate. If the last draw
            ' (counter 100) is still a duplicate, it is kept and counted in DuplicateCount.
            For counter = 0 To 100
                ' Random.Next excludes its upper bound, so the + 1 includes the high value; with
                ' the defaults this is Next(2, 10), which yields 2 through 9.
                valueSetList.Value1 = FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                valueSetList.Result = FormWorkspace.MyRandom.Next(range2Low, range2High + 1)
                valueSetList.Value2 = valueSetList.Value1 * valueSetList.Result
                If Not IsDuplicate(valueSetList) Then Exit For
                If counter = 100 Then DuplicateCount += 1
            Next

            valueSetList.NumberFormat = NumberFormat

            objectIndex = CInt(objectIndexes(j))
            valueSetList.SingularObject = objectList(objectIndex).Singular
            valueSetList.PluralObject = objectList(objectIndex).Plural

            ' Name1 and Name2 come from consecutive entries of the mixed list; the counter
            ' advances by two per exercise.
            nameIndex = CInt(nameMixIndexes(nameMixIndexCounter))
            valueSetList.Name1 = nameMixList(nameIndex).Name
            nameMixIndexCounter += 1
            nameIndex = CInt(nameMixIndexes(nameMixIndexCounter))
            valueSetList.Name2 = nameMixList(nameIndex).Name
            nameMixIndexCounter += 1

            ' The male and female names follow the same pattern, taking two of each per exercise.
            nameIndex = CInt(nameMaleIndexes(nameMaleIndexCounter))
            valueSetList.NameMale1 = nameMaleList(nameIndex).Name
            nameMaleIndexCounter += 1
            nameIndex = CInt(nameMaleIndexes(nameMaleIndexCounter))
            valueSetList.NameMale2 = nameMaleList(nameIndex).Name
            nameMaleIndexCounter += 1

            nameIndex = CInt(nameFemaleIndexes(nameFemaleIndexCounter))
            valueSetList.NameFemale1 = nameFemaleList(nameIndex).Name
            nameFemaleIndexCounter += 1
            nameIndex = CInt(nameFemaleIndexes(nameFemaleIndexCounter))
            valueSetList.NameFemale2 = nameFemaleList(nameIndex).Name
            nameFemaleIndexCounter += 1

            ' The question text is built once every field it may substitute has been set.
            valueSetList.CreateQuestion()
            ValueSets.Add(valueSetList)
        Next

        ' ShowDuplicates is switched on only when at least one exercise kept a duplicate.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Treats two sets as duplicates when they share template text, divisor and dividend; because
    ''' the dividend is divisor × quotient, the quotient matches too. Only sets already added to
    ''' ValueSets are compared.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As ProblemsDivisionValueSet) As Boolean
        For j As Integer = 0 To ValueSets.Count - 1
            If ValueSets(j).ProblemTemplate = valueSet.ProblemTemplate Then
                If ValueSets(j).Value1 = valueSet.Value1 Then
                    If ValueSets(j).Value2 = valueSet.Value2 Then Return True
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per value set, and stores the set's position
    ''' as ExerciseIndex so the answer bank can be addressed by it.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim newExercise As ProblemsDivisionExercise

        Items.Clear()
        For i = 0 To ValueSets.Count - 1
            newExercise = New ProblemsDivisionExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)
        Next
    End Sub
    Public Sub CreateStructure()
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Font, colour and numbering are applied to every exercise first, and dimensions are
    ''' calculated in a second pass once all formatting is in place.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each problem As ProblemsDivisionExercise In Items
            problem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            problem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each problem As ProblemsDivisionExercise In Items
            problem.CalculateDimensions()
        Next
    End Sub
    ''' <summary>
    ''' Finds the widest answer label and gives the question text the remaining width. For example,
    ''' with a column width of 300 and an answer width of 40, one column yields 256, and several
    ''' columns yield 248 because of the extra 8.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim answerWidth As Integer
        For Each problem As ProblemsDivisionExercise In Items
            If (problem.AcquireAnswerLabelWidth() > answerWidth) Then
                answerWidth = problem.AcquireAnswerLabelWidth()
            End If
        Next

        Dim newWidth As Integer
        If (numberOfItemColumns > 1) Then
            newWidth = columnWidth - answerWidth - 4 - 8
        Else
            newWidth = columnWidth - answerWidth - 4
        End If

        For Each problem As ProblemsDivisionExercise In Items
            problem.ReCalculateDimensions(newWidth)
        Next

        ' The answer lines are reset after resizing so that they match the labels' current widths.
        SetAnswerLines()
    End Sub
    ''' <summary>
    ''' Gives every exercise the same answer line width: at least the width of "99" in the problem
    ''' font, widened to the widest answer label.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim lineWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)
        Dim labelWidth As Integer
        For Each problem As ProblemsDivisionExercise In Items
            labelWidth = problem.AcquireAnswerLabelWidth()
            If (labelWidth > lineWidth) Then lineWidth = labelWidth
        Next
        For Each problem As ProblemsDivisionExercise In Items
            problem.AnswerLineWidth = lineWidth
            problem.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>
    ''' Applies one scrambled order to both ValueSets and Items so that each value set stays paired
    ''' with its exercise. Both are copied into new collections before clearing, because the loop
    ''' reads from the originals.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of ProblemsDivisionValueSet)
        Dim newItems As New ItemCollection

        Dim tmpScrambledList As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For k As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(ValueSets(tmpScrambledList(k)))
            newItems.Add(Items(tmpScrambledList(k)))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As ProblemsDivisionValueSet In newValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exerciseItem As Exercise In newItems
            Items.Add(exerciseItem)
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The element holds the General properties, then the base class content, then a ValueSets
        ' child with one entry per set; ReadElement expects this layout.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As ProblemsDivisionValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Saves only the settings, not the generated value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Mirrors WriteElement: it reads the General properties and the base content, then the first
    ''' ValueSets descendant. Each element child of that node is handed to a new set's ReadXml as an
    ''' iterator over its own child elements, and the set is appended to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        ' When the ValueSets node has no children, the method returns with ValueSets left
        ' unchanged.
        If iterator1.Count = 0 Then Return

        Dim iterator2 As XPathNodeIterator
        Dim valueSet As ProblemsDivisionValueSet
        While iterator1.MoveNext
            valueSet = New ProblemsDivisionValueSet
            iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
            valueSet.ReadXml(iterator2)
            ValueSets.Add(valueSet)
        End While
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is one of these exercises and its own editor reports a
    ''' change; the answer bank entry at its ExerciseIndex is then replaced with the new solution
    ''' text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim ex As ProblemsDivisionExercise = TryCast(item, ProblemsDivisionExercise)
        If ex Is Nothing Then Return False
        If Not ex.Edit() Then Return False

        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
        Return True
    End Function
    Public Overrides Function EditElement1() As Boolean
        ' The editor receives a clone of the template collection, so its changes do not alter
        ' ProblemTemplates directly. The divisor range is passed as the first range and the
        ' quotient range as the second.
        Dim editor As New ProblemsDivisionTemplateEditor(DirectCast(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), NumberFormat, ProblemNames, ProblemObjects1, TemplatesFilePath)
        editor.FirstValueRangeLow = DivisorValueRangeLow
        editor.FirstValueRangeHigh = DivisorValueRangeHigh
        editor.SecondValueRangeLow = QuotientValueRangeLow
        editor.SecondValueRangeHigh = QuotientValueRangeHigh
        Return UpdateProblemTemplates(editor)
    End Function
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the _valueSets reference, so it is replaced with the result of
        ' cloning the collection before the copy is passed to the Clone(f) overload.
        Dim f As ProblemsDivision = DirectCast(Me.MemberwiseClone, ProblemsDivision)
        f._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of ProblemsDivisionValueSet))
        f = DirectCast(Me.Clone(f), ProblemsDivision)
        Return f
    End Function

#End Region

End Class

End Namespace
