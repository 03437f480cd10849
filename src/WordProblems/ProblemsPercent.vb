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
''' Builds and stores percent word problems: each entry in ValueSets holds the numbers and wording
''' for one exercise, and Items holds the exercises built from them in the same order. Generation,
''' shuffling, saving and loading all work through ValueSets first and then rebuild or reorder Items
''' to match.
''' </summary>
Public Class ProblemsPercent
    Inherits WordProblemActivity

#Region " Properties "

#Region " Nonbrowsable "

    ''' <summary>
    ''' One value set per exercise. CreateExercises builds Items from this list by position, and
    ''' Shuffle reorders both lists with one scrambled index list, so ValueSets(k) and Items(k) keep
    ''' describing the same problem.
    ''' </summary>
    Private _valueSets As TCollection(Of ProblemsPercentValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of ProblemsPercentValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

#Region " Browsable "

    ''' <summary>
    ''' Upper bound for the whole-number part of each value. GenerateNewData passes the low bound
    ''' through CheckMinValue with this high bound before any draw, and builds the digit ranges from
    ''' the pair.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)>
    <Browsable(True)>
    Public Property ValueRangeHigh As Integer = 200

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)>
    <Browsable(True)>
    Public Property ValueRangeLow As Integer = 20

    ''' <summary>
    ''' Held as text and turned into decimal multipliers by AcquireDecimalMultipliers. One
    ''' multiplier is picked at random for each problem and scales the drawn whole number.
    ''' </summary>
    <Browsable(True)>
    Public Property Decimals As String = "0"

    ''' <summary>
    ''' When set, each drawn value goes through RoundToHighestValue before it is scaled by the
    ''' decimal multiplier.
    ''' </summary>
    <Browsable(True)>
    Public Property Round As Boolean

    ''' <summary>
    ''' Governs only how values are drawn. Percents are always drawn with the Balanced distribution,
    ''' whatever this property says.
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
    <Browsable(True)>
    Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Balanced

    ''' <summary>
    ''' Upper bound of the whole percent drawn. The low bound is checked against it with
    ''' CheckMinValue before the percent pool is built.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    <Browsable(True)>
    Public Property PercentRangeHigh As Integer = 50

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    <Browsable(True)>
    Public Property PercentRangeLow As Integer = 5

    ''' <summary>
    ''' Same role as Decimals, but its multipliers scale the drawn percent.
    ''' </summary>
    <Browsable(True)>
    Public Property PercentDecimals As String = "0"

    ''' <summary>
    ''' When set, GenerateNewData redraws value and percent until the percent-of-value has no
    ''' fractional part, giving up after 1001 draws.
    ''' </summary>
    <Browsable(True)>
    Public Property FavorNonFractionalAnswers As Boolean = True

#End Region

#End Region

#Region " Methods "

#Region " Overridable Methods "

    ''' <summary>
    ''' Fills the property grid. Every item hangs off the category returned by GetInitialProperties,
    ''' and GetFinalProperties runs last. Settings that change the numbers are tagged
    ''' ExerciseSetGenerate, while the three editor buttons are tagged Refresh and bound to the
    ''' TemplatesEditor, ObjectsEditor1 and NamesEditor properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pInitial As PropertyEnumerator = Nothing
        Dim pUppers As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        pInitial = GetInitialProperties(propGrid)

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

        p = propGrid.AppendProperty(pInitial, 3, "Favor Whole Number Answers", Me, "FavorNonFractionalAnswers", "")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Prefers values whose percent part is a whole number."

        pUppers = propGrid.AppendSubCategory(pInitial, 1, "Value")
        p = propGrid.AppendProperty(pUppers, 1, "Range High", Me, "ValueRangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 999999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Range Low", Me, "ValueRangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 999999."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Decimals", Me, "Decimals", "")
        p.Property.Comment = "Sets the decimal places of the values."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Round", Me, "Round", "")
        p.Property.Comment = "Rounds the values to their highest place."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Distribution", Me, "Distribution", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives the radio list one row per displayed name. With the two names "Normal" and
        ' "Balanced", the row is two lines high.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Sets how the values spread over the range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pUppers = propGrid.AppendSubCategory(pInitial, 1, "Percent")
        p = propGrid.AppendProperty(pUppers, 1, "Range High", Me, "PercentRangeHigh", "")
        p.Property.Comment = "Sets the high end of the percent range. Valid values: 1 to 100."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Range Low", Me, "PercentRangeLow", "")
        p.Property.Comment = "Sets the low end of the percent range. Valid values: 1 to 100."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(pUppers, 1, "Decimals", Me, "PercentDecimals", "")
        p.Property.Comment = "Sets the decimal places of the percents."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The collection is created first because every other method reads ValueSets without a null
    ''' check.
    ''' </summary>
    Public Sub New()
        _valueSets = New TCollection(Of ProblemsPercentValueSet)

        ElementName = "WordProblems.ProblemsPercent"

        Name = "Word Problems - Percent"
        Instructions.Text = "Solve."
        Title.Text = Me.Name

        ' Turns on the answer bank, which EditItem keeps up to date after a single exercise is
        ' edited.
        HasAnswerBank = True
    End Sub

#End Region

#Region " Other Methods "

    ''' <summary>
    ''' Templates, objects and names must all be loaded before GenerateNewData, which picks from the
    ''' active entries of each list.
    ''' </summary>
    Public Overrides Sub Load()
        LoadProblemTemplates()
        LoadProblemObjects1()
        LoadProblemNames()
    End Sub
    ''' <summary>
    ''' Falls back to the default templates in four cases: the file is missing, it can't be read,
    ''' its data file type isn't PercentProblemTemplates, or it yields no templates. A file is only
    ''' kept when all four checks pass.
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
                If Not XmlUtilities.DataFileTypeIsMatch(nav, "PercentProblemTemplates") Then
                    LoadDefaultTemplates()
                Else
                    ProblemTemplates = ProblemUtilities.LoadTemplates2(nav)
                    If ProblemTemplates.Count > 0 Then
                        ' The editor label shows the file name without its extension, e.g.
                        ' "MyPercents" for a file named MyPercents.xml.
                        TemplatesEditor = Path.GetFileNameWithoutExtension(TemplatesFilePath)
                    Else
                        LoadDefaultTemplates()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clearing the path keeps the built-in templates from being tied to a file that failed to
    ''' load.
    ''' </summary>
    Private Sub LoadDefaultTemplates()
        ProblemTemplates = ProblemsPercentUtilities.GetDefaultTemplates()
        TemplatesEditor = "default templates"
        TemplatesFilePath = String.Empty
    End Sub
    ''' <summary>
    ''' Order matters: new value sets first, then exercises built from them, then each exercise's
    ''' structure, and only then the base step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Nothing is regenerated here. The value sets read by ReadElement are turned back into
    ''' exercises, and their layout is then refreshed to the current appearance.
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
    ''' Draws one value set per exercise. Templates, objects and names are each picked through a
    ''' random index array with NumberOfExercises entries, while value and percent are drawn in two
    ''' nested retry loops. The outer loop avoids duplicates and the inner loop favors whole-number
    ''' answers.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueLow As Integer = MyMath.Utilities.CheckMinValue(ValueRangeLow, ValueRangeHigh)
        Dim percentLow As Integer = MyMath.Utilities.CheckMinValue(PercentRangeLow, PercentRangeHigh)
        Dim percentMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(PercentDecimals, 100)
        Dim valueMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)
        Dim ranges As TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(valueLow, ValueRangeHigh)
        ' The percent pool, the value multipliers and the percent multipliers are all indexed with
        ' GetRandomCounter100.
        Dim percentArray() As Integer = MyMath.Utilities.AcquirePercentValues(percentLow, PercentRangeHigh, DistributionEnumeration.Balanced)

        Dim templateList As TCollection(Of WordProblemTemplate) = ProblemsPercentUtilities.GetActiveTemplatesCollection(ProblemTemplates)
        ' A single fallback template keeps the lookup by templateIndexes working even when the
        ' user has switched off every template.
        If templateList.Count = 0 Then templateList.Add(ProblemsPercentUtilities.GetSafetyProblemTemplate())
        Dim templateIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(templateList.Count, NumberOfExercises)
        Dim objectList As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects1)
        Dim objectIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(objectList.Count, NumberOfExercises)
        Dim nameMixList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
        Dim nameMixIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMixList.Count, NumberOfExercises)
        Dim nameMaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
        Dim nameMaleIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameMaleList.Count, NumberOfExercises)
        Dim nameFemaleList As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
        Dim nameFemaleIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(nameFemaleList.Count, NumberOfExercises)

        Dim valueSetList As ProblemsPercentValueSet
        Dim template As WordProblemTemplate

        ' DuplicateCount counts only those exercises that stayed duplicates after every outer
        ' retry.
        DuplicateCount = 0
        ValueSets.Clear()
        For j As Integer = 0 To NumberOfExercises - 1
            valueSetList = New ProblemsPercentValueSet
            template = templateList(CInt(templateIndexes(j)))
            valueSetList.ProblemTemplate = template.Text
            valueSetList.SolveFor = template.SolveFor

            ' Up to 101 attempts to find a set not yet in ValueSets. If attempt 100 is still a
            ' duplicate, it is counted and kept anyway.
            For counter As Integer = 0 To 100
                ' With FavorNonFractionalAnswers off, the first draw is accepted. Otherwise draws
                ' repeat until the answer is whole, and if none is whole after 1001 draws the last
                ' one stands.
                For favor As Integer = 0 To 1000
                    Dim value As Long = MyMath.Utilities.GetRandomLong(valueLow, ValueRangeHigh, Distribution, ranges)
                    If Round Then value = MyMath.Utilities.RoundToHighestValue(value)
                    valueSetList.Value = value * valueMultipliers(MyMath.Utilities.GetRandomCounter100)
                    valueSetList.Percent = percentArray(MyMath.Utilities.GetRandomCounter100) * percentMultipliers(MyMath.Utilities.GetRandomCounter100)
                    ' Example: Value 80 and Percent 15 give 80 × 0.15 = 12. Value 85 and Percent
                    ' 15 give 12.75, which is fractional, so it is redrawn when whole answers are
                    ' favored.
                    valueSetList.PercentOfValue = valueSetList.Value * (valueSetList.Percent * 0.01D)
                    If Not FavorNonFractionalAnswers OrElse Not MyMath.Utilities.IsFractional(valueSetList.PercentOfValue) Then Exit For
                Next
                ' Both derived values come from the accepted draw. Continuing the example of 80
                ' and 15%: total 92, remaining 68.
                valueSetList.TotalValue = valueSetList.Value + valueSetList.PercentOfValue
                valueSetList.RemainingValue = valueSetList.Value - valueSetList.PercentOfValue
                ' The check only compares against sets already accepted. The current set joins
                ' ValueSets only after names and objects are assigned.
                If Not IsDuplicate(valueSetList) Then Exit For
                If counter = 100 Then DuplicateCount += 1
            Next

            ' Objects and names don't count toward duplication, so they are assigned only after
            ' the numbers are settled.
            Dim objectIndex As Integer = CInt(objectIndexes(j))
            valueSetList.SingularObject = objectList(objectIndex).Singular
            valueSetList.PluralObject = objectList(objectIndex).Plural
            valueSetList.Name = nameMixList(CInt(nameMixIndexes(j))).Name
            valueSetList.NameMale = nameMaleList(CInt(nameMaleIndexes(j))).Name
            valueSetList.NameFemale = nameFemaleList(CInt(nameFemaleIndexes(j))).Name

            ' The question text must be built before the set is stored, because WriteXml saves
            ' only the finished text and solution.
            valueSetList.CreateQuestion()
            ValueSets.Add(valueSetList)
        Next

        ' This line only ever sets the flag; it never clears it.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Two sets match when they share the same template text, value and percent. Names and objects
    ''' are ignored.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As ProblemsPercentValueSet) As Boolean
        For j As Integer = 0 To ValueSets.Count - 1
            If ValueSets(j).ProblemTemplate = valueSet.ProblemTemplate AndAlso ValueSets(j).Value = valueSet.Value AndAlso ValueSets(j).Percent = valueSet.Percent Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Each exercise's ExerciseIndex equals its position in ValueSets at build time. EditItem uses
    ''' that index to find the exercise's answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim newExercise As ProblemsPercentExercise

        Items.Clear()
        For i = 0 To ValueSets.Count - 1
            newExercise = New ProblemsPercentExercise(ValueSets(i))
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
    ''' Fonts, colors and numbering are applied to every exercise before any dimensions are
    ''' calculated, since sizes depend on the formatting.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each problem As ProblemsPercentExercise In Items
            problem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            problem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each problem As ProblemsPercentExercise In Items
            problem.CalculateDimensions()
        Next
    End Sub
    ''' <summary>
    ''' Question width is what is left of the column after the widest answer label and a 4-unit gap,
    ''' minus a further 8 when there are several columns. Example: a column of 300 with a widest
    ''' label of 40 gives 248 with two columns and 256 with one.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim answerWidth As Integer
        For Each problem As ProblemsPercentExercise In Items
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

        For Each problem As ProblemsPercentExercise In Items
            problem.ReCalculateDimensions(newWidth)
        Next

        SetAnswerLines()
    End Sub
    ''' <summary>
    ''' Every exercise gets the same answer line width: the widest answer label, but never narrower
    ''' than the text "99" in the current font.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim lineWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)
        Dim labelWidth As Integer
        For Each problem As ProblemsPercentExercise In Items
            labelWidth = problem.AcquireAnswerLabelWidth()
            If (labelWidth > lineWidth) Then lineWidth = labelWidth
        Next
        For Each problem As ProblemsPercentExercise In Items
            problem.AnswerLineWidth = lineWidth
            problem.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>
    ''' Both new lists are filled from one scrambled index list, which keeps value sets and
    ''' exercises paired. The originals are then cleared and refilled rather than replaced.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of ProblemsPercentValueSet)
        Dim newItems As New ItemCollection

        Dim tmpScrambledList As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For k As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(ValueSets(tmpScrambledList(k)))
            newItems.Add(Items(tmpScrambledList(k)))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As ProblemsPercentValueSet In newValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exerciseItem As Exercise In newItems
            Items.Add(exerciseItem)
        Next
    End Sub

    ''' <summary>
    ''' Writes the general properties, then the base element, then a ValueSets element holding one
    ''' valueSet child per set, all inside this activity's element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As ProblemsPercentValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Reads the general properties and the base data, then builds a value set from each element
    ''' child of the first ValueSets descendant. The sets are appended to ValueSets in document
    ''' order.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        ' Without saved value sets, the method returns and ValueSets is left as it was.
        If iterator1.Count = 0 Then Return

        Dim iterator2 As XPathNodeIterator
        Dim valueSet As ProblemsPercentValueSet
        While iterator1.MoveNext
            valueSet = New ProblemsPercentValueSet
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
    ''' Accepts only an exercise of this activity's exercise type that reports a successful edit.
    ''' Only then is the answer bank entry at its ExerciseIndex replaced with the new solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim ex As ProblemsPercentExercise = TryCast(item, ProblemsPercentExercise)
        If ex Is Nothing Then Return False
        If Not ex.Edit() Then Return False

        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
        Return True
    End Function
    ''' <summary>
    ''' The editor receives the templates' Clone together with the current generation settings.
    ''' Whether anything changes is decided by UpdateProblemTemplates.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Dim editor As New ProblemsPercentTemplateEditor(DirectCast(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), ProblemNames, ProblemObjects1, TemplatesFilePath)
        editor.ValueRangeLow = ValueRangeLow
        editor.ValueRangeHigh = ValueRangeHigh
        editor.Decimals = Decimals
        editor.Round = Round
        editor.Distribution = Distribution
        editor.PercentRangeLow = PercentRangeLow
        editor.PercentRangeHigh = PercentRangeHigh
        editor.PercentDecimals = PercentDecimals
        editor.FavorNonFractionalAnswers = FavorNonFractionalAnswers
        Return UpdateProblemTemplates(editor)
    End Function
    ''' <summary>
    ''' The value set list is replaced with the result of ValueSets.Clone rather than the reference
    ''' that MemberwiseClone copied. The copy is then finished by the Clone overload that takes the
    ''' new object.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim f As ProblemsPercent = DirectCast(Me.MemberwiseClone, ProblemsPercent)
        f._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of ProblemsPercentValueSet))
        f = DirectCast(Me.Clone(f), ProblemsPercent)
        Return f
    End Function

#End Region

End Class

End Namespace
