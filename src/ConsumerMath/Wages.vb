' Builds a wages word-problem activity in which each problem pairs a template with random values
' for hours worked, hourly rate and deduction rate, plus random names. Load fills the templates,
' falling back to built-in defaults, and loads the names. ExerciseSetGenerate then runs
' GenerateNewData to fill ValueSets, CreateExercises to wrap each value set in a WagesExercise,
' and CreateStructure. ValueSets and Items are kept index-aligned: Shuffle permutes both with one
' permutation, and ExerciseIndex ties an exercise back to its answer-bank entry. XML reading only
' restores ValueSets, and SetupAfterOpen rebuilds the exercises from them without drawing new
' random data.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
Public Class Wages
    Inherits WordProblemActivity

#Region " New Code "

''' <summary>
''' Source data for the exercises; CreateExercises rebuilds Items from this list, so position x here
''' matches Items(x) after generation, shuffling or opening.
''' </summary>
Private _valueSets As New TCollection(Of WagesValueSet)
Public ReadOnly Property ValueSets As TCollection(Of WagesValueSet)
    Get
        Return Me._valueSets
    End Get
End Property

<Browsable(True)>
<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99999})>
Public Property HourlyRateHigh() As Integer = 1600

<Browsable(True)>
<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99999})>
Public Property HourlyRateLow() As Integer = 400

<Browsable(True)>
<PropertyValueDisplayedAs(New String() {"0.01", "0.05", "0.10", "0.25", "0.50", "1.00"})>
Public Property RoundHourlyRate() As String = "0.10"

<Browsable(True)>
<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 999})>
Public Property HoursWorkedHigh() As Integer = 50

<Browsable(True)>
<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 999})>
Public Property HoursWorkedLow() As Integer = 5

<Browsable(True)>
<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 9999})>
Public Property DeductionsHigh() As Integer = 30

<Browsable(True)>
<PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 9999})>
Public Property DeductionsLow() As Integer = 10

