Imports System.Globalization
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid
Imports System.Xml.XPath
Imports System.Xml

Namespace Puzzles
''' <summary>
''' Diamond math: two numbers with their sum and product in a diamond. The task gives either the
''' two numbers (find the sum and product) or the sum and product (find the numbers), or a mix.
''' </summary>
Public Class DiamondMath
    Inherits ExerciseSet

    ''' <summary>
    ''' One value set per diamond; CreateExercises rebuilds Items from these sets.
    ''' </summary>
    Private _valueSets As New TCollection(Of DiamondMathValueSet)

    Public ReadOnly Property ValueSets() As TCollection(Of DiamondMathValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#Region "Public Properties"
    ''' <summary>
    ''' Mixed lets GenerateNewData choose the task for each diamond separately.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Find the sum and product", "Find the two numbers", "Mixed"})>
    Public Property Task() As DiamondMathTaskType = DiamondMathTaskType.AddendsFactorsToSumProduct

    ''' <summary>
    ''' Held to -999..999; GenerateNewData also passes RangeLow through CheckMinValue against this
    ''' value before drawing.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh() As Integer = 10

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow() As Integer = 1

    ''' <summary>
    ''' A pipe list of decimal place counts such as 0|1. ConverterGeneric shows it as 0, 1 in the
    ''' grid, and EditorDecimalPlaces edits it.
    ''' </summary>
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))>
    Public Property Decimals() As String = "0"

    ''' <summary>
    ''' The diamond size in hundredths of an inch, held to 100..300.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 100, 300)>
    Public Property DiamondSize() As Integer = 150

    ''' <summary>
    ''' Adds this puzzle's properties between the shared ones from GetInitialProperties and
    ''' GetFinalProperties. A missing grid is treated as an argument error.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim iterator As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim prop As PropertyEnumerator

        prop = propGrid.AppendProperty(iterator, 3, "Task", Me, "Task", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives one row per displayed option, so with three options the property is three rows
        ' high and every radio button shows.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the exercise task."

        ' Formatted with the current culture's group separator, for example "-999 to 999".
        Dim strRange As String = (-999).ToString("N0", CultureInfo.CurrentCulture) + " to " _
                                    + 999.ToString("N0", CultureInfo.CurrentCulture)

        prop = propGrid.AppendProperty(iterator, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " + strRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(iterator, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " + strRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(iterator, 8001, "Decimals", Me, "Decimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in the numbers."

        prop = propGrid.AppendProperty(iterator, 5, "Diamond Size", Me, "DiamondSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' DiamondSize is the only property here tagged Refresh; the others are tagged
        ' ExerciseSetGenerate.
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the diamond size in 100ths of an inch. Valid values: 100 to 300."

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Defaults are six diamonds, with no answer bank, answer lines or background grid.
    ''' </summary>
    Public Sub New()
        ElementName = "Puzzles.DiamondMath"
        Name = "Diamond Math"
        NumberOfExercises = 6
        Instructions.Text = "Solve."
        Title.Text = Name

        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
    End Sub
#End Region

