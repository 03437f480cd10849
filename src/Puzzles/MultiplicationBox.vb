' Defines a multiplication box exercise set: the options shown in the property grid, generation of
' value sets, and the exercises that display them. ExerciseSetGenerate and SetupAfterOpen run the
' same chain. Value sets are filled first, by generation or by ReadElement. CreateExercises then
' wraps each set, CreateStructure builds each exercise's table, and RefreshStructure formats and
' measures it. ValueSets and Items are kept index-aligned, one value set per exercise. Shuffle
' reorders both collections together. XML output nests the value sets under a ValueSets element in
' the same namespace that ReadElement searches.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.MyStrings
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint


Namespace Puzzles
''' <summary>
''' Holds the data object for the MultiplicationBox exerciseset
''' </summary>
Public Class MultiplicationBox : Inherits ExerciseSet

#Region "Member Variables"
    ''' <summary>
    ''' One value set per exercise. Entry i backs Items(i) after CreateExercises, and the two stay
    ''' paired through Shuffle.
    ''' </summary>
    Dim _valueSets As New TCollection(Of MultiplicationBoxValueSet)
    Dim _boxSize As MultiplicationBoxSizeEnumeration = MultiplicationBoxSizeEnumeration.ThreeX
    Dim _hidden As MultiplicationBoxHiddenEnumeration = MultiplicationBoxHiddenEnumeration.Fifty
    Dim _rangeHigh As Integer = 10
    Dim _rangeLow As Integer = 1
    Dim _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Stored as text ("0" by default) and passed unchanged to ApplyValues during generation.
    ''' </summary>
    Dim _decimals As String = CStr(0)
#End Region

