' Defines a counting-money exercise set. It keeps a collection of currency units and a list of
' value sets, where each value set holds the coins or notes of one exercise, and it builds the
' page's exercises from those value sets. Generation runs GenerateNewData, SetOptions,
' SetSolutions, CreateExercises and CreateStructure in that order, and ValueSets and Items stay
' parallel, so entry i of one matches entry i of the other. The currency collection comes from a
' per-user XML file when it is empty, from the saved document, or from the collection editor.
' Property-grid rows carry generate, update or refresh tags that match the work each setting
' needs.
Imports ZallaLor.MathResourceStudio7.Answers
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
Public Class CountingMoney
    Inherits DocData.ExerciseSet

#Region " Fields "

    ''' <summary>
    ''' Path of the currency collection file, set when the user's file is loaded. It is handed to
    ''' the collection editor and taken back from it when the editor closes with OK.
    ''' </summary>
    Private m_filePath As String = String.Empty
    ''' <summary>
    ''' Only the Currency setter sets this flag. The field initializer of _currency bypasses the
    ''' setter, so a new instance starts with False. ReadElement checks the flag to decide whether
    ''' to rebuild an empty collection from the per-currency file.
    ''' </summary>
    Private m_isLegacyFileOpen As Boolean

#End Region

#Region " Class Properties "

    ''' <summary>
    ''' One value set per exercise, in the same order as Items. CreateExercises, EditItem and
    ''' Shuffle rely on that pairing.
    ''' </summary>
    Private _valueSets As New TCollection(Of CountingMoneyValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of CountingMoneyValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Holds all known units, active or not, and GenerateNewData draws only from the active ones.
    ''' The collection is written and read with the element, and EditElement1 and Clone replace it
    ''' as a whole.
    ''' </summary>
    Private _myCurrencyCollection As New TCollection(Of CurrencyUnit)
    Public ReadOnly Property MyCurrencyCollection() As TCollection(Of CurrencyUnit)
        Get
            Return _myCurrencyCollection
        End Get
    End Property

#End Region

