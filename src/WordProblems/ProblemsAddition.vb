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

''' <summary>
''' Builds a set of addition word problems: GenerateNewData draws two addends from the configured
''' ranges, picks a template, an object and names for each problem, and stores the results as
''' ProblemsAdditionValueSet entries in ValueSets. CreateExercises then turns each value set into an
''' exercise in Items at the same position. CreateStructure, RefreshStructure and the width methods
''' lay out those exercises and size them to a column. ValueSets and Items are parallel lists, and
''' Shuffle keeps them paired by applying one permutation to both. WriteElement and ReadElement
''' persist the settings and value sets, and SetupAfterOpen rebuilds exercises from the read sets
''' without drawing new numbers.
''' </summary>
Public Class ProblemsAddition
    Inherits WordProblemActivity

#Region " Properties "

#Region " Nonbrowsable "

    ''' <summary>
    ''' Created once in the constructor. Other methods clear and refill this collection rather than
    ''' replacing it, and only Clone assigns a new collection, to the copy.
    ''' </summary>
    Private _valueSets As TCollection(Of ProblemsAdditionValueSet)
    ''' <summary>
    ''' Read-only, so callers can change the contents but cannot swap out the collection that Items
    ''' is kept parallel to.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of ProblemsAdditionValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

#Region " Browsable "

    ''' <summary>
    ''' Each bound is validated on its own against 1 to 9999, so nothing here stops Low from
    ''' exceeding High. GenerateNewData passes each low value through CheckMinValue together with
    ''' its high value before drawing.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property FirstValueRangeHigh As Integer = 9

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property FirstValueRangeLow As Integer = 2

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property SecondValueRangeHigh As Integer = 9

    ''' <summary>
    ''' With the defaults of 2 and 9 for both addends, sums run from 4 to 18.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    <Browsable(True)>
    Public Property SecondValueRangeLow As Integer = 2

    ''' <summary>
    ''' These four labels are the radio choices shown in the grid, and GetProperties sizes that row
    ''' by their count. The chosen value is copied into every value set at generation time.
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"All Numbers as Numerals", "Numbers Less than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words"})>
    <Browsable(True)>
    Public Property NumberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

#End Region

#End Region

#Region " Methods "

