Option Explicit On
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Basic subtraction facts: minuend and subtrahend from their ranges, the minuend never below the
''' subtrahend, and the differences optionally kept within LimitDifferences.
''' </summary>
Public Class BasicSubtraction
    Inherits BasicOperations

    ''' <summary>
    ''' The three settings objects hold the options for each number and for the limit.
    ''' GetProperties, WriteOptions, ReadOptions and Clone each handle all three, so a new settings
    ''' object has to be added to every one of them.
    ''' </summary>
    Public Property Minuend() As New BasicSubtractionMinuend
    Public Property Subtrahend() As New BasicSubtractionSubtrahend
    Public Property LimitDifferences() As New LimitDifferencesProperties

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' All three groups are appended under the enumerator that GetSecondaryProperties returns,
        ' in the order shown, before GetFinalProperties runs.
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = GetSecondaryProperties(propGrid)
        Minuend.GetProperties(propGrid, propEnum, "Minuend")
        Subtrahend.GetProperties(propGrid, propEnum, "Subtrahend")
        LimitDifferences.GetProperties(propGrid, propEnum, "Limit Differences")
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "BasicSubtraction"
        Name = "Basic Subtraction"
        ' ElementName must be set first, because the active flag is looked up by that name.
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsSubtraction
        Title.Text = Name
    End Sub

    Public Overrides Sub GenerateNewData()
        ' Each low bound, and the difference minimum, comes from CheckMinValue with its high
        ' bound. The draws and the digit ranges use these values, not the RangeLow and
        ' MinimumDifference properties directly.
        Dim minuendLow As Integer = NumberSet.CheckMinValue(Minuend.RangeLow, Minuend.RangeHigh)
        Dim subtrahendLow As Integer = NumberSet.CheckMinValue(Subtrahend.RangeLow, Subtrahend.RangeHigh)
        Dim differenceMinimum As Integer = NumberSet.CheckMinValue(LimitDifferences.MinimumDifference, LimitDifferences.MaximumDifference)
        Dim digitRanges1 As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(minuendLow, Minuend.RangeHigh)
        Dim digitRanges2 As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(subtrahendLow, Subtrahend.RangeHigh)

        ' Groups are rebuilt from empty, and the duplicate count restarts at zero on each call.
        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim numberGroup As New NumberGroup
            Dim number1 As New Number
            Dim number2 As New Number
            numberGroup.Numbers.Add(number1)
            numberGroup.Numbers.Add(number2)
            ' The outer loop makes up to 1001 attempts at a group that no earlier exercise has,
            ' and the inner loop makes up to 101 draws to meet the difference limit. The same two
            ' Number objects are overwritten on each pass, so the group keeps only the last draw.
            For iterations As Integer = 0 To 1000
                For tries As Integer = 0 To 100
                    number1.GeneratedValue = Utilities.GetRandomLong(minuendLow, Minuend.RangeHigh, Minuend.Distribution, digitRanges1)
                    number2.GeneratedValue = Utilities.GetRandomLong(subtrahendLow, Subtrahend.RangeHigh, Subtrahend.Distribution, digitRanges2)
                    ' Swapping keeps the minuend at least as large as the subtrahend: drawing 7
                    ' and 12 stores 12 - 7, a difference of 5.
                    If number1.GeneratedValue < number2.GeneratedValue Then
                        Dim larger As Long = number2.GeneratedValue
                        number2.GeneratedValue = number1.GeneratedValue
                        number1.GeneratedValue = larger
                    End If
                    Dim difference As Long = number1.GeneratedValue - number2.GeneratedValue
                    ' With the limit off, the first draw is kept. With it on, say minimum 3 and
                    ' maximum 9, a difference of 5 passes and one of 11 is drawn again.
                    If Not LimitDifferences.Limit OrElse (difference >= differenceMinimum AndAlso difference <= LimitDifferences.MaximumDifference) Then Exit For
                    ' On the last try, the minuend is set to the subtrahend plus a random
                    ' difference within the limit, and the inner loop ends there. Random.Next
                    ' excludes its upper bound, hence the + 1, so minimum 2 and maximum 5 give 2
                    ' to 5. The minuend is not redrawn from its own range.
                    If tries = 100 Then
                        number1.GeneratedValue = number2.GeneratedValue + FormWorkspace.MyRandom.Next(differenceMinimum, LimitDifferences.MaximumDifference + 1)
                    End If
                Next
                ' A group that is still a duplicate after the last outer attempt is counted and
                ' added anyway, so the set always holds NumberOfExercises groups.
                If NumberSet.CheckForDuplicates(i, numberGroup) = False Then Exit For
                If iterations = 1000 Then DuplicateCount += 1
            Next
            NumberSet.Groups.Add(numberGroup)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        ' Each exercise gets its solution before it is stored, and its ExerciseIndex is its
        ' group's position, so exercise i shows group i.
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New BasicSubtractionExercise(NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The element holds the options, then an Exercises element with one child per exercise,
        ' then HiddenValues, all in this namespace. ReadElement expects this layout.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As BasicSubtractionExercise In Items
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
        ' The group names written here match the ones ReadOptions reads, General, Minuend,
        ' Subtrahend and LimitDifferences, followed by the base options.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")
        XmlUtilities.WriteProperties(writer, LimitDifferences, "LimitDifferences")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        ReadOptions(iterator)

        ' Only the first Exercises element is read. Each child element is one group, and each
        ' grandchild is one number whose first attribute is parsed as the value and second as the
        ' decimal places. Attribute order therefore matters, and text that is not an integer makes
        ' Parse throw.
        Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext()
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
        While exerciseIterator.MoveNext()
            Dim numberGroup As New NumberGroup
            Dim groupIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While groupIterator.MoveNext
                Dim number As New Number
                groupIterator.Current.MoveToFirstAttribute()
                number.GeneratedValue = Long.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                groupIterator.Current.MoveToNextAttribute()
                number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                numberGroup.Numbers.Add(number)
                ' Moving back to the number element after reading its attributes lets the iterator
                ' continue to the next sibling number.
                groupIterator.Current.MoveToParent()
            Loop
            NumberSet.Groups.Add(numberGroup)
        End While

        Dim hiddensIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        ' HiddenValues is optional; when it is absent, the collection is left as it was.
        If hiddensIterator.MoveNext() Then
            hiddensIterator = hiddensIterator.Current.SelectChildren(XPathNodeType.Element)
            While hiddensIterator.MoveNext()
                HiddenValues.Add(Utilities.IntegerStringToInvariantInteger(hiddensIterator.Current.Value))
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
        XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")
        XmlUtilities.ReadProperties(iterator, LimitDifferences, "LimitDifferences", "LimitDifferencesProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the reference members, so the number set and the three settings
        ' objects are replaced by their own clones before the Clone overload finishes the copy.
        Dim subtraction As BasicSubtraction = DirectCast(MemberwiseClone(), BasicSubtraction)
        subtraction.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        subtraction.Minuend = DirectCast(Minuend.Clone, BasicSubtractionMinuend)
        subtraction.Subtrahend = DirectCast(Subtrahend.Clone, BasicSubtractionSubtrahend)
        subtraction.LimitDifferences = DirectCast(LimitDifferences.Clone, LimitDifferencesProperties)
        subtraction = Clone(subtraction)
        Return subtraction
    End Function

End Class
