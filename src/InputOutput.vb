Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Input/output tables: each exercise has its own rule (an operation and a rule value), inputs
''' from the input range and the outputs the rule gives. With table completion on, the output (or,
''' now and then, the input) of all rows but the first two is left for the pupil.
''' </summary>
Public Class InputOutput
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' The order matters because PropertyValueDisplayedAs on Operation lists its labels in this
    ''' same order.
    ''' </summary>
    Public Enum InputOutputOperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>
    ''' Holds the generated tables: these are what is saved and read back, and CreateExercises
    ''' rebuilds Items from them.
    ''' </summary>
    Friend Property ValueSets As New TCollection(Of InputOutputValueSet)

    <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")>
    Public Property Operation As InputOutputOperationEnumeration = InputOutputOperationEnumeration.Addition

    ''' <summary>
    ''' Each validator gives the minimum and maximum the grid accepts for that number.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 10)>
    Public Property NumberOfRows As Integer = 5

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property InputRangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property InputRangeLow As Integer = 0

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RuleRangeHigh As Integer = 10

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RuleRangeLow As Integer = 2

    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property TableCompletion As Boolean = True

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 60, 400)>
    Public Property TableWidth As Integer = 120

    <Browsable(True)>
    Public Property HeaderColor As Color = Color.LightGray

    ''' <summary>
    ''' ElementName is set first because IsActiveActivity is looked up by it.
    ''' </summary>
    Public Sub New()
        ElementName = "InputOutput"
        Name = "Input Output"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = "Complete the table."
        Title.Text = Name
        HasAnswerBank = False
        HasOrientation = False
        NumberOfExercises = 6
        ExercisesPerRow = 3
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim category As PropertyEnumerator = GetInitialProperties(propGrid)
        ' Operation is shown as radio buttons, and HeightMultiplier is the number of displayed
        ' values (four), which gives each button its own line.
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(category, 3, "Operation", Me, "Operation", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        ' Operation and the range and row settings carry ExerciseSetGenerate because
        ' GenerateNewData reads them. Completion, width and header colour carry Refresh because
        ' only RefreshStructure uses them.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the operation of the rules."
        AppendNumber(propGrid, category, "Rows", "NumberOfRows", "Sets the number of rows in each table.", PropertyTagEnumeration.ExerciseSetGenerate)
        AppendNumber(propGrid, category, "Input Range High", "InputRangeHigh", "Sets the high end of the input range. Valid values: 0 to 999", PropertyTagEnumeration.ExerciseSetGenerate)
        AppendNumber(propGrid, category, "Input Range Low", "InputRangeLow", "Sets the low end of the input range. Valid values: 0 to 999", PropertyTagEnumeration.ExerciseSetGenerate)
        AppendNumber(propGrid, category, "Rule Range High", "RuleRangeHigh", "Sets the high end of the rule values. Valid values: 1 to 99", PropertyTagEnumeration.ExerciseSetGenerate)
        AppendNumber(propGrid, category, "Rule Range Low", "RuleRangeLow", "Sets the low end of the rule values. Valid values: 1 to 99", PropertyTagEnumeration.ExerciseSetGenerate)
        propEnum = propGrid.AppendProperty(category, 2, "Table Completion", Me, "TableCompletion", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Determines whether some values are left blank for the pupil to complete."
        AppendNumber(propGrid, category, "Table Width", "TableWidth", "Sets the width of each table. Valid values: 60 to 400", PropertyTagEnumeration.Refresh)
        propEnum = propGrid.AppendProperty(category, 1, "Header Color", Me, "HeaderColor", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the background color of the table headers."
        GetFinalProperties(propGrid)
    End Sub

    Private Sub AppendNumber(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator, ByVal label As String, ByVal propertyName As String, ByVal comment As String, ByVal tag As PropertyTagEnumeration)
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(category, 1, label, Me, propertyName, "")
        propEnum.Property.Tag = tag
        propEnum.Property.Comment = comment
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim inputLow As Integer = MyMath.NumberSet.CheckMinValue(InputRangeLow, InputRangeHigh)
        Dim ruleLow As Integer = MyMath.NumberSet.CheckMinValue(RuleRangeLow, RuleRangeHigh)
        ValueSets.Clear()
        For e As Integer = 0 To NumberOfExercises - 1
            ' The upper bound of Next is exclusive, hence the + 1 on each high end: with the
            ' defaults, the rule is drawn from 2 to 10 and inputs from 0 to 20.
            Dim rule As Integer = FormWorkspace.MyRandom.Next(ruleLow, RuleRangeHigh + 1)
            Dim valueSet As New InputOutputValueSet
            Dim inputs As New List(Of Integer)
            For r As Integer = 0 To NumberOfRows - 1
                Dim input As Integer
                ' Up to 101 draws look for an input not yet in this table, and if every draw
                ' repeats, the last one is kept. A range such as 0 to 3 with 5 rows cannot give
                ' distinct inputs.
                For tries As Integer = 0 To 100
                    input = FormWorkspace.MyRandom.Next(inputLow, InputRangeHigh + 1)
                    ' For subtraction, an input below the rule is raised by the rule so the output
                    ' is not negative: rule 7 and draw 3 give input 10 and output 3. This can put
                    ' the input above InputRangeHigh.
                    If Operation = InputOutputOperationEnumeration.Subtraction AndAlso input < rule Then input += rule
                    If Not inputs.Contains(input) Then Exit For
                Next
                inputs.Add(input)
                Dim value As New InputOutputValue
                Select Case Operation
                    Case InputOutputOperationEnumeration.Subtraction : value.Input = input : value.Output = input - rule
                    Case InputOutputOperationEnumeration.Multiplication : value.Input = input : value.Output = input * rule
                    ' Division builds the input from the output so that it divides evenly: rule 4
                    ' and draw 5 give input 20 and output 5.
                    Case InputOutputOperationEnumeration.Division : value.Input = input * rule : value.Output = input
                    Case Else : value.Input = input : value.Output = input + rule
                End Select
                ' The first two rows show both values so the pupil can find the rule. From the
                ' third row on, one value is hidden: the input with a chance of one in four,
                ' otherwise the output.
                If r >= 2 Then
                    value.InputHidden = (FormWorkspace.MyRandom.Next(4) = 0)
                    value.OutputHidden = Not value.InputHidden
                End If
                valueSet.InputOutputValues.Add(value)
            Next
            ValueSets.Add(valueSet)
        Next
    End Sub

    Private Sub CreateExercises()
        ' Items is rebuilt from ValueSets on each call, and each exercise's ExerciseIndex follows
        ' its value set's position.
        Items.Clear()
        For index As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New InputOutputExercise(ValueSets(index))
            exercise.ExerciseIndex = index
            exercise.CreateStructure()
            Items.Add(exercise)
        Next
    End Sub

    Private Sub RefreshStructure()
        For Each exercise As InputOutputExercise In Items
            ' Formatting comes first and CalculateDimensions last, since the sizes depend on the
            ' font and on which cells are answers.
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, TableCompletion, TableWidth, HeaderColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' The steps run in order: new data, then exercises built from it, then layout, and only
        ' then the base class's own steps.
        GenerateNewData()
        CreateExercises()
        RefreshStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' After opening, ValueSets already holds what ReadElement read, so the exercises are built
        ' from it without new data.
        CreateExercises()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        ' The base refresh runs first, so the layout uses whatever that refresh has updated.
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub Shuffle()
        ' The value sets are reordered by a scrambled index list and the exercises are rebuilt, so
        ' each exercise's index and number follow the new order.
        Dim order As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim shuffled As New TCollection(Of InputOutputValueSet)
        For index As Integer = 0 To ValueSets.Count - 1
            shuffled.Add(ValueSets(order(index)))
        Next
        ValueSets = shuffled
        CreateExercises()
        RefreshStructure()
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' The set's element holds its options and then a ValueSets element with one child per
        ' value set, which is the shape ReadElement reads back.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As InputOutputValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        ' Only the first ValueSets descendant is used, and each of its element children is read as
        ' one value set and appended to ValueSets.
        Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
        While valueSetsIterator.MoveNext()
            Dim valueSet As New InputOutputValueSet
            valueSet.ReadXml(valueSetsIterator)
            ValueSets.Add(valueSet)
        End While
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ' This class's own properties are read from "General", where WriteOptions wrote them,
        ' before the base class reads its options.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the ValueSets collection, so the copy gets a new collection with
        ' each set cloned before the base Clone(copy) runs on it.
        Dim copy As InputOutput = DirectCast(MemberwiseClone(), InputOutput)
        copy.ValueSets = New TCollection(Of InputOutputValueSet)
        For Each valueSet As InputOutputValueSet In ValueSets
            copy.ValueSets.Add(DirectCast(valueSet.Clone, InputOutputValueSet))
        Next
        copy = DirectCast(Clone(copy), InputOutput)
        Return copy
    End Function

End Class