#Region "Property Accessors"
    Public ReadOnly Property ValueSets() As TCollection(Of MultiplicationBoxValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("2 x 2", "3 x 3", "4 x 4", "5 x 5")>
    Public Property BoxSize() As MultiplicationBoxSizeEnumeration
        Set(ByVal value As MultiplicationBoxSizeEnumeration)
            _boxSize = value
        End Set
        Get
            Return _boxSize
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("10%", "20%", "30%", "40%", "50%", "60%", "70%", "80%")>
    Public Property Hidden() As MultiplicationBoxHiddenEnumeration
        Set(ByVal value As MultiplicationBoxHiddenEnumeration)
            _hidden = value
        End Set
        Get
            Return _hidden
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True)>
    <SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh() As Integer
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
        Get
            Return _rangeHigh
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True)>
    <SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow() As Integer
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
        Get
            Return _rangeLow
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As DistributionEnumeration
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
        Get
            Return _distribution
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True)>
    <System.ComponentModel.TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.EditorAttribute(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Decimals() As String
        Set(ByVal Value As String)
            _decimals = Value
        End Set
        Get
            Return _decimals
        End Get
    End Property
#End Region

#Region "GetProperties Method"
    ''' <summary>
    ''' Populates PropertyGrid with Exercise Set Option Properties
    ''' </summary>
    ''' <param name="propGrid">PropertyGrid to populate</param>
    ''' <remarks>Any changes to this method may require modifying the Get/Set Methods below</remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim initialEnumerator As SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim lastEnumerator As SmartPropertyGrid.PropertyEnumerator = Nothing

        initialEnumerator = GetInitialProperties(propGrid)

        ' For radio-button properties, HeightMultiplier is the number of displayed choices, so
        ' every option gets a row. BoxSize has four displayed values, giving a multiplier of 4.
        lastEnumerator = propGrid.AppendProperty(initialEnumerator, 3, "Box Size", Me, "BoxSize", "")
        lastEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        lastEnumerator.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook()
        lastEnumerator.Property.HeightMultiplier = lastEnumerator.Property.Value.GetDisplayedValues.Length
        ' The ExerciseSetGenerate tag is applied to every option added here.
        lastEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        lastEnumerator.Property.Comment = "Sets the size of the addition box as number of rows by number of columns."

        ' Built with the current culture's number format, so the comment reads "-999 to 999" in a
        ' culture using a plain minus sign. The values match the PropertyValidatorMinMax bounds on
        ' RangeHigh and RangeLow.
        Dim minMaxString As String = CInt(-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & CInt(999).ToString("N0", CultureInfo.CurrentCulture)
        lastEnumerator = propGrid.AppendProperty(initialEnumerator, 1, "Range High", Me, "RangeHigh", "")
        lastEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & minMaxString
        lastEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        lastEnumerator = propGrid.AppendProperty(initialEnumerator, 1, "Range Low", Me, "RangeLow", "")
        lastEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & minMaxString
        lastEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        lastEnumerator = propGrid.AppendProperty(initialEnumerator, 3, "Distribution", Me, "Distribution", "")
        lastEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        lastEnumerator.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook()
        lastEnumerator.Property.HeightMultiplier = lastEnumerator.Property.Value.GetDisplayedValues.Length
        lastEnumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        lastEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        lastEnumerator = propGrid.AppendProperty(initialEnumerator, 8001, "Decimals", Me, "Decimals", "")
        lastEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        lastEnumerator.Property.Comment = "Sets the number of decimal places in the numbers."

        lastEnumerator = propGrid.AppendProperty(initialEnumerator, 3, "Hidden Values", Me, "Hidden", "")
        lastEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        lastEnumerator.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook()
        lastEnumerator.Property.HeightMultiplier = lastEnumerator.Property.Value.GetDisplayedValues.Length
        lastEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        lastEnumerator.Property.Comment = "Sets the approximate percentage of values that are hidden."

        ' GetFinalProperties runs after all of this class's own entries have been appended.
        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "Constructors"
    Public Sub New()
        ElementName = "Puzzles.MultiplicationBox"
        Name = "Multiplication Box"
        NumberOfExercises = 1
        Instructions.Text = "Solve."
        Title.Text = Name
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
    End Sub
#End Region

    ''' <summary>
    ''' The order matters: new value sets must exist before exercises can wrap them, and exercises
    ''' must exist before their tables are built. The base step runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub


    ''' <summary>
    ''' CreateExercises builds only from ValueSets, so the value sets must already be loaded,
    ''' normally by ReadElement, before this runs.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Structure refresh comes after the base refresh.
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim valueSet As MultiplicationBoxValueSet
        ' Both bounds come from the options. The low bound is passed through CheckMinValue
        ' together with the high bound before any values are applied.
        Dim lowAddInstance As Integer = Me.RangeLow
        Dim highAddInstance As Integer = Me.RangeHigh
        Dim x As Integer
        Dim loopCount As Integer

        'Get high lowAddInstance & range
        lowAddInstance = MyMath.Utilities.CheckMinValue(lowAddInstance, highAddInstance)


        'Reset Variable Arrays
        ValueSets.Clear()

        DuplicateCount = 0
        'For each exercise in the set...
        For x = 0 To Me.NumberOfExercises - 1
            'Initialize the loopCount (used to prevent infinite loop if solutions aren't found)
            loopCount = 0
            'Create a new value pair...
            Do
                valueSet = New MultiplicationBoxValueSet
                valueSet.BoxSize = CInt(Me.BoxSize)
                valueSet.ValuesTable.Build(CInt(Me.BoxSize))
                valueSet.ValuesTable.ApplyValues(lowAddInstance, highAddInstance, CInt(Me.Hidden), My.Forms.FormWorkspace.MyRandom, Distribution, Decimals)
                valueSet.ValuesTable.CalculateAnswers()

                'Check for duplicates and if the new pair is not in the array, add it and quit checking...
                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    'If it is in the array and loopcount is at limit start allowing duplicates
                    'This is done to prevent infinite loops if solution is exhausted or impossible
                    If loopCount = 50 Then
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                loopCount += 1
            Loop While loopCount <= 50
        Next
        ' ShowDuplicates is only ever set to True here, never cleared.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' A set counts as a duplicate when every cell position holds the same value as that position
    ''' in an earlier set. Cells are compared by index, so every set must have the same cell count.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As MultiplicationBoxValueSet) As Boolean
        Dim VS As Integer
        Dim cellIndex As Integer

        'Check each existing value set for a matching cell value
        For VS = 0 To ValueSets.Count - 1
            ' When every cell matches, the inner loop runs to completion, leaving cellIndex equal
            ' to Count. That is the test on the next line. A stored set with no cells also leaves
            ' cellIndex at 0 = Count, so it matches any candidate.
            For cellIndex = 0 To ValueSets(VS).ValuesTable.Cells.Count - 1
                If ValueSets(VS).ValuesTable.Cells.Item(cellIndex).Value <> valueSet.ValuesTable.Cells.Item(cellIndex).Value Then
                    Exit For
                End If
            Next
            If cellIndex = ValueSets(VS).ValuesTable.Cells.Count Then Return True
        Next

        'Return False if no duplicate was found
        Return False
    End Function

    ''' <summary>
    ''' Items are rebuilt from scratch. Each exercise wraps the same value set object held in
    ''' ValueSets, and its ExerciseIndex is its position. EditItem uses that index to address the
    ''' answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim i As Integer
        Dim exercise As MultiplicationBoxExercise
        For i = 0 To ValueSets.Count - 1
            exercise = New MultiplicationBoxExercise(ValueSets.Item(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' CalculateDimensions reads each table's Height and Width. It therefore runs only after the
    ''' format and numbering refresh has been applied to every exercise.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As MultiplicationBoxExercise
        For Each exercise In Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' A single scrambled index list drives both collections. With scrambler 2,0,1, for example,
    ''' the new order is set 2, set 0, set 1 for both ValueSets and Items, so each exercise keeps
    ''' its value set. ExerciseIndex values are left as they were.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New TCollection(Of MultiplicationBoxValueSet)
        Dim shuffledItems As New ItemCollection
        Dim scrambler As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        Dim i As Integer
        For i = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(ValueSets(scrambler(i)))
            shuffledItems.Add(Me.Items.Item(scrambler.Item(i)))
        Next
        ValueSets.Clear()
        Me.Items.Clear()
        Dim valueSet As MultiplicationBoxValueSet
        For Each valueSet In shuffledValueSets
            ValueSets.Add(valueSet)
        Next
        Dim exercise As Exercise
        For Each exercise In shuffledItems
            Me.Items.Add(exercise)
        Next
    End Sub
#Region "XML Methods"
    ''' <summary>
    ''' Writes the General properties, then the base content, then a ValueSets wrapper holding one
    ''' child per value set, all inside an element named by ElementName.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'Write Item Begin
        writer.WriteStartElement(Me.ElementName, "http://www.mathpublisher.example")
        'Write Item content
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.mathpublisher.example")
        For Each valueSet As MultiplicationBoxValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        'Write Item ending --write additional element data before this point --
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes the General properties and base options but no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function


    ''' <summary>
    ''' Properties and base content are read before the value sets. Each element child of the first
    ''' ValueSets descendant in the namespace becomes a new set, and each set receives an iterator
    ''' over that child's own element children. Sets are appended to ValueSets. No exercises are
    ''' built here.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        Dim myIterator As XPathNodeIterator
        Dim childIterator As XPathNodeIterator
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        myIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.mathpublisher.example", True)
        myIterator.MoveNext()
        myIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
        If myIterator.Count > 0 Then
            Dim valueSet As MultiplicationBoxValueSet
            Do While myIterator.MoveNext
                valueSet = New MultiplicationBoxValueSet
                childIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(childIterator)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub


#End Region


    Public Overrides Function EditItem(item As Item) As Boolean
        ' Returns False for Nothing, for items that are not exercises, and for exercises of
        ' another class.
        If item Is Nothing Then Return False
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As MultiplicationBoxExercise = TryCast(item, MultiplicationBoxExercise)
            If exercise IsNot Nothing Then
                ' The answer bank changes only when Edit reports success.
                ' MultiplicationBoxExercise.Edit shows a message and returns False, so this branch
                ' is not reached for that class.
                If exercise.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function


    Public Overrides Function Clone() As Object
        Dim newBox As MultiplicationBox
        ' MemberwiseClone would leave the copy sharing the value set collection, so the collection
        ' is cloned and stored on the copy. The copy is then passed to the Clone(newBox) overload,
        ' and its result is what gets returned.
        newBox = CType(Me.MemberwiseClone, MultiplicationBox)
        newBox._valueSets = CType(Me.ValueSets.Clone, TCollection(Of MultiplicationBoxValueSet))
        newBox = CType(Me.Clone(newBox), MultiplicationBox)
        Return newBox
    End Function


End Class
End Namespace
