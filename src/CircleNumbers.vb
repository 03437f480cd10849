Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid


Public Class CircleNumbers
    Inherits ExerciseSet

#Region "PROPERTIES"
    ''' <summary>
    ''' Both range bounds accept 0 to 999999 in the grid, and GenerateNewData takes the larger of
    ''' the two as its top.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999), Browsable(True)> _
    Public Property RangeHigh() As Integer = 100

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999), Browsable(True)> _
    Public Property RangeLow() As Integer = 1

    ''' <summary>
    ''' The count of numbers shown in each exercise, 2 to 8; GenerateNewData always fills each
    ''' exercise to exactly this count.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 8), Browsable(True)> _
    Public Property NumbersPerExercise() As Integer = 5

    ''' <summary>
    ''' Decimal places, 0 to 3, set the scale factor 10 ^ DecimalPlaces used when numbers are drawn.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 3), Browsable(True)> _
    Public Property DecimalPlaces() As Integer = 0

    <PropertyValueDisplayedAs("Biggest", "Even", "Odd", "Smallest", "Smallest and Biggest"), Browsable(True)> _
    Public Property Task() As CircleNumbersEnumeration = CircleNumbersEnumeration.Biggest

    <PropertyValueDisplayedAs("", ""), Browsable(True)> _
    Public Property EnhanceHorizontalReadability() As Boolean = False
#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parentEnum As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim propEnum As PropertyEnumerator

        propEnum = propGrid.AppendProperty(parentEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 999,999"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(parentEnum, 2, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 999,999"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(parentEnum, 3, "Numbers per Exercise", Me, "NumbersPerExercise", "")
        propEnum.Property.Comment = "Sets how many numbers each exercise shows. Valid values: 2 to 8"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(parentEnum, 4, "Decimal Places", Me, "DecimalPlaces", "")
        propEnum.Property.Comment = "Sets the number of decimal places of the numbers. Valid values: 0 to 3"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Task is tagged ExerciseSetUpdate rather than ExerciseSetGenerate, which matches
        ' ExerciseSetUpdate below: it keeps the numbers and only recomputes the solutions.
        propEnum = propGrid.AppendProperty(parentEnum, 5, "Task", Me, "Task", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The row is as tall as the number of choices, one radio button per displayed value.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Sets which numbers are to be circled."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        propEnum = propGrid.AppendProperty(parentEnum, 6, "Enhance Horizontal Readability", Me, "EnhanceHorizontalReadability", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Sets whether horizontal numbers are set in equal columns with lines between them."
        ' Readability is tagged Refresh because it changes only the layout, which RefreshStructure
        ' recomputes.
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh

        GetFinalProperties(propGrid)
    End Sub

#Region "COLLECTIONS"
    Private _valueSets As New TCollection(Of CircleNumbersValueSet)
#End Region

#Region "CONSTRUCTOR"
    Public Sub New()
        ElementName = "CircleNumbers"
        Name = "Circle the Numbers"
        Instructions.Text = "Circle the numbers."
        Title.Text = Name
        HasAnswerBank = False
        NumberOfExercises = 10
    End Sub
#End Region

#Region "EXERCISE SET GENERATE"
    ''' <summary>
    ''' The order matters: numbers first, then solutions for the current Task, then exercises built
    ''' from the value sets, then their structure, and the base step last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After opening, the value sets already come from ReadElement, so nothing is generated.
    ''' Solutions, exercises and layout are rebuilt from them, and the format is refreshed before
    ''' the base setup.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        Call MyBase.Refresh()

        RefreshStructure()
    End Sub

    ''' <summary>
    ''' The numbers are kept but Task is applied again, so changing Task never draws new numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    Private Sub SetSolutions()
        For Each valueSet As CircleNumbersValueSet In _valueSets
            ' Task is copied into each value set before CalculateSolution runs, because Task can
            ' change after the numbers were drawn.
            valueSet.Task = Me.Task
            valueSet.CalculateSolution()
        Next valueSet
    End Sub
#End Region

#Region "GENERATE NEW DATA"
    Public Overrides Sub GenerateNewData()
        Dim lowValue As Integer = MyMath.Utilities.CheckMinValue(Me.RangeLow, Me.RangeHigh)
        Dim highValue As Integer = Math.Max(Me.RangeLow, Me.RangeHigh)
        ' With 2 decimal places, the scale is 100, and a range of 1 to 5 gives draw bounds of 100
        ' and 501. A drawn 347 becomes 3.47, so no number has more than DecimalPlaces places.
        Dim scale As Integer = CInt(10 ^ DecimalPlaces)
        Dim numbers As TCollection(Of Decimal)
        Dim valueSet As CircleNumbersValueSet

        _valueSets.Clear()
        DuplicateCount = 0

        For index As Integer = 0 To NumberOfExercises - 1
            ' Up to 1001 attempts are made at a set that no earlier exercise has; on the last
            ' attempt, a duplicate is kept and counted.
            For count As Integer = 0 To 1000
                numbers = New TCollection(Of Decimal)
                ' Numbers within one exercise differ whenever the range allows it.
                For attempt As Integer = 0 To 100
                    If numbers.Count = NumbersPerExercise Then Exit For
                    Dim number As Decimal = CDec(Utilities.GetRandomInteger(lowValue * scale, highValue * scale + 1)) / scale
                    ' A repeated number is rejected until the last attempt, when it is added
                    ' anyway.
                    If Not numbers.Contains(number) OrElse attempt = 100 Then numbers.Add(number)
                Next
                ' Any numbers still missing are added without a repeat check, so a narrow range
                ' such as 1 to 3 with five numbers still yields five, some of them repeated.
                Do While numbers.Count < NumbersPerExercise
                    numbers.Add(CDec(Utilities.GetRandomInteger(lowValue * scale, highValue * scale + 1)) / scale)
                Loop

                valueSet = New CircleNumbersValueSet
                valueSet.DecimalPlaces = DecimalPlaces
                valueSet.Task = Task
                valueSet.Copy(numbers)

                ' A set that is not a duplicate ends the attempts. A duplicate on the last attempt
                ' is still added, so there is always one set per exercise.
                If Not IsDuplicate(valueSet) Then
                    _valueSets.Add(valueSet)
                    Exit For
                ElseIf count = 1000 Then
                    _valueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
            Next
        Next

        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Sets are compared through IsEqual on their numbers only; Task and decimal places are not
    ''' passed to it.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As CircleNumbersValueSet) As Boolean
        For Each existing As CircleNumbersValueSet In _valueSets
            If existing.IsEqual(valueSet.Numbers) Then Return True
        Next
        Return False
    End Function
#End Region

#Region "CREATE EXERCISES/STRUCTURE"
    Public Sub CreateExercises()
        Items.Clear()

        Dim newExercise As CircleNumbersExercise
        For index As Integer = 0 To _valueSets.Count - 1
            ' ExerciseIndex is the set's position, and each exercise is built from its own value
            ' set.
            newExercise = New CircleNumbersExercise(_valueSets(index))
            newExercise.ExerciseIndex = index
            Items.Add(newExercise)
        Next
    End Sub

    ''' <summary>
    ''' CreateStructure must follow CreateExercises, since it builds the layout of the exercises now
    ''' in Items.
    ''' </summary>
    Public Sub CreateStructure()
        For Each currentExercise As Exercise In Items
            currentExercise.CreateStructure()
        Next
    End Sub
#End Region

#Region "REFRESH STRUCTURE"
    Public Sub RefreshStructure()
        Dim maxLabelWidth As Integer

        ' The first pass applies fonts, colours, orientation and readability, and finds the widest
        ' label across all exercises. Dimensions are computed only in the second pass, once that
        ' width is known.
        For Each currentExercise As CircleNumbersExercise In Items
            currentExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Orientation, EnhanceHorizontalReadability)
            currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            maxLabelWidth = Math.Max(maxLabelWidth, currentExercise.GetGreatestLabelWidth())
        Next

        ' With enhanced readability every number of the set takes the widest one's width.
        For Each currentExercise As CircleNumbersExercise In Items
            currentExercise.HorizontalLabelWidth = maxLabelWidth
            currentExercise.CalculateDimensions()
            currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
