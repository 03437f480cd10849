Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' "a + __ = sum": a sum from its range and a first addend from its own (never above the sum); the
''' pupil finds the missing addend. Numbers(0) is the first addend, Numbers(1) the missing one.
''' </summary>
Public Class MakeSum
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' One NumberGroup per exercise. GenerateNewData or ReadElement fills it, and CreateExercises
    ''' turns it into the items.
    ''' </summary>
    Public Property NumberSet As New NumberSet
    Public Property Sum() As New MakeSumProperties
    Public Property FirstAddend() As New MakeFirstAddendProperties

    Public Sub New()
        ElementName = "MakeSum"
        Name = "Make Sum"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name
        HasAnswerBank = True
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim category As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(category, 3, "Exercise Orientation", Me, "Orientation", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The property is made as many rows tall as it has choices, so each radio button gets its
        ' own row.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the exercise orientation."

        Sum.GetProperties(propGrid, category, "Sum")
        FirstAddend.GetProperties(propGrid, category, "First Addend")
        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim sumLow As Integer = NumberSet.CheckMinValue(Sum.RangeLow, Sum.RangeHigh)
        Dim addendLow As Integer = NumberSet.CheckMinValue(FirstAddend.RangeLow, FirstAddend.RangeHigh)
        ' The sum's ranges are built once, but the addend's ranges are rebuilt on every try
        ' because its bounds depend on that try's total.
        Dim sumRanges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(sumLow, Sum.RangeHigh)

        ' Earlier groups are thrown away and the duplicate count starts again for each new
        ' generation.
        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim group As New NumberGroup
            Dim addend1 As New Number
            Dim addend2 As New Number
            group.Numbers.Add(addend1)
            group.Numbers.Add(addend2)
            ' There are up to 1001 tries. If every try is a duplicate, the last pair is kept
            ' anyway and counted in DuplicateCount.
            For iterations As Integer = 0 To 1000
                Dim total As Long = Utilities.GetRandomLong(sumLow, Sum.RangeHigh, Sum.Distribution, sumRanges)
                ' Example: total 12 and a first-addend range of 1–20 give bounds 1–12, so 7 leaves
                ' 5. If the addend's low were 15, low drops to 12, which forces 12 + 0.
                Dim high As Long = Math.Min(total, FirstAddend.RangeHigh)
                Dim low As Long = Math.Min(addendLow, high)
                addend1.GeneratedValue = Utilities.GetRandomLong(low, high, FirstAddend.Distribution, Utilities.SetRanges(low, high))
                ' The missing addend is whatever the sum leaves after the first addend; it can't
                ' go below zero as long as GetRandomLong stays within low..high.
                addend2.GeneratedValue = total - addend1.GeneratedValue
                If NumberSet.CheckForDuplicates(i, group) = False Then Exit For
                If iterations = 1000 Then DuplicateCount += 1
            Next
            NumberSet.Groups.Add(group)
        Next
        ' ShowDuplicates is only ever set here, never cleared.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Items are rebuilt from NumberSet, with each number's ModifiedValue reset to GeneratedValue.
    ''' The solution is calculated before the structure is created.
    ''' </summary>
    Private Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim group As NumberGroup = NumberSet.Groups(i)
            group.VerticalOrientation = (Orientation = OrientationEnumeration.Vertical)
            For Each number As Number In group.Numbers
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
            Next
            Dim exercise As New MakeSumExercise(group)
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            exercise.CreateStructure(Orientation)
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Every item is cast to MakeSumExercise. Fonts, number style and answer lines are applied
    ''' first, and the dimensions are calculated last because they depend on them.
    ''' </summary>
    Private Sub RefreshStructure()
        For Each exercise As MakeSumExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Order matters: new numbers, then the exercises built from them, then formatting, then the
    ''' base class.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        RefreshStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' An update keeps the current numbers and only rebuilds and restyles the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        CreateExercises()
        RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' After opening, NumberSet already holds the groups ReadElement read.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, and then the exercises take the appearance and numbering fonts
    ''' and colours again.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' The element holds the options first and then an Exercises element with one child per
    ''' exercise.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As MakeSumExercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Sum, "Sum")
        XmlUtilities.WriteProperties(writer, FirstAddend, "FirstAddend")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        ' Only the first Exercises element found is used, and each of its child elements becomes
        ' one group.
        Dim exercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exercises.MoveNext()
        exercises = exercises.Current.SelectChildren(XPathNodeType.Element)
        While exercises.MoveNext()
            Dim group As New NumberGroup
            Dim numbers As XPathNodeIterator = exercises.Current.SelectChildren(XPathNodeType.Element)
            While numbers.MoveNext()
                Dim number As New Number
                ' The first attribute is read as the generated value and the second as the decimal
                ' places, so attribute order matters.
                numbers.Current.MoveToFirstAttribute()
                number.GeneratedValue = Long.Parse(numbers.Current.Value, CultureInfo.InvariantCulture)
                numbers.Current.MoveToNextAttribute()
                number.DecimalPlaces = Integer.Parse(numbers.Current.Value, CultureInfo.InvariantCulture)
                group.Numbers.Add(number)
                ' The navigator goes back to the number element so that MoveNext continues with
                ' the next sibling.
                numbers.Current.MoveToParent()
            End While
            NumberSet.Groups.Add(group)
        End While
    End Sub

    ''' <summary>
    ''' Options are read in the same sections, in the same order, that WriteOptions writes them.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Sum, "Sum", "MakeSumProperties")
        XmlUtilities.ReadProperties(iterator, FirstAddend, "FirstAddend", "MakeFirstAddendProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function Clone() As Object
        Dim copy As MakeSum = DirectCast(MemberwiseClone(), MakeSum)
        ' The number set and both property objects are cloned, so editing the copy leaves the
        ' original alone; the base Clone overload then finishes the copy.
        copy.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        copy.Sum = DirectCast(Sum.Clone, MakeSumProperties)
        copy.FirstAddend = DirectCast(FirstAddend.Clone, MakeFirstAddendProperties)
        copy = DirectCast(Clone(copy), MakeSum)
        Return copy
    End Function

End Class

''' <summary> How a hidden value is shown: a line, a box, or blank space. </summary>
Public Enum DisplayEnumeration
    Line
    Box
    Blank
End Enum
