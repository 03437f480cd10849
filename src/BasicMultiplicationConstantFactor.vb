Option Explicit On
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Basic multiplication with a fixed factor: every exercise multiplies Factor by a factor drawn
''' from Factor 2's range.
''' </summary>
Public Class BasicMultiplicationConstantFactor
    Inherits BasicOperations

    ''' <summary>
    ''' Unlike the constant addend, the fixed factor is set directly and never drawn, so it stays
    ''' the same across regenerations. The validator limits it to 0 through 999.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999)>
    Public Property Factor() As Integer = 2
    Public Property Factor2() As New BasicMultiplicationConstantFactor2

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = GetSecondaryProperties(propGrid)
        ' The row's comment text states the range 0 to 999, which must be kept in step with the
        ' validator on Factor.
        Dim factorEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendProperty(propEnum, 1, "Fixed Factor", Me, "Factor", "")
        factorEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        factorEnum.Property.Comment = "Sets the factor every exercise uses. Valid values: 0 to 999"
        Factor2.GetProperties(propGrid, propEnum, "Factor 2")
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "BasicMultiplicationConstantFactor"
        Name = "Basic Multiplication - Fixed Factor"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsMultiplication
        Title.Text = Name
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim low2 As Integer = NumberSet.CheckMinValue(Factor2.RangeLow, Factor2.RangeHigh)
        ' The digit ranges are computed once and reused for every Factor 2 draw.
        Dim digitRanges2 As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(low2, Factor2.RangeHigh)

        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim numberGroup As New NumberGroup
            Dim number2 As New Number
            ' Factor is always the first number in the group. Only the drawn second factor can
            ' make a group differ from the ones before it.
            numberGroup.Numbers.Add(New Number With {.GeneratedValue = Factor})
            numberGroup.Numbers.Add(number2)
            ' Up to 1001 draws. A final draw that is still flagged is kept and counted in
            ' DuplicateCount.
            For iterations As Integer = 0 To 1000
                number2.GeneratedValue = Utilities.GetRandomLong(low2, Factor2.RangeHigh, Factor2.Distribution, digitRanges2)
                If NumberSet.CheckForDuplicates(i, numberGroup) = False Then Exit For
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
            Dim exercise As New BasicMultiplicationConstantFactorExercise(NumberSet.Groups(i))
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
        For Each exercise As BasicMultiplicationConstantFactorExercise In Items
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
        ' Factor belongs to this class, not to Factor2, so it is not part of the "Factor2" group.
        XmlUtilities.WriteProperties(writer, Factor2, "Factor2")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        ' Options, including Factor2's group, are restored before the groups are rebuilt.
        ReadOptions(iterator)

        ' Only the first Exercises element is read. Each of its child elements becomes one group
        ' of numbers.
        Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext()
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
        While exerciseIterator.MoveNext()
            Dim numberGroup As New NumberGroup
            Dim groupIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While groupIterator.MoveNext
                Dim number As New Number
                ' Numbers are read by attribute position: the first attribute is the value and the
                ' second is the decimal places. The order the exercise writes must stay the same.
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
        ' "Factor2" and "Factor2Properties" must match the group name that WriteOptions writes.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Factor2, "Factor2", "Factor2Properties")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function Clone() As Object
        Dim multiplication As BasicMultiplicationConstantFactor = DirectCast(MemberwiseClone(), BasicMultiplicationConstantFactor)
        ' MemberwiseClone would share NumberSet and Factor2 with the original, so both are cloned
        ' before the base Clone finishes the copy.
        multiplication.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        multiplication.Factor2 = DirectCast(Factor2.Clone, BasicMultiplicationConstantFactor2)
        multiplication = Clone(multiplication)
        Return multiplication
    End Function

End Class