#End Region

#Region "SHUFFLE"
    Public Overrides Sub Shuffle()
        Dim valueSets As New TCollection(Of CircleNumbersValueSet)
        Dim exercises As New ItemCollection
        ' One scrambled list of indices reorders the value sets and the exercises with the same
        ' permutation, so each exercise stays with its value set; with indices 2, 0, 1 the third
        ' pair comes first. The existing exercises are reused and renumbered, not rebuilt.
        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(_valueSets.Count)

        For index As Integer = 0 To _valueSets.Count - 1
            valueSets.Add(_valueSets(scrambledIntegers(index)))
            exercises.Add(Items(scrambledIntegers(index)))
        Next

        _valueSets.Clear()
        Items.Clear()

        For index As Integer = 0 To valueSets.Count - 1
            _valueSets.Add(valueSets(index))
            CType(exercises(index), Exercise).ExerciseIndex = index
            Items.Add(exercises(index))
        Next
    End Sub
#End Region

#Region "XML READ/WRITE/CLONE"
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The element holds the General properties, then the base element's content, then
        ' ValueSets with one child per set. ReadElement reads them back in this order.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As CircleNumbersValueSet In _valueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets

        writer.WriteEndElement() 'ElementName
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            ' Only the first ValueSets element is read, and each of its child elements becomes one
            ' value set appended to _valueSets.
            Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)

            Dim newValueSet As CircleNumbersValueSet
            While valueSetIterator.MoveNext
                newValueSet = New CircleNumbersValueSet
                ' ReadXml reads the attributes from the current node, then each child number.
                newValueSet.ReadXml(valueSetIterator.Current.SelectChildren(XPathNodeType.Element))
                _valueSets.Add(newValueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    Public Overrides Function EditItem(ByVal selectedItem As Item) As Boolean
        ' Only exercises are edited. The structure is rebuilt and True is returned only when Edit
        ' returns True; any other item, or an edit that returns False, gives False.
        If selectedItem IsNot Nothing AndAlso selectedItem.ItemType = ItemTypeEnumeration.Exercise Then
            Dim circleExercise As CircleNumbersExercise = TryCast(selectedItem, CircleNumbersExercise)
            If circleExercise IsNot Nothing AndAlso circleExercise.Edit Then
                circleExercise.CreateStructure()
                Return True
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the value set list, so it is replaced by a clone before the Clone
        ' overload completes the copy.
        Dim ex As CircleNumbers = MyBase.MemberwiseClone
        ex._valueSets = CType(_valueSets.Clone, TCollection(Of CircleNumbersValueSet))
        ex = CType(Clone(ex), CircleNumbers)
        Return ex
    End Function
#End Region

End Class