#Region "Public Subs"
    ''' <summary>
    ''' The order matters: new value sets come first, then exercises built from them, then each
    ''' exercise's structure, and only then does the base class finish generation.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Does not call GenerateNewData, so the value sets read by ReadElement are kept. Exercises are
    ''' rebuilt from them, then formatted.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs before the diamonds are restyled with the current appearance and size.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Two numbers from the range (with a decimal place count drawn from Decimals); Mixed picks
    ''' the task of each diamond at random.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' low comes from CheckMinValue with RangeHigh, while high is used as set.
        Dim low As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)
        Dim high As Integer = RangeHigh
        ' Two decimal place counts per diamond: places(2i) for the first number and places(2i + 1)
        ' for the second.
        Dim places As Integer() = MyMath.Utilities.GetDecimalPlaces(Decimals, 2 * NumberOfExercises)
        ValueSets.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As DiamondMathValueSet = Nothing
            ' Up to 51 tries per diamond. When every try clashes with an earlier diamond, the last
            ' try is kept anyway and counted in DuplicateCount.
            For attempt As Integer = 0 To 50
                valueSet = New DiamondMathValueSet
                valueSet.Task = Task
                ' For Mixed, each try draws 0 or 1 and casts it to DiamondMathTaskType.
                If Task = DiamondMathTaskType.Mixed Then valueSet.Task = CType(FormWorkspace.MyRandom.Next(2), DiamondMathTaskType)
                valueSet.FirstValue = GetValue(low, high, places(2 * i))
                valueSet.SecondValue = GetValue(low, high, places(2 * i + 1))
                ' Runs before the duplicate check, which compares Sum and Product.
                valueSet.CalculateSolutions()
                If Not IsDuplicate(valueSet) Then Exit For
                If attempt = 50 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        ' Keeping any duplicate turns on ShowDuplicates.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Draws a whole number of steps of 1/10^places across low..high. The + 1 is needed because
    ''' Next's upper bound is exclusive, so it lets high itself come up. Example: low 1, high 10 and
    ''' places 1 draw from 10..100, and a draw of 57 gives 5.7.
    ''' </summary>
    Private Shared Function GetValue(ByVal low As Integer, ByVal high As Integer, ByVal places As Integer) As Decimal
        Dim scale As Integer = CInt(10 ^ places)
        Return CDec(FormWorkspace.MyRandom.Next(low * scale, high * scale + 1)) / scale
    End Function

    ''' <summary>
    ''' Two diamonds count as the same when both their sum and product match, so 2 and 3 clash with
    ''' 3 and 2. Only sets already added are compared.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As DiamondMathValueSet) As Boolean
        For Each other As DiamondMathValueSet In ValueSets
            If other.Sum = valueSet.Sum AndAlso other.Product = valueSet.Product Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from ValueSets. ExerciseIndex records each exercise's position, which
    ''' EditItem uses to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New DiamondMathExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' Every item must be a DiamondMathExercise, or the For Each cast throws.
        For Each exercise As DiamondMathExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, DiamondSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Dimensions are computed in a second pass, after every diamond has its format and number
        ' set.
        For Each exercise As DiamondMathExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Applies one scrambled order to both ValueSets and Items, so each exercise stays paired with
    ''' its value set; for example, the order 2, 0, 1 puts the third diamond first. Both lists must
    ''' be the same length.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New TCollection(Of DiamondMathValueSet)
        Dim exercises As New ItemCollection
        Dim scrambled As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(ValueSets(scrambled(i)))
            exercises.Add(Items(scrambled(i)))
        Next
        ' The originals are cleared only after both new orders are built, because building them
        ' reads the old positions.
        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As DiamondMathValueSet In shuffledValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exercise As Exercise In exercises
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes the element, its General properties, the base content, and then a ValueSets element
    ''' holding each set. ReadElement finds ValueSets by search, not by position.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As DiamondMathValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        ' The first end closes ValueSets and the second closes the puzzle element.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options hold only the property settings and no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then
            Return
        End If
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        ' Searches the descendants for the first ValueSets element. Each child element of it
        ' becomes one value set, read from that child's own elements and appended to ValueSets.
        Dim iChildNodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iChildNodes.MoveNext()
        iChildNodes = iChildNodes.Current.SelectChildren(XPathNodeType.Element)
        Do While iChildNodes.MoveNext()
            Dim valueSet As New DiamondMathValueSet
            valueSet.ReadXml(iChildNodes.Current.SelectChildren(XPathNodeType.Element))
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then
            Return
        End If
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Only exercise items are edited. After a successful Edit, the answer bank entry at the
    ''' exercise's index is replaced with its new solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim exercise As DiamondMathExercise = TryCast(item, DiamondMathExercise)
        If exercise IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone would share the value set collection, so the copy gets ValueSets.Clone
    ''' instead. The base Clone then fills in the inherited state.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim puzzle As DiamondMath = CType(MemberwiseClone(), DiamondMath)
        puzzle._valueSets = CType(ValueSets.Clone, TCollection(Of DiamondMathValueSet))
        puzzle = CType(MyBase.Clone(puzzle), DiamondMath)
        Return puzzle
    End Function
#End Region

End Class
End Namespace