#Region " Overridable Methods "

    ''' <summary>
    ''' Builds the property page in this order: base rows from GetInitialProperties, three editor
    ''' buttons, the number format choice, two addend range subcategories, then GetFinalProperties.
    ''' Each row binds to this object by a property name string, so those strings must match the
    ''' property names exactly.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pInitial As PropertyEnumerator = Nothing
        Dim pUppers As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        pInitial = GetInitialProperties(propGrid)

        ' The button rows carry the Refresh tag, while the format and range rows below carry
        ' ExerciseSetGenerate, so the two groups are marked differently. The range values only
        ' reach the problems when GenerateNewData reads them.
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
        ' Row height follows the number of displayed values, which is four labels here, so each
        ' radio button gets its own line.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the formatting for numbers in the problems."

        ' The First Addend rows feed minValue and maxValue in GenerateNewData. The Second Addend
        ' rows feed range2Low and range2High.
        pUppers = propGrid.AppendSubCategory(pInitial, 1, "First Addend")
        p = propGrid.AppendProperty(pUppers, 1, "Range High", Me, "FirstValueRangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Range Low", Me, "FirstValueRangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pUppers = propGrid.AppendSubCategory(pInitial, 1, "Second Addend")
        p = propGrid.AppendProperty(pUppers, 1, "Range High", Me, "SecondValueRangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Range Low", Me, "SecondValueRangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Creates ValueSets before anything can generate or read into it, and sets the element name
    ''' that WriteElement opens.
    ''' </summary>
    Public Sub New()
        _valueSets = New TCollection(Of ProblemsAdditionValueSet)

        ElementName = "WordProblems.ProblemsAddition"

        Name = "Word Problems - Addition"
        Instructions.Text = "Solve."
        ' The title starts out as the activity name.
        Title.Text = Me.Name

        ' Marks the activity as having an answer bank, which EditItem updates after an exercise is
        ' edited.
        HasAnswerBank = True
    End Sub

#End Region

#Region " Other Methods "

    ''' <summary>
    ''' Loads templates, then objects, then names: the three lists that GenerateNewData draws from.
    ''' </summary>
    Public Overrides Sub Load()
        LoadProblemTemplates()
        LoadProblemObjects1()
        LoadProblemNames()
    End Sub
    ''' <summary>
    ''' Falls back to the built-in templates at each failure point: a missing file, a document
    ''' returned as Nothing, a file whose data type is not AdditionProblemTemplates, or a file that
    ''' yields zero templates.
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
                If Not XmlUtilities.DataFileTypeIsMatch(nav, "AdditionProblemTemplates") Then
                    LoadDefaultTemplates()
                Else
                    ProblemTemplates = ProblemUtilities.LoadTemplates(nav)
                    If ProblemTemplates.Count > 0 Then
                        ' The file name without its extension becomes the label on the Edit
                        ' Problem Templates row. For example, MyTemplates.xml shows as
                        ' MyTemplates.
                        TemplatesEditor = Path.GetFileNameWithoutExtension(TemplatesFilePath)
                    Else
                        LoadDefaultTemplates()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub LoadDefaultTemplates()
        ProblemTemplates = ProblemsAdditionUtilities.GetDefaultTemplates()
        TemplatesEditor = "default templates"
        ' File.Exists returns False for an empty path, so later loads go straight to the defaults
        ' until a new path is set.
        TemplatesFilePath = String.Empty
    End Sub
    ''' <summary>
    ''' Draws fresh numbers, rebuilds Items from them and builds their structure, and only then runs
    ''' the base generation step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Used after a document is read. ReadElement has already filled ValueSets, so this rebuilds
    ''' and formats the exercises from the saved values without calling GenerateNewData.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub
    ''' <summary>
    ''' The base refresh runs first. Then every exercise is restyled and remeasured with the current
    ''' Appearance and Numbering settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' For each of NumberOfExercises problems, takes the j-th random template index and object
    ''' index, draws two addends with duplicate retries, then takes two mixed, two male and two
    ''' female names. ValueSets is cleared first, so duplicates are checked only against problems
    ''' from this run.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim minValue As Integer = FirstValueRangeLow
        Dim maxValue As Integer = FirstValueRangeHigh
        Dim range2Low As Integer = SecondValueRangeLow
        Dim range2High As Integer = SecondValueRangeHigh
        ' The value returned by CheckMinValue, given the low and high bounds, becomes the lower
        ' end of each draw.
        minValue = MyMath.Utilities.CheckMinValue(minValue, maxValue)
        range2Low = MyMath.Utilities.CheckMinValue(range2Low, range2High)

        Dim templateList As TCollection(Of WordProblemTemplate) = ProblemUtilities.GetActiveTemplatesCollection(ProblemTemplates)
        ' With no active templates, one safety template is added so that templateList has an entry
        ' for the index lookup below.
        If templateList.Count = 0 Then templateList.Add(ProblemsAdditionUtilities.GetSafetyProblemTemplate())
        ' One template index per exercise, read in order by j.
        Dim templateIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(templateList.Count, NumberOfExercises)
        Dim templateIndex As Integer

        Dim objectList As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects1)
        Dim objectIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(objectList.Count, NumberOfExercises)
        Dim objectIndex As Integer

        ' Mixed names are needed twice per exercise, for Name1 and Name2, hence NumberOfExercises
        ' * 2 indexes.
        Dim nameMixList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        Dim nameMixIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMixList.Count, NumberOfExercises * 2)

        Dim nameMaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
        ' The male and female index arrays are sized at six per exercise, while this loop reads
        ' only two of each per exercise.
        Dim nameMaleIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMaleList.Count, NumberOfExercises * 6)

        Dim nameFemaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
        Dim nameFemaleIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameFemaleList.Count, NumberOfExercises * 6)

        ' These are running positions into the name index arrays. Each advances by two per
        ' exercise, so exercise j reads entries 2j and 2j + 1.
        Dim nameMixIndexCounter As Integer = 0
        Dim nameMaleIndexCounter As Integer = 0
        Dim nameFemaleIndexCounter As Integer = 0
        Dim nameIndex As Integer

        Dim valueSetList As ProblemsAdditionValueSet
        Dim counter As Integer

        ' Reset so that DuplicateCount reflects only this run.
        DuplicateCount = 0
        ValueSets.Clear()
        For j As Integer = 0 To NumberOfExercises - 1
            valueSetList = New ProblemsAdditionValueSet

            templateIndex = CInt(templateIndexes(j))
            valueSetList.ProblemTemplate = templateList(templateIndex).Text

            ' Up to 101 attempts, counter 0 to 100. The first draw that is not a duplicate ends
            ' the loop. If attempt 100 still duplicates an earlier set, DuplicateCount goes up and
            ' that duplicate pair is kept.
            For counter = 0 To 100
                ' Random.Next excludes its upper bound, so the + 1 makes the high value reachable.
                ' With bounds 2 and 9, the addend is one of 2 through 9.
                valueSetList.Value1 = FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                valueSetList.Value2 = FormWorkspace.MyRandom.Next(range2Low, range2High + 1)
                valueSetList.Result = valueSetList.Value1 + valueSetList.Value2
                ' With the 2 to 9 defaults there are 8 × 8 = 64 ordered pairs per template. With
                ' one active template and 70 exercises, at least six problems must end up as
                ' counted duplicates.
                If Not IsDuplicate(valueSetList) Then Exit For
                If counter = 100 Then DuplicateCount += 1
            Next

            ' The format is stored per value set at generation time.
            valueSetList.NumberFormat = NumberFormat

            ' Singular and plural come from the same object entry, so both forms name the same
            ' thing.
            objectIndex = CInt(objectIndexes(j))
            valueSetList.SingularObject = objectList(objectIndex).Singular
            valueSetList.PluralObject = objectList(objectIndex).Plural

            nameIndex = CInt(nameMixIndexes(nameMixIndexCounter))
            valueSetList.Name1 = nameMixList(nameIndex).Name
            nameMixIndexCounter += 1
            nameIndex = CInt(nameMixIndexes(nameMixIndexCounter))
            valueSetList.Name2 = nameMixList(nameIndex).Name
            nameMixIndexCounter += 1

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

            ' Called after every field is filled in. The set is appended afterwards, so
            ' IsDuplicate sees it when checking the next exercise.
            valueSetList.CreateQuestion()
            ValueSets.Add(valueSetList)
        Next

        ' Only ever switched on here; a run with no duplicates leaves ShowDuplicates as it was.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' A set counts as a duplicate only when the template text and both addends match in the same
    ''' order. So 3 + 4 and 4 + 3 differ, as do the same numbers under two different templates. The
    ''' set being tested is not yet in ValueSets, so it cannot match itself.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As ProblemsAdditionValueSet) As Boolean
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
    ''' Rebuilds Items from scratch, with one exercise per value set at the same position.
    ''' ExerciseIndex records that position, and EditItem uses it as the answer bank slot.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim newExercise As ProblemsAdditionExercise

        Items.Clear()
        For i = 0 To ValueSets.Count - 1
            newExercise = New ProblemsAdditionExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)
        Next
    End Sub
    ''' <summary>
    ''' Run after CreateExercises, so that each newly built exercise gets its own structure.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Applies fonts and colors to every exercise before any of them is measured in the second
    ''' pass. Every item must be a ProblemsAdditionExercise, because For Each converts each element
    ''' to that type.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each problem As ProblemsAdditionExercise In Items
            problem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            problem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each problem As ProblemsAdditionExercise In Items
            problem.CalculateDimensions()
        Next
    End Sub
    ''' <summary>
    ''' Finds the widest answer label, then gives every question the column width minus that label
    ''' and 4, minus a further 8 when there is more than one column. For example, column 300 and
    ''' label 40 give 256 with one column and 248 with two. Answer lines are then reset to match.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim answerWidth As Integer
        For Each problem As ProblemsAdditionExercise In Items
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

        For Each problem As ProblemsAdditionExercise In Items
            problem.ReCalculateDimensions(newWidth)
        Next

        SetAnswerLines()
    End Sub
    Public Sub SetAnswerLines()
        ' Each answer line is at least as wide as "99" in the appearance font, or as wide as the
        ' widest answer label if that is wider. Every exercise gets that same width.
        Dim lineWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)
        Dim labelWidth As Integer
        For Each problem As ProblemsAdditionExercise In Items
            labelWidth = problem.AcquireAnswerLabelWidth()
            If (labelWidth > lineWidth) Then lineWidth = labelWidth
        Next
        For Each problem As ProblemsAdditionExercise In Items
            problem.AnswerLineWidth = lineWidth
            problem.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>
    ''' Applies one scrambled order to both ValueSets and Items, so value set k and item k still
    ''' belong together. For example, with the order 2, 0, 1, the old third pair becomes first.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of ProblemsAdditionValueSet)
        Dim newItems As New ItemCollection

        Dim tmpScrambledList As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For k As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(ValueSets(tmpScrambledList(k)))
            newItems.Add(Items(tmpScrambledList(k)))
        Next

        ' The existing collections are emptied and refilled instead of replaced, so anything
        ' already holding them sees the new order.
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As ProblemsAdditionValueSet In newValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exerciseItem As Exercise In newItems
            Items.Add(exerciseItem)
        Next
    End Sub

    ''' <summary>
    ''' Writes the element named by ElementName, its General properties, the base class content,
    ''' then a ValueSets wrapper with one child per value set. ReadElement reads back this same
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As ProblemsAdditionValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Saves settings only, General properties plus base options, without any value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Reads the General properties and base content, then finds the ValueSets element, counting
    ''' the current node as well. It builds one value set from the element children of each child
    ''' element. The sets are appended to ValueSets as they are read, and an empty wrapper adds
    ''' none.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator1.Count = 0 Then Return

        Dim iterator2 As XPathNodeIterator
        Dim valueSet As ProblemsAdditionValueSet
        While iterator1.MoveNext
            valueSet = New ProblemsAdditionValueSet
            iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
            valueSet.ReadXml(iterator2)
            ValueSets.Add(valueSet)
        End While
    End Sub
    ''' <summary>
    ''' Counterpart of WriteOptions: reads settings only, with no value sets.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns False without touching the answer bank for Nothing, a non-exercise item, an exercise
    ''' of another class, or an edit that Edit reports as not made. Otherwise it replaces the answer
    ''' bank entry at the exercise's index with the new solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim ex As ProblemsAdditionExercise = TryCast(item, ProblemsAdditionExercise)
        If ex Is Nothing Then Return False
        If Not ex.Edit() Then Return False

        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
        Return True
    End Function
    Public Overrides Function EditElement1() As Boolean
        ' The editor receives the result of ProblemTemplates.Clone rather than the live
        ' collection, along with the current format, names, objects, file path and both addend
        ' ranges. UpdateProblemTemplates decides the returned result.
        Dim editor As New ProblemsAdditionTemplateEditor(DirectCast(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), NumberFormat, ProblemNames, ProblemObjects1, TemplatesFilePath)
        editor.FirstValueRangeLow = FirstValueRangeLow
        editor.FirstValueRangeHigh = FirstValueRangeHigh
        editor.SecondValueRangeLow = SecondValueRangeLow
        editor.SecondValueRangeHigh = SecondValueRangeHigh
        Return UpdateProblemTemplates(editor)
    End Function
    ''' <summary>
    ''' MemberwiseClone copies fields, so the copy would otherwise share _valueSets. Giving it a
    ''' cloned collection separates the two lists before the base Clone overload finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim f As ProblemsAddition = DirectCast(Me.MemberwiseClone, ProblemsAddition)
        f._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of ProblemsAdditionValueSet))
        f = DirectCast(Me.Clone(f), ProblemsAddition)
        Return f
    End Function

#End Region

End Class

End Namespace
