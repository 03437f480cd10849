Option Explicit On
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Basic addition shown with pictures to count: both addends from 1 to 20, the sums optionally
''' kept within LimitSums.
''' </summary>
Public Class PictorialAddition
    Inherits BasicOperations

    ''' <summary>
    ''' Each option object is written and read as its own property group (Addend1, Addend2,
    ''' LimitSums) by WriteOptions and ReadOptions.
    ''' </summary>
    Public Property Addend1() As New PictorialAdditionAddend1
    Public Property Addend2() As New PictorialAdditionAddend2
    Public Property LimitSums() As New PictorialAdditionLimitSums

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = GetSecondaryProperties(propGrid)
        Addend1.GetProperties(propGrid, propEnum, "Addend 1")
        Addend2.GetProperties(propGrid, propEnum, "Addend 2")
        LimitSums.GetProperties(propGrid, propEnum, "Limit Sums")
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "PictorialAddition"
        Name = "Pictorial Addition"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name
        ExercisesPerRow = 2
    End Sub

    ''' <summary>
    ''' Builds NumberOfExercises two-number groups. Each addend comes from Random.Next(low,
    ''' RangeHigh + 1), whose upper bound is exclusive, so RangeHigh itself can be drawn.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low1 As Integer = NumberSet.CheckMinValue(Addend1.RangeLow, Addend1.RangeHigh)
        Dim low2 As Integer = NumberSet.CheckMinValue(Addend2.RangeLow, Addend2.RangeHigh)
        Dim sumMinimum As Integer = NumberSet.CheckMinValue(LimitSums.MinimumSum, LimitSums.MaximumSum)

        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim numberGroup As New NumberGroup
            Dim number1 As New Number
            Dim number2 As New Number
            numberGroup.Numbers.Add(number1)
            numberGroup.Numbers.Add(number2)
            ' Tries up to 1001 rounds for a group unlike the first i groups. The same group and
            ' Number objects are redrawn each round, and after the last round a duplicate is kept
            ' and counted.
            For iterations As Integer = 0 To 1000
                ' With LimitSums off, the first draw is taken. With it on, up to 101 draws are
                ' tried for a sum from sumMinimum to MaximumSum.
                For tries As Integer = 0 To 100
                    number1.GeneratedValue = FormWorkspace.MyRandom.Next(low1, Addend1.RangeHigh + 1)
                    number2.GeneratedValue = FormWorkspace.MyRandom.Next(low2, Addend2.RangeHigh + 1)
                    Dim total As Long = number1.GeneratedValue + number2.GeneratedValue
                    If Not LimitSums.Limit OrElse (total >= sumMinimum AndAlso total <= LimitSums.MaximumSum) Then Exit For
                    ' On the last try the sum is drawn first and then split so both addends are at
                    ' least 1. With limits 5 to 10, a total of 7 and a first addend of 3 give 3 +
                    ' 4. Addends made this way can lie outside their own ranges.
                    If tries = 100 Then
                        ' The floor of 2 leaves room for two addends of at least 1. Random.Next(1,
                        ' total) then yields 1 to total − 1.
                        total = FormWorkspace.MyRandom.Next(Math.Max(sumMinimum, 2), Math.Max(LimitSums.MaximumSum, 2) + 1)
                        number1.GeneratedValue = FormWorkspace.MyRandom.Next(1, CInt(total))
                        number2.GeneratedValue = total - number1.GeneratedValue
                    End If
                Next
                ' Compares against groups before index i, before this group is added; a group with
                ' no match ends the rounds at once.
                If NumberSet.CheckForDuplicates(i, numberGroup) = False Then Exit For
                If iterations = 1000 Then DuplicateCount += 1
            Next
            NumberSet.Groups.Add(numberGroup)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Fetches one picture once and shares it with every exercise. Each exercise's solution is
    ''' calculated as it is made.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim picture As Image = ImageSelectorUtilities.GetSafetyImageItem().MyImage
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New PictorialAdditionExercise(NumberSet.Groups(i)) With {.Picture = picture}
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes the options first, then an Exercises element with each exercise's XML, then
    ''' HiddenValues as invariant-culture integers. ReadElement expects this order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As PictorialAdditionExercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each value As Integer In HiddenValues
            writer.WriteElementString("value", value.ToString(CultureInfo.InvariantCulture))
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, LimitSums, "LimitSums")
        Return MyBase.WriteOptions(writer)
    End Function

    ''' <summary>
    ''' Reads exercises back into NumberSet groups, not into Items.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        ReadOptions(iterator)

        Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext()
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
        While exerciseIterator.MoveNext()
            Dim numberGroup As New NumberGroup
            Dim groupIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While groupIterator.MoveNext
                Dim number As New Number
                ' Reads each number element by attribute position: the first attribute is the
                ' value and the second is the decimal places, so the writer must keep that order.
                groupIterator.Current.MoveToFirstAttribute()
                number.GeneratedValue = Long.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                groupIterator.Current.MoveToNextAttribute()
                number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                numberGroup.Numbers.Add(number)
                ' Returns the iterator's navigator to the number element before the next MoveNext.
                groupIterator.Current.MoveToParent()
            Loop
            NumberSet.Groups.Add(numberGroup)
        End While

        Dim hiddensIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        ' A file without HiddenValues leaves the list unchanged.
        If hiddensIterator.MoveNext() Then
            hiddensIterator = hiddensIterator.Current.SelectChildren(XPathNodeType.Element)
            While hiddensIterator.MoveNext()
                HiddenValues.Add(Utilities.IntegerStringToInvariantInteger(hiddensIterator.Current.Value))
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        ' Reads each group under the same name WriteOptions used; a name changed on only one side
        ' stops that group from loading.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        XmlUtilities.ReadProperties(iterator, LimitSums, "LimitSums", "LimitSumsProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Gives the copy its own NumberSet and option objects, so editing one set's numbers or options
    ''' leaves the other's alone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim addition As PictorialAddition = DirectCast(MemberwiseClone(), PictorialAddition)
        addition.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        addition.Addend1 = DirectCast(Addend1.Clone, PictorialAdditionAddend1)
        addition.Addend2 = DirectCast(Addend2.Clone, PictorialAdditionAddend2)
        addition.LimitSums = DirectCast(LimitSums.Clone, PictorialAdditionLimitSums)
        addition = Clone(addition)
        Return addition
    End Function

End Class
