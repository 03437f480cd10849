' Builds a simple-interest word-problem activity: range settings for principal, rate and time are
' shown in a property grid, and generation turns them into one value set per exercise. Each value
' set is paired with a randomly picked active template and becomes an exercise item at the same
' index. ExerciseSetGenerate runs data generation, exercise creation, solution calculation and
' structure building in that order. After opening a saved file, the exercises are rebuilt from the
' value sets that were read back. Template loading falls back to built-in defaults whenever the
' templates file cannot be used, and XML output writes the settings first, then the value sets.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.WordProblems.ProblemUtilities

Namespace ConsumerMath

Public Class SimpleInterest
    Inherits WordProblemActivity

#Region " Member Variables "
    ''' <summary>
    ''' One value set per exercise. CreateExercises wraps entry i in the exercise at Items index i,
    ''' and Shuffle reorders this collection and Items with the same indices so the pairing holds.
    ''' </summary>
    Private _valueSets As New TCollection(Of SimpleInterestValueSet)
    ''' <summary>
    ''' The defaults give principals from 99 to 999, inside the grid validator's 1 to 999999.
    ''' </summary>
    Private _principalRangeHigh As Integer = 999
    Private _principalRangeLow As Integer = 99
    Private _principalDistribution As DistributionEnumeration = DistributionEnumeration.Balanced
    Private _roundPrincipal As Boolean
    Private _principalShowCents As Boolean
    Private _rateRangeHigh As Integer = 10
    Private _rateRangeLow As Integer = 3
    ''' <summary>
    ''' Holds the decimals choice from EditorDecimals. GenerateNewData turns it into per-exercise
    ''' multipliers that scale each drawn rate.
    ''' </summary>
    Private _rateDecimals As String = 0
    Private _timeRangeHigh As Integer = 9
    Private _timeRangeLow As Integer = 1
#End Region

#Region "Constructors"
    ''' <summary>
    ''' HasAnswerBank is set here, so EditItem can update answer bank entries by exercise index.
    ''' </summary>
    Public Sub New()
        ElementName = "ConsumerMath.SimpleInterest"
        Name = "Simple Interest"
        Instructions.Text = "Use simple annual interest to solve the following."
        Title.Text = Name
        HasAnswerBank = True
    End Sub
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Read-only, so callers change the contents in place. GenerateNewData clears and refills it,
    ''' and ReadElement appends to it.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of SimpleInterestValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)>
    Public Property PrincipalRangeHigh() As Integer
        Get
            Return _principalRangeHigh
        End Get
        Set(ByVal value As Integer)
            _principalRangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999)>
    Public Property PrincipalRangeLow() As Integer
        Get
            Return _principalRangeLow
        End Get
        Set(ByVal value As Integer)
            _principalRangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property PrincipalDistribution() As DistributionEnumeration
        Get
            Return _principalDistribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _principalDistribution = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property RoundPrincipal() As Boolean
        Get
            Return _roundPrincipal
        End Get
        Set(ByVal value As Boolean)
            _roundPrincipal = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property PrincipalShowCents() As Boolean
        Get
            Return _principalShowCents
        End Get
        Set(ByVal value As Boolean)
            _principalShowCents = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RateRangeHigh() As Integer
        Get
            Return _rateRangeHigh
        End Get
        Set(ByVal value As Integer)
            _rateRangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RateRangeLow() As Integer
        Get
            Return _rateRangeLow
        End Get
        Set(ByVal value As Integer)
            _rateRangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(ConverterGeneric)), System.ComponentModel.Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property RateDecimals() As String
        Get
            Return _rateDecimals
        End Get
        Set(ByVal value As String)
            _rateDecimals = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property TimeRangeHigh() As Integer
        Get
            Return _timeRangeHigh
        End Get
        Set(ByVal value As Integer)
            _timeRangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property TimeRangeLow() As Integer
        Get
            Return _timeRangeLow
        End Get
        Set(ByVal value As Integer)
            _timeRangeLow = value
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Fills the grid between GetInitialProperties and GetFinalProperties. The templates button
    ''' comes first, then the Principal, Rate and Time subcategories. Every setting that feeds
    ''' generation is tagged ExerciseSetGenerate, while the button is tagged Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If

        Dim initialProperties As PropertyEnumerator = Nothing
        Dim subCategory As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        Dim rangeInstructions As String

        initialProperties = GetInitialProperties(propGrid)
        '
        'EDIT TEMPLATES Button
        subCategory = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.ButtonEditElement1, "Edit Problem Templates", Me, "TemplatesEditor", "")
        ' The "editbutton" feel shows a button, and its handler is bound to TemplatesEditor.
        subCategory.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        subCategory.Property.ImageIndex = 0
        subCategory.Property.Tag = PropertyTagEnumeration.Refresh
        subCategory.Property.Comment = "Opens the problem templates editor."
        '
        'PRINCIPAL Category
        rangeInstructions = "Valid values: " & 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        subCategory = propGrid.AppendSubCategory(initialProperties, 1, "Principal")

        prop = propGrid.AppendProperty(subCategory, 1, "Range High", Me, "PrincipalRangeHigh", "")
        prop.Property.Comment = "Sets the high end of the principal value range. " & rangeInstructions
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subCategory, 1, "Range Low", Me, "PrincipalRangeLow", "")
        prop.Property.Comment = "Sets the low end of the principal value range. " & rangeInstructions
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subCategory, 3, "Distribution", Me, "PrincipalDistribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives each radio option its own row. The two displayed values "Normal" and "Balanced"
        ' make the property two rows tall.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Comment = "Determines whether the principal has a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subCategory, 2, "Round", Me, "RoundPrincipal", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Comment = "Determines whether the principal values are rounded down to highest value. Example: 289 becomes 200."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subCategory, 2, "Show Cents", Me, "PrincipalShowCents", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Comment = "Determines whether the principal is displayed with cents. Example: 289 becomes 2.89."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        '
        'RATE Category
        rangeInstructions = "Valid values: " & 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        subCategory = propGrid.AppendSubCategory(initialProperties, 1, "Rate")

        prop = propGrid.AppendProperty(subCategory, 1, "Range High", Me, "RateRangeHigh", "")
        prop.Property.Comment = "Sets the high end of the percent value range. " & rangeInstructions
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subCategory, 1, "Range Low", Me, "RateRangeLow", "")
        prop.Property.Comment = "Sets the low end of the percent value range. " & rangeInstructions
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' The grid item is bound to RateDecimals, which uses the custom converter and editor
        ' declared on that property.
        prop = propGrid.AppendProperty(subCategory, 1, "Decimals", Me, "RateDecimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in the rate value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."
        '
        'TIME Category
        rangeInstructions = "Valid values: " & 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        subCategory = propGrid.AppendSubCategory(initialProperties, 1, "Time")

        prop = propGrid.AppendProperty(subCategory, 1, "Range High", Me, "TimeRangeHigh", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the high end of the time value range from which all values in the problems are generated. " & rangeInstructions

        prop = propGrid.AppendProperty(subCategory, 1, "Range Low", Me, "TimeRangeLow", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the low end of the time value range from which all values in the problems are generated. " & rangeInstructions

        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub Load()
        LoadProblemTemplates()
    End Sub

    ''' <summary>
    ''' Falls back to the defaults in four cases: the file is missing, the document cannot be read,
    ''' the data file type does not match "SimpleInterestProblemTemplates", or no templates load.
    ''' Only a load that yields at least one template names the editor after the file, so
    ''' "MyTemplates.xml" shows as "MyTemplates".
    ''' </summary>
    Private Sub LoadProblemTemplates()
        If Not System.IO.File.Exists(TemplatesFilePath) Then
            LoadDefaultTemplates()
            Return
        End If

        Dim doc As System.Xml.XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(TemplatesFilePath)
        If doc Is Nothing Then
            LoadDefaultTemplates()
            Return
        End If

        Dim navigator As System.Xml.XPath.XPathNavigator = doc.CreateNavigator
        If Not XmlUtilities.DataFileTypeIsMatch(navigator, "SimpleInterestProblemTemplates") Then
            LoadDefaultTemplates()
            Return
        End If

        ProblemTemplates = LoadTemplates2(navigator)

        If ProblemTemplates.Count > 0 Then
            TemplatesEditor = System.IO.Path.GetFileNameWithoutExtension(TemplatesFilePath)
        Else
            LoadDefaultTemplates()
        End If
    End Sub

    ''' <summary>
    ''' Clears TemplatesFilePath so the defaults are not tied to a file that failed to load.
    ''' </summary>
    Private Sub LoadDefaultTemplates()
        ProblemTemplates = SimpleInterestUtilities.GetDefaultTemplates()
        TemplatesEditor = "default templates"
        TemplatesFilePath = String.Empty
    End Sub

    ''' <summary>
    ''' The order matters: value sets must exist before CreateExercises wraps them, and questions
    ''' and structure are built only after the exercise items exist. The base call runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CalculateSolutions()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After opening a file, the value sets already come from ReadElement, so nothing is
    ''' regenerated or recalculated. Only the exercises and their structure are rebuilt and restyled
    ''' before the base setup gets the width.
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
    ''' Draws NumberOfExercises values each for time, principal and rate. Each exercise then takes
    ''' the values at its own index and a random template from the active clones.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim problemTemplatesActive As New TCollection(Of WordProblemTemplate)
        For Each problemTemplate As WordProblemTemplate In ProblemTemplates
            If problemTemplate.Active Then
                problemTemplatesActive.Add(CType(problemTemplate.Clone, WordProblemTemplate))
            End If
        Next
        If problemTemplatesActive.Count = 0 Then
            problemTemplatesActive.Add(SimpleInterestUtilities.GetSafetyProblemTemplate)
        End If

        Dim valueSet As SimpleInterestValueSet = Nothing

        ' Time and rate always use a Normal distribution. Only the principal follows the user's
        ' PrincipalDistribution setting.
        Dim timeValues As Integer() = AcquireGeneratedValueArray(TimeRangeLow, TimeRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)
        Dim principalValues As Integer() = AcquireGeneratedValueArray(PrincipalRangeLow, PrincipalRangeHigh, PrincipalDistribution, NumberOfExercises)
        Dim rateValues As Integer() = AcquireGeneratedValueArray(RateRangeLow, RateRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)

        ' Clones of the active templates are what exercises draw from. If none are active, a clone
        ' of the first template is used instead.
        Dim problemTemplatesActiveAndInStateForActiveFormatting As New TCollection(Of WordProblemTemplate)
        For Each problemTemplate As WordProblemTemplate In ProblemTemplates
            If problemTemplate.Active Then
                problemTemplatesActiveAndInStateForActiveFormatting.Add(CType(problemTemplate.Clone, WordProblemTemplate))
            End If
        Next
        If problemTemplatesActiveAndInStateForActiveFormatting.Count = 0 Then
            problemTemplatesActiveAndInStateForActiveFormatting.Add(ProblemTemplates(0).Clone)
        End If

        ' Each exercise gets its own multiplier. If a multiplier is 0.1, a drawn rate of 175
        ' becomes 17.5.
        Dim rateMultipliers As Decimal() = AcquireDecimalMultipliers(RateDecimals, NumberOfExercises)

        Dim found As Integer
        Dim index As Integer

        ValueSets.Clear()
        ' The duplicate count restarts for each generation, so it reflects only this run's forced
        ' duplicates.
        DuplicateCount = 0

        ' Each exercise gets up to 11 attempts, with found running from 0 to 10. Time, principal
        ' and rate come from this exercise's array slot on every attempt, so a retry can avoid a
        ' duplicate only by drawing a different template.
        For exerciseIndex As Integer = 0 To NumberOfExercises - 1
            found = 0
            Do

                valueSet = New SimpleInterestValueSet

                ' The upper bound is exclusive, so index covers every template in the list.
                index = My.Forms.FormWorkspace.MyRandom.Next(0, problemTemplatesActiveAndInStateForActiveFormatting.Count)
                valueSet.ProblemTemplate = problemTemplatesActiveAndInStateForActiveFormatting(index).Text
                valueSet.SolveFor = problemTemplatesActiveAndInStateForActiveFormatting(index).SolveFor

                valueSet.Time = timeValues(exerciseIndex)
                valueSet.Principal = principalValues(exerciseIndex)
                ' Rounding happens before the cents scaling, so cents are applied to the rounded
                ' principal.
                If RoundPrincipal Then
                    valueSet.Principal = RoundToHighestValue(valueSet.Principal)
                End If
                If PrincipalShowCents Then
                    ' Turns whole units into cents, so a drawn 289 becomes 2.89.
                    valueSet.Principal *= 0.01
                End If
                valueSet.PrincipalShowCents = PrincipalShowCents
                ' The rate is the drawn integer times this exercise's multiplier.
                valueSet.Rate = rateValues(exerciseIndex) * rateMultipliers(exerciseIndex)

                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' On the eleventh attempt, the duplicate is kept anyway and counted. Then
                    ' found becomes 11 and the loop ends.
                    If found = 10 Then
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                found += 1
            Loop While found <= 10
        Next

        ' Only ever sets ShowDuplicates to True. Nothing here sets it back to False.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Linear scan over the value sets already accepted. Two sets match when template text, time,
    ''' principal and rate are all equal. SolveFor and PrincipalShowCents are not compared.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As SimpleInterestValueSet) As Boolean
        For i As Integer = 0 To ValueSets.Count - 1
            If ValueSets(i).ProblemTemplate = valueSet.ProblemTemplate And
                ValueSets(i).Time = valueSet.Time And
                ValueSets(i).Principal = valueSet.Principal And
                ValueSets(i).Rate = valueSet.Rate Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Runs CreateQuestion on each value set, in collection order.
    ''' </summary>
    Public Sub CalculateSolutions()
        For i As Integer = 0 To ValueSets.Count - 1
            ValueSets(i).CreateQuestion()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch. ExerciseIndex records the value-set position, and EditItem uses
    ''' it to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim index As Integer
        Dim exercise As SimpleInterestExercise
        For index = 0 To ValueSets.Count - 1
            exercise = New SimpleInterestExercise(ValueSets(index))
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Casts each item to the Exercise base type, so it relies on Items holding only exercises.
    ''' </summary>
    Public Sub CreateStructure()
        For Each item As Item In Items
            Dim exercise As Exercise = CType(item, Exercise)
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Two passes: the first applies fonts, colors and numbering to every exercise, and only then
    ''' does the second pass calculate their dimensions.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each item As Item In Items
            Dim exercise As SimpleInterestExercise = CType(item, SimpleInterestExercise)
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each item As Item In Items
            Dim exercise As SimpleInterestExercise = CType(item, SimpleInterestExercise)
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' With more than one item column, 8 is taken from the width, so a 200-wide column gives
    ''' exercises 192. A single column uses the full width.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim width As Integer
        If numberOfItemColumns > 1 Then
            width = columnWidth - 8
        Else
            width = columnWidth
        End If
        For Each item As Item In Items
            Dim exercise As SimpleInterestExercise = CType(item, SimpleInterestExercise)
            exercise.ReCalculateDimensions(width)
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Builds both reordered lists from one scrambled index list, so the exercise at each position
    ''' still wraps the value set at that position. The originals are cleared and refilled in the
    ''' new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledValueSets As New TCollection(Of SimpleInterestValueSet)
        Dim scrambledExercises As New ItemCollection
        Dim scrambledIndices As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            scrambledValueSets.Add(ValueSets(scrambledIndices(i)))
            scrambledExercises.Add(Items(scrambledIndices(i)))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each vs As SimpleInterestValueSet In scrambledValueSets
            ValueSets.Add(vs)
        Next
        For Each i As Item In scrambledExercises
            Items.Add(i)
        Next
    End Sub

    ''' <summary>
    ''' Writes the element in the namespace, then the General properties, the base content, and a
    ''' ValueSets wrapper holding each value set. ReadElement reads this layout back.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As SimpleInterestValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes the same General properties and base options as WriteElement, but no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If

        'Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A null iterator is ignored. Properties and base content are read before the value sets, and
    ''' each value set is appended to the existing collection without clearing it first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        ' Passing True also matches the current node. MoveNext then positions on the first
        ' ValueSets element, and each child element of that element becomes one value set.
        Dim valueSetsIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If valueSetsIterator.Count > 0 Then
            While valueSetsIterator.MoveNext
                Dim valueSet As New SimpleInterestValueSet
                ' Each value set reads from the child elements of its own node.
                Dim valueSetIterator As System.Xml.XPath.XPathNodeIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                valueSet.ReadXml(valueSetIterator)
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns False for null, non-exercise or non-SimpleInterestExercise items, or when the edit
    ''' returns False. On success, the answer bank entry at the exercise's index gets the new
    ''' solution string.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As SimpleInterestExercise = TryCast(item, SimpleInterestExercise)
        If exercise Is Nothing Then
            Return False
        End If

        If Not exercise.Edit() Then
            Return False
        End If

        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)

        Return True
    End Function

    ''' <summary>
    ''' The editor receives a clone of the templates plus every current range and format setting.
    ''' UpdateProblemTemplates decides what comes back from the editor and what is returned.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        'Edit ProblemTemplates, i.e., WordProblem Templates
        Dim templateEditor As New SimpleInterestTemplateEditor(CType(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), TemplatesFilePath)

        templateEditor.PrincipalRangeHigh = PrincipalRangeHigh
        templateEditor.PrincipalRangeLow = PrincipalRangeLow
        templateEditor.RateRangeHigh = RateRangeHigh
        templateEditor.RateRangeLow = RateRangeLow
        templateEditor.RateDecimals = RateDecimals
        templateEditor.TimeRangeHigh = TimeRangeHigh
        templateEditor.TimeRangeLow = TimeRangeLow
        templateEditor.PrincipalDistribution = PrincipalDistribution
        templateEditor.RoundPrincipal = RoundPrincipal
        templateEditor.PrincipalShowCents = PrincipalShowCents

        Return UpdateProblemTemplates(templateEditor)
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the _valueSets reference, so it is replaced with the result of
    ''' ValueSets.Clone before the base Clone finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim obj As SimpleInterest = CType(MemberwiseClone(), SimpleInterest)
        obj._valueSets = CType(ValueSets.Clone, TCollection(Of SimpleInterestValueSet))
        obj = CType(MyBase.Clone(obj), SimpleInterest)
        Return obj
    End Function
#End Region

End Class

End Namespace