<Browsable(True)>
<TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric))>
<Editor(GetType(ZallaLor.MathResourceStudio7.Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
Public Property DeductionsDecimals() As String = CStr(0)

''' <summary>
''' Builds the grid in a fixed order: the base's initial properties, two editor buttons, three range
''' subcategories, then the base's final properties. The buttons carry the Refresh tag, while every
''' range, rounding and decimals property carries ExerciseSetGenerate.
''' </summary>
Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
    If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
    Dim pe0 As PropertyEnumerator = Nothing
    Dim pe1 As PropertyEnumerator = Nothing
    Dim pe2 As PropertyEnumerator = Nothing

    pe0 = Me.GetInitialProperties(propGrid)

    '###################################
    '### Problem Templates
    '###################################
    pe1 = propGrid.AppendProperty(pe0, Enumerations.PropertyIdEnumeration.ButtonEditElement1, "Edit Problem Templates", Me, "TemplatesEditor", "")
    ' The button is bound to TemplatesEditor, which holds the display text set by
    ' LoadProblemTemplates or LoadDefaultTemplates rather than a path.
    pe1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
    pe1.Property.ImageIndex = 0
    pe1.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
    pe1.Property.Comment = "Opens the problem templates editor."

    '###################################
    '### Problem Names
    '###################################
    pe1 = propGrid.AppendProperty(pe0, Enumerations.PropertyIdEnumeration.ButtonEditElement3, "Edit Problem Names", Me, "NamesEditor", "")
    pe1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
    pe1.Property.ImageIndex = 2
    pe1.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
    pe1.Property.Comment = "Opens the problem names editor."

    '###################################
    '### Hourly Rate
    '###################################
    'Get property range error message.
    Dim s As String = "Valid values: " & (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999999).ToString("N0", CultureInfo.CurrentCulture)
    ' The range message in s is built before each subcategory because each subcategory uses a
    ' different upper limit.
    pe1 = propGrid.AppendSubCategory(pe0, 1, "Hourly Rate")
    pe2 = propGrid.AppendProperty(pe1, 1, "Range High", Me, "HourlyRateHigh", "")
    pe2.Property.Comment = "Sets the high end of the hourly rate value range. " & s
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    pe2 = propGrid.AppendProperty(pe1, 1, "Range Low", Me, "HourlyRateLow", "")
    pe2.Property.Comment = "Sets the low end of the hourly rate value range. " & s
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    pe2 = propGrid.AppendProperty(pe1, 3, "Round Hourly Rate To", Me, "RoundHourlyRate", "")
    pe2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    pe2.Property.Value.Look = New PropertyRadioButtonLook()
    ' One row per displayed radio value, so the six rounding choices in the attribute give a
    ' height multiplier of 6.
    pe2.Property.HeightMultiplier = pe2.Property.Value.GetDisplayedValues().Length
    pe2.Property.Comment = "Rounds the hourly rate to the nearest selected value."
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    '###################################
    '### Hours Worked
    '###################################
    'Get property range error message.
    s = "Valid values: " & (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)
    pe1 = propGrid.AppendSubCategory(pe0, 1, "Hours Worked")
    pe2 = propGrid.AppendProperty(pe1, 1, "Range High", Me, "HoursWorkedHigh", "")
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    pe2.Property.Comment = "Sets the high end of the hours worked value range from which all hours worked values in the problems are generated. " & s
    pe2 = propGrid.AppendProperty(pe1, 1, "Range Low", Me, "HoursWorkedLow", "")
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    pe2.Property.Comment = "Sets the low end of the hours worked value range from which all hours worked values in the problems are generated. " & s

    '###################################
    '### Deductions
    '###################################
    'Get property range error message.
    s = "Valid values: " & (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", CultureInfo.CurrentCulture)
    pe1 = propGrid.AppendSubCategory(pe0, 1, "Deductions as Percent of Gross Pay")
    pe2 = propGrid.AppendProperty(pe1, 1, "Range High", Me, "DeductionsHigh", "")
    pe2.Property.Comment = "Sets the high end of the deductions value range. " & s
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    pe2 = propGrid.AppendProperty(pe1, 1, "Range Low", Me, "DeductionsLow", "")
    pe2.Property.Comment = "Sets the low end of the deductions value range. " & s
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    pe2 = propGrid.AppendProperty(pe1, 1, "Decimals", Me, "DeductionsDecimals", "")
    pe2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    pe2.Property.Comment = "Sets the number of decimal places in the deductions value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

    ' Appended last so the base's closing properties follow the wages-specific ones.
    Me.GetFinalProperties(propGrid)
End Sub

#End Region

    Public Sub New()
        MyBase.New()
        ' ElementName becomes the XML element name written by WriteElement.
        Me.ElementName = "ConsumerMath.Wages"
        Me.Name = "Wages"
        Me.Instructions.Text = "Solve the following."
        Me.Title.Text = Me.Name
        Me.HasAnswerBank = True
    End Sub

#Region "IO Templates"

    Public Overrides Sub Load()
        ' Templates are loaded before names; GenerateNewData needs both collections.
        Me.LoadProblemTemplates()
        Me.LoadProblemNames()
    End Sub

    ''' <summary>
    ''' Falls back to the default templates in four cases: the file is missing, it cannot be read,
    ''' its data-file type is not WagesProblemTemplates, or it yields no templates.
    ''' </summary>
    Private Sub LoadProblemTemplates()
        If Not System.IO.File.Exists(Me.TemplatesFilePath) Then
            'Template file not loaded so load default templates and quit.
            Me.LoadDefaultTemplates()
            Exit Sub
        End If
        Dim xmlDoc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(Me.TemplatesFilePath)
        If xmlDoc Is Nothing Then
            'Templates file not loaded so load default templates and quit.
            Me.LoadDefaultTemplates()
            Exit Sub
        End If
        Dim xNav As XPathNavigator = xmlDoc.CreateNavigator()
        If Not XmlUtilities.DataFileTypeIsMatch(xNav, "WagesProblemTemplates") Then
            'Templates file not matched so load default templates and quit.
            Me.LoadDefaultTemplates()
            Exit Sub
        End If
        Me.ProblemTemplates = WordProblems.ProblemUtilities.LoadTemplates2(xNav)
        If Me.ProblemTemplates.Count > 0 Then
            ' Shows the bare file name in the grid button, e.g. a path ending in MyWages.xml
            ' displays as MyWages.
            Me.TemplatesEditor = System.IO.Path.GetFileNameWithoutExtension(Me.TemplatesFilePath)
        Else
            Me.LoadDefaultTemplates()
        End If
    End Sub

    Private Sub LoadDefaultTemplates()
        Me.ProblemTemplates = WagesUtilities.GetDefaultTemplates()
        Me.TemplatesEditor = "default templates"
        ' Clearing the path means EditElement1 passes an empty file path to the editor while
        ' defaults are in use.
        Me.TemplatesFilePath = String.Empty
    End Sub

#End Region

    ''' <summary>
    ''' Order matters: CreateExercises reads ValueSets, so new data must exist first, and structures
    ''' need the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        'First generate new random data...
        Me.GenerateNewData()
        'Then create exercises...
        Me.CreateExercises()
        'Then create structures...
        Me.CreateStructure()
        'Then other stuff.
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' ValueSets were already restored by ReadElement, so no new data is generated; the saved
    ''' values are turned back into exercises and then formatted and measured.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        'Create exercises...
        Me.CreateExercises()
        'Create structures...
        Me.CreateStructure()
        'Refresh structures...
        Me.RefreshStructure()
        'Do other stuff...
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises new value sets and counts any problems whose values
    ''' still repeat after the retries.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Only active templates are used, and each is cloned so the stored template collection is
        ' not touched.
        Dim useTemplates As New TCollection(Of WordProblemTemplate)
        For Each wpt As WordProblemTemplate In Me.ProblemTemplates
            If wpt.Active Then useTemplates.Add(CType(wpt.Clone, WordProblemTemplate))
        Next
        ' Guarantees at least one template so the index lookups below always have something to
        ' pick from.
        If useTemplates.Count = 0 Then useTemplates.Add(WagesUtilities.GetSafetyProblemTemplate())
        Dim templateIndexes As ArrayList = Utilities.GetRandomIndexArray(useTemplates.Count, Me.NumberOfExercises)
        '####################
        '## get cousin names
        '####################
        Dim cousinNames As TCollection(Of ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "mixed")
        ' Each problem takes one index from each name list, in step with problemIndex.
        Dim cousinIndexes As ArrayList = Utilities.GetRandomIndexArray(cousinNames.Count, Me.NumberOfExercises * 2)
        '####################
        '## get male names
        '####################
        Dim maleNames As TCollection(Of ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "male")
        Dim maleIndexes As ArrayList = Utilities.GetRandomIndexArray(maleNames.Count, Me.NumberOfExercises * 6)
        '####################
        '## get female names
        '####################
        Dim femaleNames As TCollection(Of ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "female")
        Dim femaleIndexes As ArrayList = Utilities.GetRandomIndexArray(femaleNames.Count, Me.NumberOfExercises * 6)
        '#####################
        '## get distributions
        '#####################
        Dim arraySize As Integer = Me.NumberOfExercises * 5
        Dim distributionHoursWorked() As Integer = Utilities.AcquireGeneratedValueArray(Me.HoursWorkedLow, Me.HoursWorkedHigh, Enumerations.DistributionEnumeration.Normal, arraySize)
        Dim distributionHourlyRate() As Integer = Utilities.AcquireGeneratedValueArray(Me.HourlyRateLow, Me.HourlyRateHigh, Enumerations.DistributionEnumeration.Normal, arraySize)
        Dim distributionDeductions() As Integer = Utilities.AcquireGeneratedValueArray(Me.DeductionsLow, Me.DeductionsHigh, Enumerations.DistributionEnumeration.Normal, arraySize)
        Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Me.DeductionsDecimals, arraySize)
        ' Rounding step in hundredths, e.g. "0.25" parses to 0.25 and becomes 25.
        Dim roundHourlyTemp As Integer = CInt(Decimal.Parse(Me.RoundHourlyRate, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture) * 100)
        Dim rateSteps As Integer, thisIndex As Integer
        Dim thisValueSet As WagesValueSet
        Dim distIndex As Integer, cousinIndex As Integer, maleIndex As Integer, femaleIndex As Integer
        ' Both are reset, so IsDuplicate only compares against value sets made in this run.
        Me.DuplicateCount = 0
        Me.ValueSets.Clear()
        For problemIndex As Integer = 0 To Me.NumberOfExercises - 1
            thisValueSet = New WagesValueSet()
            '####################
            '## create a problem template
            '####################
            thisIndex = CInt(templateIndexes(problemIndex))
            thisValueSet.ProblemTemplate = useTemplates(thisIndex).Text
            thisValueSet.SolveFor = useTemplates(thisIndex).SolveFor
            ' Draws the next value triple from the shared distributions. If the fifth try is still
            ' a duplicate, the duplicate is kept and counted.
            For duplicateIndex As Integer = 0 To 4
                'try to generate a unique value set 
                'for up to 5 tries before allowing duplicates
                thisValueSet.HoursWorked = distributionHoursWorked(distIndex)
                ' Integer division truncates to whole steps, e.g. 1234 \ 10 = 123 steps, so the
                ' rate becomes 10 × 123 × 0.01 = 12.30 and is always rounded down to a step.
                rateSteps = distributionHourlyRate(distIndex) \ roundHourlyTemp
                thisValueSet.HourlyRate = CDec(roundHourlyTemp * rateSteps * 0.01)
                ' The whole-number percentage drawn from the deductions range is scaled by the
                ' multiplier at the same index, which is how DeductionsDecimals takes effect.
                thisValueSet.DeductionRate = CDec(distributionDeductions(distIndex)) * decimalMultipliers(distIndex)
                distIndex += 1
                If Not IsDuplicate(thisValueSet) Then Exit For
                ' Reached only when the fifth attempt also matched an existing set.
                If duplicateIndex = 4 Then Me.DuplicateCount += 1
            Next
            '####################
            '## get a cousin name
            '####################
            thisIndex = CInt(cousinIndexes(cousinIndex))
            thisValueSet.Name1 = cousinNames(thisIndex).Name
            cousinIndex += 1
            '####################
            '## get a male name
            '####################
            thisIndex = CInt(maleIndexes(maleIndex))
            thisValueSet.NameMale1 = maleNames(thisIndex).Name
            maleIndex += 1
            '####################
            '## get a female name
            '####################
            thisIndex = CInt(femaleIndexes(femaleIndex))
            thisValueSet.NameFemale1 = femaleNames(thisIndex).Name
            femaleIndex += 1
            '## create question
            thisValueSet.CreateQuestion()
            Me.ValueSets.Add(thisValueSet)
        Next
        ' Only switches ShowDuplicates on; nothing in this method turns it back off.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' A match needs the same template text and the same three numeric values; names are ignored,
    ''' so two problems differing only in names still count as duplicates.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As WagesValueSet) As Boolean
        For x As Integer = 0 To Me.ValueSets.Count - 1
            If Me.ValueSets(x).ProblemTemplate = valueSet.ProblemTemplate And
                Me.ValueSets(x).DeductionRate = valueSet.DeductionRate And
                Me.ValueSets(x).HourlyRate = valueSet.HourlyRate And
                Me.ValueSets(x).HoursWorked = valueSet.HoursWorked Then
                Return True
            End If
        Next
        Return False
    End Function

#Region "Structure"

    ''' <summary>
    ''' Rebuilds Items from ValueSets. ExerciseIndex records each exercise's position, which
    ''' EditItem uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        For x As Integer = 0 To Me.ValueSets.Count - 1
            Dim wag As New WagesExercise(Me.ValueSets(x))
            wag.ExerciseIndex = x
            Me.Items.Add(wag)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each item As Exercise In Me.Items
            item.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formatting and numbering are applied to every exercise before any dimensions are calculated,
    ''' so the measurements reflect the current fonts.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim wage As WagesExercise
        For Each o As Object In Me.Items
            wage = DirectCast(o, WagesExercise)
            wage.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            wage.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        For Each o As Object In Me.Items
            wage = DirectCast(o, WagesExercise)
            wage.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' With more than one item column, questions get 8 units less than the column width; a single
    ''' column uses the full width.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim questionWidth As Integer
        If numberOfItemColumns > 1 Then
            questionWidth = columnWidth - 8
        Else
            questionWidth = columnWidth
        End If
        Dim wage As WagesExercise
        For Each o As Object In Me.Items
            wage = DirectCast(o, WagesExercise)
            wage.ReCalculateDimensions(questionWidth)
            wage.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Builds one scrambled index list and applies it to both ValueSets and Items, keeping the two
    ''' lists aligned. ExerciseIndex values are left as they were.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambled As TCollection(Of WagesValueSet) = New TCollection(Of WagesValueSet)
        Dim shuffledItemCollection As New ItemCollection()
        ' Each index appears once, so both new lists keep every entry, e.g. indexes {2,0,1} move
        ' the third set and exercise to the front.
        Dim indexes As TCollection(Of Int32) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For i As Integer = 0 To Me.ValueSets.Count - 1
            scrambled.Add(Me.ValueSets(indexes(i)))
            shuffledItemCollection.Add(Me.Items(indexes(i)))
        Next
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each thisValueSet As WagesValueSet In scrambled
            Me.ValueSets.Add(thisValueSet)
        Next
        For Each item As Exercise In shuffledItemCollection
            Me.Items.Add(item)
        Next
    End Sub

#End Region

#Region "IO XML"

    ''' <summary>
    ''' Nesting: the activity element holds the General properties, then the base content, then a
    ''' ValueSets element with one child per value set. The two closing calls end ValueSets and then
    ''' the activity element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As WagesValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes settings only, with no value sets, unlike WriteElement.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Reads the General properties and the base content, then appends one WagesValueSet for each
    ''' child element of the first ValueSets descendant. ValueSets is not cleared first, so the read
    ''' expects an empty collection.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' MoveNext positions the iterator on the first ValueSets node before its element children
        ' are selected.
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
        If valueSetsIterator.Count > 0 Then
            Dim valueSet As WagesValueSet
            Dim valueSetIterator As XPathNodeIterator
            Do While valueSetsIterator.MoveNext()
                valueSet = New WagesValueSet()
                ' Each value set reads from the iterator over its own child elements, not over the
                ' value-set node itself.
                valueSetIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(valueSetIterator)
                Me.ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the item is a WagesExercise and its Edit call succeeds. In that case
    ''' the answer-bank entry at the exercise's ExerciseIndex is replaced with the exercise's new
    ''' solution string. Any other item, or a null item, returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As WagesExercise = TryCast(item, WagesExercise)
                If exercise Is Nothing = False Then
                    Dim rslt As Boolean = exercise.Edit()
                    If rslt Then
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The editor receives a clone of the templates, so its edits reach this activity only through
    ''' UpdateProblemTemplates. The current range and rounding settings are copied onto the editor
    ''' as well.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Dim prompt As New WagesTemplateEditor(CType(Me.ProblemTemplates.Clone(), TCollection(Of WordProblems.WordProblemTemplate)),
                                              Me.ProblemNames, Me.TemplatesFilePath)
        prompt.HourlyRateHigh = Me.HourlyRateHigh
        prompt.HourlyRateLow = Me.HourlyRateLow
        prompt.HoursWorkedHigh = Me.HoursWorkedHigh
        prompt.HoursWorkedLow = Me.HoursWorkedLow
        prompt.RoundHourlyRate = Me.RoundHourlyRate
        prompt.DeductionsHigh = Me.DeductionsHigh
        prompt.DeductionsLow = Me.DeductionsLow
        prompt.DeductionsDecimals = Me.DeductionsDecimals
        Return Me.UpdateProblemTemplates(prompt)
    End Function

    ''' <summary>
    ''' MemberwiseClone shares the _valueSets reference, so it is replaced with a cloned collection
    ''' before the new item is passed to the Clone overload for the remaining copying.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newItem As Wages = CType(Me.MemberwiseClone(), Wages)
        newItem._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of WagesValueSet))
        newItem = CType(Me.Clone(newItem), Wages)
        Return newItem
    End Function

End Class
End Namespace