#Region " Element Properties "

    ''' <summary>
    ''' SetSolutions copies this onto every value set before the solutions are calculated.
    ''' </summary>
    Private _currencyDisplay As CurrencyDisplayEnumeration = CurrencyDisplayEnumeration.SystemDefault
    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Dollar", "Pound", "Euro (preceding)", "Euro (trailing)", "System Default"})> _
    Public Property CurrencyDisplay() As CurrencyDisplayEnumeration
        Get
            Return _currencyDisplay
        End Get
        Set(ByVal Value As CurrencyDisplayEnumeration)
            _currencyDisplay = Value
        End Set
    End Property

    Private _currency As CountingMoneyCurrencyEnumeration = CountingMoneyCurrencyEnumeration.UnitedStates
    Public Property Currency() As CountingMoneyCurrencyEnumeration
        Get
            Return _currency
        End Get
        Set(ByVal Value As CountingMoneyCurrencyEnumeration)
            _currency = Value
            ' Any assignment marks the element. ReadElement rebuilds the collection for this
            ' currency only when this flag is set and the collection read from the file is empty.
            m_isLegacyFileOpen = True
        End Set
    End Property

    Private _collectionEditor As String = String.Empty
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property CollectionEditor() As String
        Get
            Return _collectionEditor
        End Get
        Set(ByVal Value As String)
            ' Whatever is assigned is replaced by an empty string, so the property always reads
            ' empty. The grid row bound to it acts only as the edit button for the currency
            ' collection.
            Value = String.Empty
            _collectionEditor = Value
        End Set
    End Property


    ''' <summary>
    ''' Pipe-separated choices for the number of units per exercise. GenerateNewData turns this text
    ''' into the per-exercise counts.
    ''' </summary>
    Private _numberOfUnits As String = "3|4|5"
    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), Editor(GetType(EditorMoneyUnits), GetType(UITypeEditor))> _
       Public Property NumberOfUnits() As String
        Get
            Return _numberOfUnits
        End Get
        Set(ByVal Value As String)
            _numberOfUnits = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only while units are drawn in GenerateNewData, so a change takes effect only when new
    ''' data is generated.
    ''' </summary>
    Private _unitOrder As CountingMoneyUnitOrderEnumeration = CountingMoneyUnitOrderEnumeration.Random
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Descending", "Ascending", "Random"})> _
 Public Property UnitOrder() As CountingMoneyUnitOrderEnumeration
        Get
            Return _unitOrder
        End Get
        Set(ByVal Value As CountingMoneyUnitOrderEnumeration)
            _unitOrder = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by SetOptions, which sets each unit's display side from it.
    ''' </summary>
    Private _unitSide As CountingMoneyUnitSideEnumeration = CountingMoneyUnitSideEnumeration.Obverse
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Obverse", "Reverse", "Mixed"})> _
 Public Property UnitSide() As CountingMoneyUnitSideEnumeration
        Get
            Return _unitSide
        End Get
        Set(ByVal Value As CountingMoneyUnitSideEnumeration)
            _unitSide = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto each value set by SetSolutions. The labels offer no cents or one of three cent
    ''' symbols.
    ''' </summary>
    Private _answerAsCents As AnswerAsCentsEnumeration = AnswerAsCentsEnumeration.None
    <Browsable(True), PropertyValueDisplayedAs(New String() {"No", "¢", "c", "p"})> _
    Public Property AnswerAsCents() As AnswerAsCentsEnumeration
        Get
            Return _answerAsCents
        End Get
        Set(ByVal Value As AnswerAsCentsEnumeration)
            _answerAsCents = Value
        End Set
    End Property

    ''' <summary>
    ''' Percent of the actual picture size, limited by the validator to 50 through 100.
    ''' RefreshStructure passes it to every exercise.
    ''' </summary>
    Private _moneySize As Integer = 100
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 100), _
    BrowsableAttribute(True)> _
    Public Property MoneySize() As Integer
        Get
            Return _moneySize
        End Get
        Set(ByVal Value As Integer)
            _moneySize = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by RefreshStructure twice: once for each exercise's format and once through
    ''' SetUnitLines for line visibility.
    ''' </summary>
    Private _unitLines As Boolean
    <BrowsableAttribute(True), _
     PropertyValueDisplayedAs(New String() {"", ""})> _
 Public Property UnitLines() As Boolean
        Get
            Return _unitLines
        End Get
        Set(ByVal Value As Boolean)
            _unitLines = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Builds this element's grid rows between the shared opening and closing rows. Settings that
    ''' change which units are drawn carry the generate tag. Settings read by SetOptions and
    ''' SetSolutions carry the update tag. Settings that only RefreshStructure reads carry the
    ''' refresh tag.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim root As PropertyEnumerator = Nothing
        Dim item As PropertyEnumerator = Nothing

        root = GetInitialProperties(propGrid)

        ' The edit button carries the generate tag because EditElement1 regenerates exercises
        ' after the editor closes with OK.
        item = propGrid.AppendProperty(root, Enumerations.PropertyIdEnumeration.ButtonEditElement1, "Edit Currency Collection", Me, "CollectionEditor", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        item.Property.ImageIndex = 0
        item.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        item.Property.Comment = "Opens the currency collection editor."

        item = propGrid.AppendProperty(root, 1, "Number of Units", Me, "NumberOfUnits", "")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        item.Property.Comment = "Sets the number of money units in each exercise."

        item = propGrid.AppendProperty(root, 3, "Unit Order", Me, "UnitOrder", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        item.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives one row of height per displayed label, so the three order choices get three rows
        ' for their radio buttons.
        item.Property.HeightMultiplier = item.Property.Value.GetDisplayedValues.Length
        item.Property.Comment = "Determines the order the money units are presented in."
        item.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        item = propGrid.AppendProperty(root, 3, "Unit Side", Me, "UnitSide", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        item.Property.Value.Look = New PropertyRadioButtonLook
        item.Property.HeightMultiplier = item.Property.Value.GetDisplayedValues.Length
        item.Property.Comment = "Sets the facing side of the money."
        item.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        item = propGrid.AppendProperty(root, 5, "Money Size", Me, "MoneySize", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "Sets the size of the money as a percent of actual picture size. Valid values: 50% - 100%."

        item = propGrid.AppendProperty(root, 2, "Unit Lines", Me, "UnitLines", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        item.Property.Value.Look = New PropertyCheckboxLook
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "Determines whether a line is provided under each money unit."

        item = propGrid.AppendProperty(root, 3, "Currency Symbol", Me, "CurrencyDisplay", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        item.Property.Value.Look = New PropertyRadioButtonLook
        item.Property.HeightMultiplier = item.Property.Value.GetDisplayedValues.Length
        item.Property.Comment = "Sets the currency symbol. Select System Default to use the current currency symbol and formatting as determined by Region Settings in the Windows Control Panel."
        item.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        item = propGrid.AppendProperty(root, 3, "Answer as Cents", Me, "AnswerAsCents", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        item.Property.Value.Look = New PropertyRadioButtonLook
        item.Property.HeightMultiplier = item.Property.Value.GetDisplayedValues.Length
        item.Property.Comment = "Determines whether the answer is in cents and sets the symbol for cents."
        item.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName becomes the XML start element written by WriteElement. The per-row choice is
    ''' turned off and fixed at one, and ReadElement also restores that layout for legacy files.
    ''' </summary>
    Public Sub New()
        Me.ElementName = "ConsumerMath.CountingMoney"
        Name = "Counting Money"
        Instructions.Text = "Add the coins."
        Title.Text = Name
        HasAnswerBank = True
        HasExercisesPerRow = False
        ExercisesPerRow = Enumerations.QuestionsPerRowEnumeration.One
        MyExercisesPerRow = 1
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' The user's collection is loaded only when none is held yet, so a collection from the
        ' document or the editor is not added to here. SetOptions follows GenerateNewData so the
        ' chosen sides apply to the newly drawn units. SetSolutions comes before CreateExercises
        ' so each exercise is built from a value set that already has its solution.
        If MyCurrencyCollection.Count = 0 Then LoadCurrentCurrencyCollection()
        GenerateNewData()
        SetOptions()
        'Set the calculated solutions.
        SetSolutions()
        'Generate the exercises and the structure.
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Rebuilds exercises from the value sets read by ReadElement without drawing new data or
        ' calling SetOptions, so the saved units keep their order. RefreshStructure then applies
        ' fonts, colors, money size and lines before the base setup receives the width.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        'the calculated solutions may change
        SetOptions()
        SetSolutions()

        ' The existing value sets keep their units and no exercises are rebuilt. Under Mixed,
        ' however, SetOptions draws each unit's side again.
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub ExerciseSetUpdateSecondary()
        ' Runs the same sequence as ExerciseSetGenerate, including the base ExerciseSetGenerate
        ' call, so a secondary update also draws a completely new set of exercises.
        If MyCurrencyCollection.Count = 0 Then LoadCurrentCurrencyCollection()
        GenerateNewData()
        SetOptions()
        'Set the calculated solutions.
        SetSolutions()
        'Generate the exercises and the structure.
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub Refresh()
        ' The base refresh runs first, then RefreshStructure applies this element's appearance,
        ' numbering, money size and unit lines to every exercise.
        MyBase.Refresh()
        'Show the changes.
        RefreshStructure()
    End Sub

#End Region

    ''' <summary>
    ''' Appends the units found in the user's collection file; every caller shown checks that the
    ''' collection is empty first. An empty path, a document that comes back as Nothing, or a file
    ''' whose data type is not CurrencyCollection leaves the collection as it was.
    ''' </summary>
    Private Sub LoadCurrentCurrencyCollection()
        Dim myDoc As New Xml.XmlDocument

        'Get the path of the collection file for this user.
        m_filePath = FileUtilities.AcquireCurrencyCollectionFilePath()
        If m_filePath = String.Empty Then Return

        Try
            myDoc = XmlUtilities.GetNewXmlDocumentForRead(m_filePath)
            If myDoc Is Nothing Then Exit Sub

            Dim MyNav As XPathNavigator
            Dim MyNodeIterator As XPathNodeIterator
            Dim newUnit As CurrencyUnit

            'Create the XPath navigator for the DataDocument and verify that this XML Data file is of the correct type.
            MyNav = myDoc.CreateNavigator
            If Not XmlUtilities.DataFileTypeIsMatch(MyNav, "CurrencyCollection") Then Exit Sub

            'Set the navigator for the data file.
            MyNav = myDoc.CreateNavigator

            'If element contains child nodes, load them.
            MyNodeIterator = MyNav.SelectDescendants("CurrencyUnits", "http://www.zallalor.com", True)
            ' Moves to the first CurrencyUnits element. Each of its element children is one unit,
            ' and that child's own element children are what CurrencyUnit.ReadXml reads.
            MyNodeIterator.MoveNext()
            MyNodeIterator = MyNodeIterator.Current.SelectChildren(XPathNodeType.Element)
            If MyNodeIterator.Count > 0 Then
                Do While MyNodeIterator.MoveNext
                    newUnit = New CurrencyUnit
                    Dim myIter2 As XPathNodeIterator
                    myIter2 = MyNodeIterator.Current.SelectChildren(XPathNodeType.Element)

                    newUnit.ReadXml(myIter2)

                    Me.MyCurrencyCollection.Add(newUnit)
                Loop
            End If

        Finally
            ' The document reference is dropped whether loading finished or left early.
            myDoc = Nothing
        End Try

    End Sub

    Private Function LoadDefaultMoneyImages() As Boolean
        Return True
    End Function

    Public Overrides Sub GenerateNewData()
        'The array containing the number of money units per exercise.
        Dim unitCounts As Integer()
        ' Entry i of this array becomes the unit count of exercise i. The counts are built from
        ' the NumberOfUnits text with 100 requested.
        unitCounts = Utilities.GetRandomIntegerArray(Me.NumberOfUnits, 100)

        Dim currencyCollection As New TCollection(Of CurrencyUnit)
        Dim currentUnit As CurrencyUnit
        'Add only the active units.
        For Each currentUnit In Me.MyCurrencyCollection
            ' Drawing works from clones of the active units rather than from the stored
            ' collection's own entries.
            If currentUnit.IsActive Then currencyCollection.Add(CType(currentUnit.Clone, CurrencyUnit))
        Next
        ' With no active unit nothing can be drawn. Returning before the Clear leaves the previous
        ' value sets and DuplicateCount as they were.
        If currencyCollection.Count = 0 Then Exit Sub

        ValueSets.Clear()
        Me.DuplicateCount = 0
        Dim newValueSet As CountingMoneyValueSet
        'Create this many value sets.
        Dim unitsPerExercise As Integer
        Dim index As Integer
        Dim i As Integer
        ' Each exercise gets up to 1001 draws. Tries runs from 0, and a set that is not a
        ' duplicate is kept at once. On the draw where tries is 1000, a duplicate is kept anyway
        ' and counted, after which tries becomes 1001 and the loop ends. For example, if all 5
        ' exercises end this way, DuplicateCount is 5.
        For i = 0 To (NumberOfExercises - 1)
            Dim tries As Integer = 0
            Do
                'Determine the number of money units for this exercise.
                unitsPerExercise = unitCounts(i)
                newValueSet = New CountingMoneyValueSet

                Dim j As Integer
                For j = 0 To (unitsPerExercise - 1)
                    'Get a random index.
                    index = FormWorkspace.MyRandom.Next(0, currencyCollection.Count)
                    ' Each drawn unit is cloned again, so two draws of the same unit are separate
                    ' entries and SetOptions under Mixed can give them different sides.
                    newValueSet.CurrencyUnits.Add(CType(currencyCollection(index).Clone, CurrencyUnit))
                    ' Sorting after each addition leaves the list in value order once the last
                    ' unit is added. Random keeps the order in which units were drawn.
                    Select Case Me.UnitOrder
                        Case CountingMoneyUnitOrderEnumeration.Ascending
                            newValueSet.CurrencyUnits.Sort(New CompareUnitByValue(True))
                        Case CountingMoneyUnitOrderEnumeration.Descending
                            newValueSet.CurrencyUnits.Sort(New CompareUnitByValue(False))
                        Case CountingMoneyUnitOrderEnumeration.Random
                    End Select
                Next

                If Not Me.IsDuplicate(newValueSet) Then
                    Me.ValueSets.Add(newValueSet)
                    Exit Do
                Else
                    'The value set is a duplicate; keep it only on the last try.
                    If tries = 1000 Then
                        Me.ValueSets.Add(newValueSet)
                        Me.DuplicateCount += 1
                    End If
                End If
                tries += 1
            Loop Until tries > 1000
        Next
        ' ShowDuplicates is set only when at least one duplicate was kept; this method does not
        ' clear it otherwise.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Compares against every value set already kept in this run using the value set's own IsEqual.
    ''' Because ValueSets was just cleared, the first exercise is never a duplicate.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As CountingMoneyValueSet) As Boolean
        Dim i As Integer
        Dim existingValueSet As CountingMoneyValueSet
        For i = 0 To (Me.ValueSets.Count - 1)
            existingValueSet = Me.ValueSets(i)
            If existingValueSet.IsEqual(valueSet) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Applies UnitSide to every unit of every value set: 0 for obverse and 1 for reverse. Under
    ''' Mixed each unit gets a fresh Next(2) draw, which yields 0 or 1, so rerunning this under
    ''' Mixed changes the sides each time.
    ''' </summary>
    Private Sub SetOptions()
        Select Case Me.UnitSide
            Case CountingMoneyUnitSideEnumeration.Obverse
                'Set all units as obverse.
                Dim valueSet As CountingMoneyValueSet
                Dim unit As CurrencyUnit
                For Each valueSet In Me.ValueSets
                    For Each unit In valueSet.CurrencyUnits
                        unit.DisplaySide = 0
                    Next
                Next
            Case CountingMoneyUnitSideEnumeration.Reverse
                'Set all units as reverse.
                Dim valueSet As CountingMoneyValueSet
                Dim unit As CurrencyUnit
                For Each valueSet In Me.ValueSets
                    For Each unit In valueSet.CurrencyUnits
                        unit.DisplaySide = 1
                    Next
                Next
            Case CountingMoneyUnitSideEnumeration.Mixed
                'Set the units to either side.
                Dim valueSet As CountingMoneyValueSet
                For Each valueSet In Me.ValueSets
                    Dim unit As CurrencyUnit
                    For Each unit In valueSet.CurrencyUnits
                        unit.DisplaySide = FormWorkspace.MyRandom.Next(2)
                    Next
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Copies the current symbol and cents settings onto each value set before CalculateSolution,
    ''' so the solution text follows what the grid now holds.
    ''' </summary>
    Private Sub SetSolutions()
        Dim valueSet As CountingMoneyValueSet
        For Each valueSet In Me.ValueSets
            valueSet.CurrencyDisplay = Me.CurrencyDisplay
            valueSet.AnswerAsCents = Me.AnswerAsCents
            valueSet.CalculateSolution()
        Next
    End Sub

    'Creates the exercises from the value sets.
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim i As Integer
        Dim newExercise As CountingMoneyExercise
        For i = 0 To (Me.ValueSets.Count - 1)
            ' ExerciseIndex records the position that EditItem later uses to replace the matching
            ' answer bank entry.
            newExercise = New CountingMoneyExercise(Me.ValueSets(i))
            newExercise.ExerciseIndex = i
            Me.Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim currentExercise As Exercise
        For Each currentExercise In Me.Items
            currentExercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim currentExercise As CountingMoneyExercise
        For Each currentExercise In Me.Items
            ' Formatting comes before CalculateDimensions, so sizes are measured with the current
            ' font, money size and unit lines. Answer lines and unit line visibility are set only
            ' after all exercises are measured.
            currentExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.MoneySize, Me.UnitLines)
            currentExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            currentExercise.CalculateDimensions()
        Next

        Me.SetAnswerLines()

        Me.SetUnitLines()
    End Sub

    ''' <summary>
    ''' Makes all exercises share one solution width and one units width so their columns line up.
    ''' The numbering width is taken from the last exercise in the loop. For example, columnWidth
    ''' 500, numbering 40 and a widest solution of 80 give 500 - 40 - 80 - 4 - 30 = 346 for the
    ''' units.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim maxSolutionWidth As Integer
        Dim exerciseNumberingAreaWidth As Integer
        Dim currentExercise As CountingMoneyExercise
        For Each currentExercise In Me.Items
            If currentExercise.SolutionWidth > maxSolutionWidth Then maxSolutionWidth = currentExercise.SolutionWidth
            exerciseNumberingAreaWidth = currentExercise.ExerciseNumberingAreaWidth
        Next

        Dim maxUnitsWidth As Integer = columnWidth - exerciseNumberingAreaWidth - maxSolutionWidth - 4 - 30
        For Each currentExercise In Me.Items
            currentExercise.SolutionWidth = maxSolutionWidth
            currentExercise.CurrencyUnitsWidth = maxUnitsWidth
            currentExercise.ReCalculateDimensions(maxUnitsWidth)
        Next
    End Sub

    Public Sub SetAnswerLines()
        Dim currentExercise As Exercise
        For Each currentExercise In Me.Items
            currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Sub SetUnitLines()
        Dim currentExercise As CountingMoneyExercise
        For Each currentExercise In Items
            currentExercise.SetUnitLineVisibility(UnitLines)
        Next
    End Sub

    ''' <summary>
    ''' One scrambled index list reorders both lists, so value set i and exercise i stay paired. For
    ''' example, with scrambled indexes 2, 0, 1 both lists become old entries 2, 0 then 1. The
    ''' copies are taken before clearing because the loop reads from the very lists being replaced.
    ''' </summary>
    Public Overrides Sub Shuffle()
        'Store values sets and exercises.
        Dim valueSetCollection As New TCollection(Of CountingMoneyValueSet)
        Dim exerciseCollection As New ItemCollection
        Dim scrambledIndexes As TCollection(Of Integer)
        scrambledIndexes = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        Dim i As Integer
        For i = 0 To (Me.ValueSets.Count - 1)
            valueSetCollection.Add(ValueSets.Item(scrambledIndexes.Item(i)))
            exerciseCollection.Add(Me.Items(scrambledIndexes.Item(i)))
        Next

        'Reload from the vault.
        Me.ValueSets.Clear()
        Me.Items.Clear()
        Dim valueSet As CountingMoneyValueSet
        For Each valueSet In valueSetCollection
            Me.ValueSets.Add(valueSet)
        Next
        Dim storedExercise As Exercise
        For Each storedExercise In exerciseCollection
            Me.Items.Add(storedExercise)
        Next
    End Sub

