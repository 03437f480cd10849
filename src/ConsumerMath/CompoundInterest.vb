' Builds compound-interest word-problem exercises from user settings for principal, interest rate,
' time and compounding choices, shown in a property grid by GetProperties. ExerciseSetGenerate
' runs the pipeline: GenerateNewData fills ValueSets, CreateExercises wraps each value set in an
' exercise, CalculateSolutions asks each value set to create its question, and CreateStructure
' builds layouts. ValueSets and Items stay paired by index, which CreateExercises sets up and
' Shuffle keeps by reordering both with one sequence. Problem templates come from a templates
' file, or from defaults when that file fails. WriteElement and ReadElement save and restore the
' settings and the generated value sets, so a reopened file is rebuilt without new random draws.
Imports System.Drawing.Design
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
Public Class CompoundInterest
    Inherits WordProblemActivity

    ''' <summary>
    ''' Generated data, one value set per exercise, in exercise order; CreateExercises uses position
    ''' c as ExerciseIndex, so this list must stay aligned with Items.
    ''' </summary>
    Private _valueSets As New TCollection(Of CompoundInterestValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of CompoundInterestValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The setter stores any integer; the 1 to 999999 limit comes only from the grid validator
    ''' attribute, and nothing here checks that high is at least low.
    ''' </summary>
    Private _principalRangeHigh As Integer = 999
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999999)> _
    Public Property PrincipalRangeHigh() As Integer
        Get
            Return _principalRangeHigh
        End Get
        Set(ByVal Value As Integer)
            _principalRangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' With the defaults 99 and 999, principals are drawn from that span before any rounding or
    ''' cents conversion in GenerateNewData.
    ''' </summary>
    Private _principalRangeLow As Integer = 99
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999999)> _
    Public Property PrincipalRangeLow() As Integer
        Get
            Return _principalRangeLow
        End Get
        Set(ByVal Value As Integer)
            _principalRangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the principal draw uses this setting; time and rate are always drawn with
    ''' DistributionEnumeration.Normal.
    ''' </summary>
    Private _principalDistribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property PrincipalDistribution() As DistributionEnumeration
        Get
            Return _principalDistribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _principalDistribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounding happens before the cents conversion in GenerateNewData, so both flags together turn
    ''' 289 into 200 and then 2.
    ''' </summary>
    Private _roundPrincipal As Boolean
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property RoundPrincipal() As Boolean
        Get
            Return _roundPrincipal
        End Get
        Set(ByVal Value As Boolean)
            _roundPrincipal = Value
        End Set
    End Property

    ''' <summary>
    ''' The flag is applied to the principal value and also copied into each value set as
    ''' PrincipalShowCents.
    ''' </summary>
    Private _principalShowCents As Boolean
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property PrincipalShowCents() As Boolean
        Get
            Return _principalShowCents
        End Get
        Set(ByVal Value As Boolean)
            _principalShowCents = Value
        End Set
    End Property

    ''' <summary>
    ''' The rate draw is a whole number; GenerateNewData multiplies it by the per-exercise
    ''' multiplier derived from RateDecimals.
    ''' </summary>
    Private _rateRangeHigh As Integer = 10
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    Public Property RateRangeHigh() As Integer
        Get
            Return _rateRangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rateRangeHigh = Value
        End Set
    End Property

    Private _rateRangeLow As Integer = 3
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    Public Property RateRangeLow() As Integer
        Get
            Return _rateRangeLow
        End Get
        Set(ByVal Value As Integer)
            _rateRangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a string and passed to Utilities.AcquireDecimalMultipliers with the exercise count
    ''' to produce one multiplier per exercise.
    ''' </summary>
    Private _rateDecimals As String = "0"
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.TypeConverter( _
        GetType(ConverterGeneric))> _
    <System.ComponentModel.Editor(GetType(EditorDecimals), GetType(UITypeEditor))> _
    Public Property RateDecimals() As String
        Get
            Return _rateDecimals
        End Get
        Set(ByVal Value As String)
            _rateDecimals = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown as a checkbox list of six options; GenerateNewData expands it into the selected rates
    ''' and falls back to Annually when that expansion is empty.
    ''' </summary>
    Private _compoundingRates As CompoundingRatesEnumerations = CompoundingRatesEnumerations.Annually
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Annually", "Semiannually", "Quarterly", "Monthly", "Weekly", "Daily")> _
    Public Property CompoundingRates() As CompoundingRatesEnumerations
        Get
            Return _compoundingRates
        End Get
        Set(ByVal Value As CompoundingRatesEnumerations)
            _compoundingRates = Value
        End Set
    End Property

    ''' <summary>
    ''' Time values are drawn from TimeRangeLow to TimeRangeHigh with a Normal distribution, one per
    ''' exercise.
    ''' </summary>
    Private _timeRangeHigh As Integer = 9
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)> _
    Public Property TimeRangeHigh() As Integer
        Get
            Return _timeRangeHigh
        End Get
        Set(ByVal Value As Integer)
            _timeRangeHigh = Value
        End Set
    End Property

    Private _timeRangeLow As Integer = 1
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)> _
    Public Property TimeRangeLow() As Integer
        Get
            Return _timeRangeLow
        End Get
        Set(ByVal Value As Integer)
            _timeRangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the grid in a fixed order: base entries from GetInitialProperties, the templates
    ''' button, compounding rates, then Principal, Interest Rate and Time subcategories, and finally
    ''' GetFinalProperties; the subcategories hang off propEnum1 and their entries off propEnum2.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnum1 As PropertyEnumerator = Nothing
        Dim propEnum2 As PropertyEnumerator = Nothing
        Dim propEnum3 As PropertyEnumerator = Nothing

        propEnum1 = GetInitialProperties(propGrid)
        ' The button is bound to TemplatesEditor, which holds either the templates file name
        ' without extension or "default templates".
        propEnum2 = propGrid.AppendProperty(propEnum1, PropertyIdEnumeration.ButtonEditElement1, "Edit Problem Templates", Me, "TemplatesEditor", String.Empty)
        propEnum2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propEnum2.Property.ImageIndex = 0
        propEnum2.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum2.Property.Comment = "Opens the problem templates editor."

        propEnum2 = propGrid.AppendProperty(propEnum1, 2, "Compounding Rates", Me, "CompoundingRates", String.Empty)
        propEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum2.Property.Value.Look = New PropertyCheckboxLook()
        ' HeightMultiplier equals the number of displayed values, so each of the six compounding
        ' options gets its own row.
        propEnum2.Property.HeightMultiplier = propEnum2.Property.Value.GetDisplayedValues.Length
        propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum2.Property.Comment = "Sets the compounding rate. NOTE: If no compounding rate is selected, the exercises will default to an annual compound rate."

        ' Culture-aware N0 formatting yields, for example, "999,999" under an en-US culture;
        ' rangeInfo is reassigned before each subcategory.
        Dim rangeInfo As String = "Valid values: " & 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 999999.ToString("N0", CultureInfo.CurrentCulture)
        ' Principal
        propEnum2 = propGrid.AppendSubCategory(propEnum1, 1, "Principal")

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range High", Me, "PrincipalRangeHigh", String.Empty)
        propEnum3.Property.Comment = "Sets the high end of the principal value range. " & rangeInfo
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range Low", Me, "PrincipalRangeLow", String.Empty)
        propEnum3.Property.Comment = "Sets the low end of the principal value range. " & rangeInfo
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 3, "Distribution", Me, "PrincipalDistribution", String.Empty)
        propEnum3.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum3.Property.Value.Look = New PropertyRadioButtonLook()
        ' Two displayed values, Normal and Balanced, give the radio buttons a two-row height.
        propEnum3.Property.HeightMultiplier = propEnum3.Property.Value.GetDisplayedValues.Length
        propEnum3.Property.Comment = "Determines whether the principal has a normal or balanced distribution of values across the selected range."
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 2, "Round", Me, "RoundPrincipal", String.Empty)
        propEnum3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum3.Property.Value.Look = New PropertyCheckboxLook()
        propEnum3.Property.Comment = "Determines whether the principal values are rounded down to highest value. Example: 289 becomes 200."
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 2, "Show Cents", Me, "PrincipalShowCents", String.Empty)
        propEnum3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum3.Property.Value.Look = New PropertyCheckboxLook()
        propEnum3.Property.Comment = "Determines whether the principal is displayed with cents. Example: 289 becomes 2.89."
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        rangeInfo = "Valid values: " & 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", CultureInfo.CurrentCulture)
        ' Interest Rate
        propEnum2 = propGrid.AppendSubCategory(propEnum1, 1, "Interest Rate")

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range High", Me, "RateRangeHigh", String.Empty)
        propEnum3.Property.Comment = "Sets the high end of the interest rate value range. " & rangeInfo
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range Low", Me, "RateRangeLow", String.Empty)
        propEnum3.Property.Comment = "Sets the low end of the interest rate value range. " & rangeInfo
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Decimals", Me, "RateDecimals", String.Empty)
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum3.Property.Comment = "Sets the number of decimal places in the interest rate value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

        rangeInfo = "Valid values: " & 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", CultureInfo.CurrentCulture)
        ' Time
        propEnum2 = propGrid.AppendSubCategory(propEnum1, 1, "Time")

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range High", Me, "TimeRangeHigh", String.Empty)
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum3.Property.Comment = "Sets the high end of the time value range from which all values in the problems are generated. " & rangeInfo

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range Low", Me, "TimeRangeLow", String.Empty)
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum3.Property.Comment = "Sets the low end of the time value range from which all values in the problems are generated. " & rangeInfo

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName becomes the XML element name in WriteElement, and the title starts as the
    ''' activity name.
    ''' </summary>
    Public Sub New()
        ElementName = "ConsumerMath.CompoundInterest"
        Name = "Compound Interest"

        Instructions.Text = "Use compound interest to solve the following."
        Title.Text = Name

        ' answer bank
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Loading an activity only loads templates; value sets arrive through ReadElement or
    ''' GenerateNewData.
    ''' </summary>
    Public Overrides Sub Load()
        ' Load templates
        LoadProblemTemplates()
    End Sub

    ''' <summary>
    ''' Falls back to the default templates when the file is missing, cannot be read, has a
    ''' different data file type, or yields no templates; only a successful load shows the file name
    ''' in TemplatesEditor.
    ''' </summary>
    Private Sub LoadProblemTemplates()
        If Not File.Exists(TemplatesFilePath) Then
            LoadDefaultTemplates()
        Else
            Dim doc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(TemplatesFilePath)
            If doc Is Nothing Then
                LoadDefaultTemplates()
            Else
                Dim nav As XPathNavigator = doc.CreateNavigator
                If Not XmlUtilities.DataFileTypeIsMatch(nav, "CompoundInterestProblemTemplates") Then
                    LoadDefaultTemplates()
                Else
                    ProblemTemplates = ProblemUtilities.LoadTemplates2(nav)
                    If ProblemTemplates.Count > 0 Then
                        TemplatesEditor = Path.GetFileNameWithoutExtension(TemplatesFilePath)
                    Else
                        LoadDefaultTemplates()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing TemplatesFilePath marks the defaults as not file-backed; that path is also handed
    ''' to the template editor in EditElement1.
    ''' </summary>
    Private Sub LoadDefaultTemplates()
        ProblemTemplates = CompoundInterestUtilities.GetDefaultTemplates()
        TemplatesEditor = "default templates"
        TemplatesFilePath = String.Empty
    End Sub

#Region " ExerciseSet Methods "
    ''' <summary>
    ''' Order matters: exercises need ValueSets filled, questions are created from the value sets,
    ''' and structures are built last, after both exercises and questions exist.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Generate new data.
        GenerateNewData()

        ' Create the exercises.
        CreateExercises()

        ' Calculate solutions.
        CalculateSolutions()

        ' Create the generated structure of each exercise.
        CreateStructure()

        ' Set PropertyTags to ExerciseSetUpdate.
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After opening a saved file, ValueSets already came from ReadElement, so no new data is drawn
    ''' and nothing is solved again; exercises and structures are rebuilt from stored data, then
    ''' formatted for the given width.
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

    Public Overrides Sub GenerateNewData()
        ' Make a safe copy of problem templates list that has only active templates
        Dim safeProblemTemplates As New TCollection(Of WordProblemTemplate)
        For Each template As WordProblemTemplate In ProblemTemplates
            If template.Active Then
                safeProblemTemplates.Add(CType(template.Clone, WordProblemTemplate))
            End If
        Next
        If safeProblemTemplates.Count = 0 Then
            safeProblemTemplates.Add(CompoundInterestUtilities.GetSafetyProblemTemplate)
        End If

        ' Setup array list of selected compounding rates
        Dim selectedCompoundRates As New ArrayList
        ' The New ArrayList above is replaced here by the expanded selection from the
        ' CompoundingRates setting.
        selectedCompoundRates = CompoundInterestUtilities.GetSelectedCompoundingRatesArray(CompoundingRates)
        ' With no compounding rate selected, the exercises default to an annual compounding rate.
        If selectedCompoundRates.Count = 0 Then
            selectedCompoundRates = CompoundInterestUtilities.GetSelectedCompoundingRatesArray(CompoundingRatesEnumerations.Annually)
        End If

        Dim valueSet As CompoundInterestValueSet = Nothing

        ' Setup arrays for time, principal and rate
        Dim timeArray As Integer() = Utilities.AcquireGeneratedValueArray(TimeRangeLow, TimeRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)
        Dim principalArray As Integer() = Utilities.AcquireGeneratedValueArray(PrincipalRangeLow, PrincipalRangeHigh, PrincipalDistribution, NumberOfExercises)
        Dim rateArray As Integer() = Utilities.AcquireGeneratedValueArray(RateRangeLow, RateRangeHigh, DistributionEnumeration.Normal, NumberOfExercises)

        ' Make backup version of problem templates and var refMultipliers
        Dim backupProblemTemplates As New TCollection(Of WordProblemTemplate)
        For Each template As WordProblemTemplate In ProblemTemplates
            If template.Active Then
                backupProblemTemplates.Add(CType(template.Clone, WordProblemTemplate))
            End If
        Next
        If backupProblemTemplates.Count = 0 Then
            backupProblemTemplates.Add(CType(ProblemTemplates(0).Clone, WordProblemTemplate))
        End If
        ' One multiplier per exercise, read at index i when setting the rate.
        Dim refMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(RateDecimals, NumberOfExercises)

        ' Create value sets.
        ValueSets.Clear()
        ' Reset so the count reflects only this generation run.
        DuplicateCount = 0
        Dim iIndex As Integer
        ' Each exercise gets up to eleven attempts (iAttempts 0 through 10). A unique value set is
        ' added and the loop exits. On a duplicate, only the template and compounding rate are
        ' drawn again, because time, principal and rate come from fixed array slots. On attempt 10
        ' the duplicate is added anyway and counted, then iAttempts becomes 11 and the loop ends.
        For i As Integer = 0 To NumberOfExercises - 1
            Dim iAttempts As Integer = 0
            Do
                ' Instantiae a new value set
                valueSet = New CompoundInterestValueSet

                ' Set the problem template and solve for values
                iIndex = FormWorkspace.MyRandom.Next(0, backupProblemTemplates.Count)
                valueSet.ProblemTemplate = backupProblemTemplates(iIndex).Text
                valueSet.SolveFor = backupProblemTemplates(iIndex).SolveFor

                ' Select compound rate array
                iIndex = FormWorkspace.MyRandom.Next(0, selectedCompoundRates.Count)
                ' The selection holds boxed values, converted to Integer for the value set.
                valueSet.CompoundingRate = CType(selectedCompoundRates(iIndex), Integer)

                ' Set time
                valueSet.Time = timeArray(i)

                ' Set principal and round
                valueSet.Principal = principalArray(i)
                ' Following the grid example, 289 becomes 200; the principal goes through Long for
                ' the rounding and back to Decimal.
                If RoundPrincipal Then valueSet.Principal = CDec(Utilities.RoundToHighestValue(CLng(valueSet.Principal)))
                ' Multiplying by 0.01 turns whole units into cents, so 289 becomes 2.89; the
                ' product passes through Double before returning to Decimal.
                If PrincipalShowCents Then valueSet.Principal = CDec(CDbl(valueSet.Principal) * 0.01)
                valueSet.PrincipalShowCents = PrincipalShowCents

                ' Set rate
                valueSet.Rate = rateArray(i) * refMultipliers(i)
                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit Do
                ElseIf iAttempts = 10 Then
                    ValueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
                iAttempts += 1
            Loop While iAttempts <= 10
        Next
        ' ShowDuplicates is only set to True here; this class never clears it.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' A value set counts as a duplicate when template text, time, principal, compounding rate and
    ''' rate all match an already accepted set; SolveFor and PrincipalShowCents are not compared.
    ''' The non-short-circuit And evaluates every comparison, and each call scans the whole list.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As CompoundInterestValueSet) As Boolean
        For c As Integer = 0 To ValueSets.Count - 1
            If ValueSets(c).ProblemTemplate = valueSet.ProblemTemplate And _
            ValueSets(c).Time = valueSet.Time And _
            ValueSets(c).Principal = valueSet.Principal And _
            ValueSets(c).CompoundingRate = valueSet.CompoundingRate And _
            ValueSets(c).Rate = valueSet.Rate Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Must run after GenerateNewData has filled ValueSets; each value set builds its own question
    ''' and solution.
    ''' </summary>
    Public Sub CalculateSolutions()
        For c As Integer = 0 To ValueSets.Count - 1
            ValueSets(c).CreateQuestion()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch; ExerciseIndex is the value set's position, which EditItem later
    ''' uses to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim c As Integer
        Dim exercise As CompoundInterestExercise

        For c = 0 To ValueSets.Count - 1
            exercise = New CompoundInterestExercise(ValueSets(c))
            exercise.ExerciseIndex = c
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Two passes over the exercises: format and numbering are applied to all of them before any
    ''' dimensions are calculated. The For Each casts each item to CompoundInterestExercise, so
    ''' Items must hold only that type.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As CompoundInterestExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise As CompoundInterestExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' With several item columns each exercise is 8 narrower than the column, for example 300
    ''' becomes 292; a single column uses the full width.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim exerciseWidth As Integer
        If numberOfItemColumns > 1 Then
            exerciseWidth = columnWidth - 8
        Else
            exerciseWidth = columnWidth
        End If

        For Each exercise As CompoundInterestExercise In Items
            exercise.ReCalculateDimensions(exerciseWidth)
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' The same scrambled sequence reorders both ValueSets and Items, so position c in each still
    ''' refers to the same exercise; sequence(c) is the source index for new position c, and Items
    ''' must have at least as many entries as ValueSets.
    ''' </summary>
    Public Overrides Sub Shuffle()
        ' Make safe copies of the existing exercises
        Dim safeValueSets As New TCollection(Of CompoundInterestValueSet)
        Dim safeExercises As New ItemCollection
        Dim sequence As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        For c As Integer = 0 To ValueSets.Count - 1
            safeValueSets.Add(ValueSets(sequence(c)))
            safeExercises.Add(Items(sequence(c)))
        Next

        ' Add items back to original collections in new sequence
        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As CompoundInterestValueSet In safeValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exercise As Exercise In safeExercises
            Items.Add(exercise)
        Next
    End Sub
#End Region

#Region " Reading and Writing "
    ''' <summary>
    ''' Writes one element named by ElementName with General properties, base activity content, then
    ''' a ValueSets element holding each value set's XML; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' Write General Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write Activity properties.
        writer = MyBase.WriteElement(writer)

        ' Write the ValueSets.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As CompoundInterestValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and base options, with no value sets, so reading options restores
    ''' configuration without generated data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Locates the ValueSets element under the current node (the True argument lets the current
    ''' node match itself), then reads each child element as one value set from its own child
    ''' elements. Value sets are appended without clearing the list first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            ' Read the ValueSets.
            Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetsIterator.MoveNext()

            Dim valueSetIterator As XPathNodeIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
            ' With no child elements, no value sets are added and ValueSets stays as it was.
            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext
                    Dim valueSet As New CompoundInterestValueSet
                    Dim valueSetItrtr As XPathNodeIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueSetItrtr)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End If

    End Sub
#End Region

#Region " Editing "
    ''' <summary>
    ''' Returns True only when the item is a CompoundInterestExercise and its Edit call succeeds;
    ''' the answer bank entry at its ExerciseIndex is then replaced with the edited solution string.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim compoundInterestExercise As CompoundInterestExercise = TryCast(item, CompoundInterestExercise)
                If compoundInterestExercise IsNot Nothing Then
                    If compoundInterestExercise.Edit Then
                        AnswerBank.ChangeAnswerBank(compoundInterestExercise.ExerciseIndex, compoundInterestExercise.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The editor receives a cloned template collection rather than ProblemTemplates itself, plus
    ''' every current generation setting, and the result of UpdateProblemTemplates becomes the
    ''' return value.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Dim editor As New CompoundInterestTemplateEditor(CType(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), TemplatesFilePath)
        editor.PrincipalRangeHigh = PrincipalRangeHigh
        editor.PrincipalRangeLow = PrincipalRangeLow
        editor.RateRangeHigh = RateRangeHigh
        editor.RateRangeLow = RateRangeLow
        editor.RateDecimals = RateDecimals
        editor.TimeRangeHigh = TimeRangeHigh
        editor.TimeRangeLow = TimeRangeLow
        editor.PrincipalDistribution = PrincipalDistribution
        editor.RoundPrincipal = RoundPrincipal
        editor.PrincipalShowCents = PrincipalShowCents
        editor.CompoundingRates = CompoundingRates
        Return UpdateProblemTemplates(editor)
    End Function

#End Region

#Region " Cloning "
    ''' <summary>
    ''' MemberwiseClone copies fields by reference, so _valueSets is replaced with a cloned
    ''' collection to give the copy its own list; the base Clone overload then handles the inherited
    ''' members.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim compoundInterest As CompoundInterest = CType(MemberwiseClone(), CompoundInterest)

        ' Clone the _valueSets.
        compoundInterest._valueSets = CType(ValueSets.Clone(), TCollection(Of CompoundInterestValueSet))

        ' Clone the base.
        compoundInterest = CType(Clone(compoundInterest), CompoundInterest)

        Return compoundInterest
    End Function
#End Region

End Class
End Namespace
