Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint.SmartPropertyGrid

Namespace Probability
''' <summary>
''' Spinners with numbered sectors: find the probability of landing on two of the numbers and
''' on an even or an odd number, as a decimal, a percent or a fraction.
''' </summary>
Public Class Spinners
    Inherits ExerciseSet

    ''' <summary>
    ''' One value set per spinner; Shuffle swaps in a new collection, so other code should go
    ''' through ValueSets each time rather than keep a reference.
    ''' </summary>
    Private _valueSets As New TCollection(Of SpinnerValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of SpinnerValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Sector counts separated by "|"; GenerateNewData parses them.
    ''' </summary>
    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
     Editor(GetType(Properties.Editors.EditorSpinnerValues), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property NumberOfSectors As String = "4|6|8"

    ''' <summary>
    ''' Tagged for an update, so changing the format recalculates solutions without making new
    ''' spinners.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Decimal", "Percent", "Fraction"})>
    Public Property ProbabilityFormat As ProbabilityFormatEnumeration = ProbabilityFormatEnumeration.IsFraction

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 100, 300)>
    Public Property SpinnerSize As Integer = 160

    <Browsable(True)>
    Public Property QuestionPrefix As String = "Probability of"

    <Browsable(True)>
    Public Property AlternateEven As String = "an even number"

    <Browsable(True)>
    Public Property AlternateOdd As String = "an odd number"

    Public Sub New()
        ElementName = "Probability.Spinners"
        Name = "Probability Spinner"
        Instructions.Text = "Find the probability."
        Title.Text = Name
        NumberOfExercises = 4
        HasAnswerBank = True
        Appearance.HasBackgroundGrid = False
    End Sub

    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim prop As PropertyEnumerator

        prop = propGrid.AppendProperty(parent, 8001, "Number of Sectors", Me, "NumberOfSectors", "")
        ' Changing the counts makes new spinners.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the numbers of sectors the spinners may have."

        prop = propGrid.AppendProperty(parent, 3, "Probability Format", Me, "ProbabilityFormat", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' One row per displayed choice, so all three radio buttons fit.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets how the probabilities are written."

        prop = propGrid.AppendProperty(parent, 5, "Spinner Size", Me, "SpinnerSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' Size and text changes only redraw the spinners, and the data stays the same.
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the spinner size in 100ths of an inch. Valid values: 100 to 300."

        prop = propGrid.AppendProperty(parent, 1, "Question Text", Me, "QuestionPrefix", "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the text before each value asked about."

        prop = propGrid.AppendProperty(parent, 1, "Even Text", Me, "AlternateEven", "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the text used to ask about even numbers."

        prop = propGrid.AppendProperty(parent, 1, "Odd Text", Me, "AlternateOdd", "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the text used to ask about odd numbers."

        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: data, then solutions, then exercises built from them, then their
        ' structure.
        GenerateNewData()
        CalculateSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(width As Integer)
        ' Rebuilds exercises from the value sets that ReadElement loaded and applies the current
        ' formatting.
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
        ' Keeps the same spinners but recomputes the answers, for example in a new probability
        ' format.
        CalculateSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>Each spinner takes one of the chosen sector counts at random.</summary>
    Public Overrides Sub GenerateNewData()
        ValueSets.Clear()
        DuplicateCount = 0
        Dim counts As New List(Of Integer)
        ' "4|x|1|6" gives counts 4 and 6: parts that fail to parse or are below 2 are dropped.
        For Each part As String In NumberOfSectors.Split("|"c)
            Dim count As Integer
            If Integer.TryParse(part, count) AndAlso count > 1 Then counts.Add(count)
        Next
        ' If nothing usable is left, every spinner gets 4 sectors.
        If counts.Count = 0 Then counts.Add(4)
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New SpinnerValueSet
            ' Each listed entry is equally likely, so repeating one weights it: "4|4|6" gives 4
            ' sectors two times in three.
            valueSet.NumberOfSectors = counts(FormWorkspace.MyRandom.Next(counts.Count))
            valueSet.CreateHitValues()
            ValueSets.Add(valueSet)
        Next
    End Sub

    Private Sub CalculateSolutions()
        For Each valueSet As SpinnerValueSet In ValueSets
            ' The odd/even counts are not saved, so a spinner read from a file counts its sectors.
            If valueSet.WaysToHitOddEven.Count = 0 Then valueSet.CreateOddEvenValues(valueSet.HitValues)
            valueSet.CalculateSolution(ProbabilityFormat)
        Next
    End Sub

    Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New SpinnerExercise(ValueSets(i))
            ' The index matches the position in ValueSets, so the answer bank entry can be updated
            ' after an edit.
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Sub RefreshStructure()
        For Each exercise As SpinnerExercise In Items
            ' Format and numbering are applied first so the dimensions are measured with the new
            ' font, spinner size and question text.
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, SpinnerSize, QuestionPrefix, AlternateEven, AlternateOdd)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim scrambled As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim shuffled As New TCollection(Of SpinnerValueSet)
        For i As Integer = 0 To ValueSets.Count - 1
            ' Value sets are copied in the scrambled order into a new collection that replaces the
            ' old one.
            shuffled.Add(ValueSets(scrambled(i)))
        Next
        _valueSets = shuffled
        ' Exercises are rebuilt so their indexes and drawings follow the new order.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        ' Layout is general properties, base content, then a ValueSets element with one child per
        ' spinner; ReadElement looks for that element.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As SpinnerValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return MyBase.WriteOptions(writer)
    End Function

    ''' <summary>Each value set reads its properties and collections from its own element.</summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        ' With matchSelf set to True, the current node itself may be the ValueSets element;
        ' MoveNext positions on the first match.
        Dim nodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        nodes.MoveNext()
        ' Each child element of ValueSets holds one spinner.
        nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
        Do While nodes.MoveNext()
            Dim valueSet As New SpinnerValueSet
            ' Select(".") gives an iterator over just this node, and MoveNext positions it there,
            ' as ReadXml expects.
            Dim one As XPathNodeIterator = nodes.Current.Select(".")
            one.MoveNext()
            valueSet.ReadXml(one)
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(item As Item) As Boolean
        Dim exercise As SpinnerExercise = TryCast(item, SpinnerExercise)
        ' Only real exercises whose edit dialog was accepted update the answer bank.
        If exercise IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
            Return True
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim copy As Spinners = CType(MemberwiseClone(), Spinners)
        ' The copy gets its own collection instead of sharing this one through MemberwiseClone.
        copy._valueSets = CType(ValueSets.Clone, TCollection(Of SpinnerValueSet))
        Return CType(Clone(copy), Spinners)
    End Function
End Class
End Namespace