#Region " I/O "

    ''' <summary>
    ''' Writes the General properties, the base data, the full currency collection and then every
    ''' value set, all inside one element named by ElementName. A saved document therefore carries
    ''' its own units and exercises.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If myWriter Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write the start element tag.
        myWriter.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")

        myWriter = MyBase.WriteElement(myWriter)

        myWriter = MyCurrencyCollection.WriteXml(myWriter, "CurrencyUnits")

        myWriter.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim valueSet As CountingMoneyValueSet
        For Each valueSet In ValueSets
            myWriter = valueSet.WriteXml(myWriter)
        Next
        myWriter.WriteEndElement() 'ValueSets

        'Write the end tag for the root element.
        myWriter.WriteEndElement()

        'Return the writer.
        Return myWriter
    End Function

    ''' <summary>
    ''' Options carry only the General properties and the base options. The currency collection and
    ''' value sets are left out.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If myWriter Is Nothing Then Throw New ArgumentNullException("writer")

        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")

        myWriter = MyBase.WriteOptions(myWriter)

        'Return the writer.
        Return myWriter
    End Function

    ''' <summary>
    ''' Reads in the same order WriteElement writes. ReadProperties runs before the legacy check, so
    ''' any Currency assignment it makes is already reflected in the flag.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal myIterator As XPathNodeIterator)
        If myIterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(myIterator, Me, "General", False)

        'Read the general properties.
        MyBase.ReadElement(myIterator)

        'Read the currency collection.
        MyCurrencyCollection.ReadXml(myIterator, "CurrencyUnits", "ConsumerMath.CurrencyUnit")

        Dim isPopulateMyCollection As Boolean
        'Update data if existing data file is legacy.
        If Me.MyCurrencyCollection.Count = 0 AndAlso Me.m_isLegacyFileOpen Then
            Me.SetCurrencyCollectionFilePath()
            Me.LoadCurrentCurrencyCollection()
            Me.ExercisesPerRow = Enumerations.QuestionsPerRowEnumeration.One
            isPopulateMyCollection = True
        End If

        ' Only the first ValueSets element is used. Each of its element children is one value set,
        ' and that child's own children go to the value set's ReadXml.
        Dim MyNodeIterator As XPathNodeIterator = myIterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        MyNodeIterator.MoveNext()
        MyNodeIterator = MyNodeIterator.Current.SelectChildren(XPathNodeType.Element)

        If MyNodeIterator.Count > 0 Then
            Do While MyNodeIterator.MoveNext()
                Dim valueSet As New CountingMoneyValueSet
                ' Only in the legacy case, each value set receives its own clone of the
                ' just-loaded collection before its data is read.
                If isPopulateMyCollection Then
                    valueSet.CurrencyUnitCollection = CType(Me.MyCurrencyCollection.Clone, TCollection(Of CurrencyUnit))
                End If
                Dim myIter As XPathNodeIterator = MyNodeIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(myIter)
                Me.ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Chooses a file inside the currency collections folder according to Currency. Custom, Generic
    ''' and any value not listed all map to the Generic file. The path is stored in the app settings
    ''' just before ReadElement calls LoadCurrentCurrencyCollection.
    ''' </summary>
    Private Sub SetCurrencyCollectionFilePath()
        Dim currencyCollectionFilePath As String = String.Empty

        Select Case Me.Currency
            Case CountingMoneyCurrencyEnumeration.Australian
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection AUD.xml"
            Case CountingMoneyCurrencyEnumeration.Canadian
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection CAD.xml"
            Case CountingMoneyCurrencyEnumeration.European
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection EUR.xml"
            Case CountingMoneyCurrencyEnumeration.Custom, CountingMoneyCurrencyEnumeration.Generic
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection Generic.xml"
            Case CountingMoneyCurrencyEnumeration.GreatBritain
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection GBP.xml"
            Case CountingMoneyCurrencyEnumeration.NewZealand
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection NZD.xml"
            Case CountingMoneyCurrencyEnumeration.UnitedStates
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection USD.xml"
            Case Else
                currencyCollectionFilePath = FileUtilities.AcquireCurrencyCollectionsFolder & "\currency collection Generic.xml"
        End Select

        FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = currencyCollectionFilePath
    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: the General properties first, then the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal myIterator As XPathNodeIterator)
        If myIterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(myIterator, Me, "General", False)

        MyBase.ReadOptions(myIterator)
    End Sub

#End Region

#Region " Element Menu "

    ''' <summary>
    ''' Only exercise items that are CountingMoneyExercise can be edited; anything else, or an edit
    ''' that returns False, gives False. After a confirmed edit, the answer bank entry at the
    ''' exercise's index gets the new solution string.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim moneyExercise As CountingMoneyExercise = TryCast(item, CountingMoneyExercise)

            If moneyExercise Is Nothing Then Return False

            If moneyExercise.Edit Then
                'Update the answer bank.
                Me.AnswerBank.ChangeAnswerBank(moneyExercise.ExerciseIndex, moneyExercise.AcquireStringSolution)

                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The editor works on a clone, so cancelling leaves MyCurrencyCollection and the file path
    ''' unchanged. On OK the edited collection is cloned back and ExerciseSetGenerate draws new
    ''' exercises from it. The return value is True only for OK, and Using disposes the form on
    ''' every path.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using editor As New FormCurrencyCollection
            editor.MyCurrencyCollection = CType(MyCurrencyCollection.Clone, TCollection(Of CurrencyUnit))
            editor.FilePath = m_filePath

            Dim result As DialogResult = editor.ShowDialog
            If result = DialogResult.OK Then
                _myCurrencyCollection = CType(editor.MyCurrencyCollection.Clone, TCollection(Of CurrencyUnit))
                m_filePath = editor.FilePath
                Me.ExerciseSetGenerate()
            End If

            Return result = DialogResult.OK
        End Using
    End Function

#End Region

    ''' <summary>
    ''' MemberwiseClone copies references, so both collections are replaced with the results of
    ''' their own Clone methods before the base Clone completes the copy. Without this, the copy
    ''' would hold the same collection objects as this instance.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedElement As CountingMoney
        clonedElement = CType(Me.MemberwiseClone, CountingMoney)
        clonedElement._valueSets = CType(Me.ValueSets.Clone, TCollection(Of CountingMoneyValueSet))
        clonedElement._myCurrencyCollection = CType(Me.MyCurrencyCollection.Clone, TCollection(Of CurrencyUnit))
        clonedElement = CType(MyBase.Clone(clonedElement), CountingMoney)
        Return clonedElement
    End Function

End Class
End Namespace
