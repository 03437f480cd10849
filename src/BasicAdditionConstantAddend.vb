Option Explicit On
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Basic addition with a fixed addend: one Addend 1 is drawn per set from its range and added to
''' each exercise's Addend 2.
''' </summary>
Public Class BasicAdditionConstantAddend
    Inherits BasicOperations

    ''' <summary>
    ''' Addend1 holds the range and distribution of the fixed addend, and Addend2 those of the
    ''' per-exercise addend. Each is saved and read as its own property group.
    ''' </summary>
    Public Property Addend1() As New BasicAdditionConstantAddend1
    Public Property Addend2() As New BasicAdditionConstantAddend2

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Both addend groups are appended after the secondary rows and labelled for the grid.
        ' GetFinalProperties then closes the grid.
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = GetSecondaryProperties(propGrid)
        Addend1.GetProperties(propGrid, propEnum, "Fixed Addend")
        Addend2.GetProperties(propGrid, propEnum, "Addend 2")
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "BasicAdditionConstantAddend"
        Name = "Basic Addition - Fixed Addend"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim low1 As Integer = NumberSet.CheckMinValue(Addend1.RangeLow, Addend1.RangeHigh)
        Dim low2 As Integer = NumberSet.CheckMinValue(Addend2.RangeLow, Addend2.RangeHigh)
        ' The fixed addend is drawn once, before the loop, so every group in one generation shares
        ' it. Each new call to GenerateNewData draws a new one.
        Dim fixedAddend As Long = Utilities.GetRandomLong(low1, Addend1.RangeHigh, Addend1.Distribution, Utilities.SetRanges(low1, Addend1.RangeHigh))
        ' The digit ranges are computed once and reused for every Addend 2 draw.
        Dim digitRanges2 As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(low2, Addend2.RangeHigh)

        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim numberGroup As New NumberGroup
            Dim number2 As New Number
            ' The fixed addend is always the first number in the group, and the drawn addend the
            ' second.
            numberGroup.Numbers.Add(New Number With {.GeneratedValue = fixedAddend})
            numberGroup.Numbers.Add(number2)
            ' Up to 1001 draws of Addend 2. Because the fixed addend is the same in every group,
            ' only Addend 2 can make a group differ from the ones before it.
            For iterations As Integer = 0 To 1000
                number2.GeneratedValue = Utilities.GetRandomLong(low2, Addend2.RangeHigh, Addend2.Distribution, digitRanges2)
                If NumberSet.CheckForDuplicates(i, numberGroup) = False Then Exit For
                ' This is reached only when the final draw is still flagged, so a successful last
                ' draw is not counted.
                If iterations = 1000 Then DuplicateCount += 1
            Next
            ' The group is added whether or not a unique draw was found.
            NumberSet.Groups.Add(numberGroup)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New BasicAdditionConstantAddendExercise(NumberSet.Groups(i))
            ' The solution is calculated as the exercise is built, and Items follows the order of
            ' NumberSet.Groups.
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        ' The layout is options, then Exercises, then HiddenValues. ReadElement reads them back in
        ' that order.
        writer = WriteOptions(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As BasicAdditionConstantAddendExercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each value As Integer In HiddenValues
            ' Invariant culture keeps the numbers readable whatever the locale.
            writer.WriteElementString("value", value.ToString(CultureInfo.InvariantCulture))
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' The group names "Addend1" and "Addend2" must match the names ReadOptions reads back.
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        ' Options are restored before the groups are rebuilt.
        ReadOptions(iterator)

        ' Only the first Exercises element is read. Each of its child elements becomes one group,
        ' and each grandchild becomes one number.
        Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext()
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
        While exerciseIterator.MoveNext()
            Dim numberGroup As New NumberGroup
            Dim groupIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While groupIterator.MoveNext
                Dim number As New Number
                ' Numbers are read by attribute position: the first attribute is the value and the
                ' second is the decimal places. The order written by the exercise's WriteXml must
                ' stay the same.
                groupIterator.Current.MoveToFirstAttribute()
                number.GeneratedValue = Long.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                groupIterator.Current.MoveToNextAttribute()
                number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                numberGroup.Numbers.Add(number)
                ' Moves the navigator from the attribute back to its element, so the child
                ' iterator continues from the element.
                groupIterator.Current.MoveToParent()
            Loop
            NumberSet.Groups.Add(numberGroup)
        End While

        Dim hiddensIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        ' HiddenValues is optional. When the element is missing, HiddenValues is left as it is.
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
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function Clone() As Object
        Dim addition As BasicAdditionConstantAddend = DirectCast(MemberwiseClone(), BasicAdditionConstantAddend)
        ' MemberwiseClone would share NumberSet and both addend objects, so each is cloned
        ' separately and edits to the copy do not reach the original.
        addition.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        addition.Addend1 = DirectCast(Addend1.Clone, BasicAdditionConstantAddend1)
        addition.Addend2 = DirectCast(Addend2.Clone, BasicAdditionConstantAddend2)
        addition = Clone(addition)
        Return addition
    End Function

End Class
