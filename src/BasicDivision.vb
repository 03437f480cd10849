''' <summary>
''' Generates, edits, clones and saves to XML a set of whole-number division exercises. Two settings
''' objects, Divisor and Quotient, each hold a value range and a distribution. GenerateNewData
''' builds one two-number group per exercise and then calls GenerateNumberPairs to fill them, so
''' each dividend divides exactly by its divisor. CreateExercises must run after that to turn the
''' groups into exercise items. WriteElement and ReadElement save and restore the settings, the
''' groups and the hidden values in matching order, while WriteOptions and ReadOptions handle the
''' settings alone.
''' </summary>
Public Class BasicDivision
    Inherits BasicOperations
    Public Property Divisor As New BasicDivisionDivisor
    Public Property Quotient As New BasicDivisionQuotient
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim enumSub As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ' The enumerator returned for the secondary section is the parent that the Divisor and
        ' Quotient subcategories are added under. GetFinalProperties runs last, so its entries
        ' appear after them in the grid.
        enumSub = GetSecondaryProperties(propGrid)
        Divisor.GetProperties(propGrid, enumSub, "Divisor")
        Quotient.GetProperties(propGrid, enumSub, "Quotient")
        GetFinalProperties(propGrid)
    End Sub
    Sub New()
        ' ElementName becomes the name of the outer XML element written by WriteElement.
        Me.ElementName = "BasicDivision"
        Me.Name = "Basic Division"
        Me.Instructions.Text = My.Resources.InstructionsDivision
        Me.Title.Text = Me.Name
    End Sub
    Public Overrides Sub GenerateNewData()
        ' Old groups are removed first, so the set ends with exactly NumberOfExercises groups.
        Me.NumberSet.Groups.Clear()
        For groupIndex As Integer = 0 To Me.NumberOfExercises - 1
            ' Each group gets two numbers: index 0 is the divisor and index 1 the dividend.
            ' GenerateNumberPairs reads them in that order.
            Dim numGroup As New MyMath.NumberGroup
            Dim number1 As New MyMath.Number
            numGroup.Numbers.Add(number1)
            Dim number2 As New MyMath.Number
            numGroup.Numbers.Add(number2)
            Me.NumberSet.Groups.Add(numGroup)
        Next
        GenerateNumberPairs()
    End Sub
    ''' <summary>
    ''' Fills the groups that GenerateNewData built with random values. It adds no groups itself and
    ''' expects each group to hold at least two numbers.
    ''' </summary>
    Public Sub GenerateNumberPairs()
        Dim divisorRangeLow As Integer = Me.Divisor.RangeLow
        Dim quotientRangeLow As Integer = Me.Quotient.RangeLow
        Dim divisorRangeHigh As Integer = Me.Divisor.RangeHigh
        Dim quotientRangeHigh As Integer = Me.Quotient.RangeHigh
        Dim divisorDistribution As Enumerations.DistributionEnumeration = Me.Divisor.Distribution
        Dim quotientDistribution As Enumerations.DistributionEnumeration = Me.Quotient.Distribution
        Me.DuplicateCount = 0
        ' CheckMinValue adjusts each low bound against its high bound before the digit ranges are
        ' built, so every draw uses the adjusted bound.
        divisorRangeLow = MyMath.NumberSet.CheckMinValue(divisorRangeLow, divisorRangeHigh)
        quotientRangeLow = MyMath.NumberSet.CheckMinValue(quotientRangeLow, quotientRangeHigh)
        Dim groupIndex As Integer
        ' The digit ranges are built once per call and shared by every draw in every group.
        Dim divisorRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(divisorRangeLow, divisorRangeHigh)
        Dim quotientRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(quotientRangeLow, quotientRangeHigh)
        For Each gs As MyMath.NumberGroup In Me.NumberSet.Groups
            Dim divisorNumber As MyMath.Number = gs.Numbers(0)
            Dim dividendNumber As MyMath.Number = gs.Numbers(1)
            Dim i As Integer
            Dim quotientValue As Integer
            ' Each group gets up to 1001 attempts (i from 0 to 1000), and the loop stops as soon
            ' as CheckForDuplicates returns False. If the last attempt still returns True, the
            ' group keeps that pair and DuplicateCount goes up by one.
            For i = 0 To 1000
                divisorNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(divisorRangeLow, divisorRangeHigh, divisorDistribution, divisorRanges)
                quotientValue = CInt(MyMath.Utilities.GetRandomLong(quotientRangeLow, quotientRangeHigh, quotientDistribution, quotientRanges))
                ' The dividend is built as divisor times quotient, so the division leaves no
                ' remainder. For example, divisor 7 and quotient 4 give dividend 28, and a
                ' quotient of 0 gives dividend 0. The quotient itself is not stored in the group.
                dividendNumber.GeneratedValue = divisorNumber.GeneratedValue * quotientValue
                ' groupIndex starts at 0 and rises once per group, so here it holds the index of gs.
                If Me.NumberSet.CheckForDuplicates(groupIndex, gs) = False Then Exit For
                If i = 1000 Then Me.DuplicateCount += 1
            Next
            groupIndex += 1
        Next
        ' ShowDuplicates is raised when at least one group kept a repeated pair. This method never
        ' sets it back to False.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        ' One exercise is made per group, in group order. ExerciseIndex records that position, and
        ' EditItem later passes it to the answer bank.
        For groupIndex As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Dim ex As New BasicDivisionExercise(Me.NumberSet.Groups(groupIndex))
            ex.CalculateSolution()
            ex.ExerciseIndex = groupIndex
            Me.Items.Add(ex)
        Next
    End Sub
    Public Overrides Function WriteElement(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        ' Settings are written as General, Divisor and Quotient sections before the base data.
        ' ReadElement and ReadOptions read them back in the same order.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
        XmlUtilities.WriteProperties(writer, Quotient, "Quotient")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        ' The loop variable is typed as BasicDivisionExercise, so any other item type in Items
        ' makes this loop throw an InvalidCastException.
        For Each item As BasicDivisionExercise In Me.Items
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each i As Integer In Me.HiddenValues
            ' Each hidden value becomes its own value element, which ReadElement reads back child
            ' by child.
            writer.WriteElementString("value", CStr(i))
        Next
        writer.WriteEndElement()
        ' Closes the outer element opened at the start of this method.
        writer.WriteEndElement()
        Return writer
    End Function
    Public Overrides Function WriteOptions(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
        XmlUtilities.WriteProperties(writer, Quotient, "Quotient")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    Public Overrides Sub ReadElement(iterator As System.Xml.XPath.XPathNodeIterator)
        ' A missing iterator leaves the object unchanged instead of throwing, unlike the write
        ' methods.
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")
        XmlUtilities.ReadProperties(iterator, Quotient, "Quotient", "QuotientProperties")
        MyBase.ReadElement(iterator)
        ' Only the first Exercises element found below the current node is used. Each child
        ' element of it becomes one number group.
        Dim exIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exIterator.MoveNext()
        exIterator = exIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        ' Existing groups are not cleared, so the groups read here are appended to whatever
        ' NumberSet already holds.
        If exIterator.Count > 0 Then
            Do While exIterator.MoveNext
                Dim numberGroup As New MyMath.NumberGroup
                Dim elemIterator As System.Xml.XPath.XPathNodeIterator = exIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Do While elemIterator.MoveNext
                    Dim number As New MyMath.Number
                    ' This relies on attribute order: the first attribute is parsed as the
                    ' generated value and the second as the decimal places, both with the
                    ' invariant culture. A missing or non-numeric value makes Parse throw.
                    elemIterator.Current.MoveToFirstAttribute()
                    number.GeneratedValue = System.Int64.Parse(elemIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    elemIterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = System.Int32.Parse(elemIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    numberGroup.Numbers.Add(number)
                    ' Moves the navigator from the attribute back to its element before the
                    ' iterator advances to the next number.
                    elemIterator.Current.MoveToParent()
                Loop
                Me.NumberSet.Groups.Add(numberGroup)
            Loop
        End If
        Dim hIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        ' The HiddenValues element is optional; when it is absent, nothing is added.
        If hIterator.Count > 0 Then
            hIterator.MoveNext()
            hIterator = hIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If hIterator.Count > 0 Then
                Do While hIterator.MoveNext
                    Me.HiddenValues.Add(MyMath.Utilities.IntegerStringToInvariantInteger(hIterator.Current.Value))
                Loop
            End If
        End If
    End Sub
    Public Overrides Sub ReadOptions(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")
        XmlUtilities.ReadProperties(iterator, Quotient, "Quotient", "QuotientProperties")
        MyBase.ReadOptions(iterator)
    End Sub
    ''' <summary>
    ''' Returns True only when the item is a BasicDivisionExercise and its Edit call returns True.
    ''' In that case the answer bank entry at the exercise's index is replaced with the new
    ''' formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
        Dim ex As BasicDivisionExercise = TryCast(item, BasicDivisionExercise)
        If ex Is Nothing Then Return False
        If ex.Edit Then
            AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.NumberGroup.Solution.FormattedValue)
            Return True
        End If
        Return False
    End Function
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so NumberSet, Divisor and Quotient are replaced with
        ' their own clones to keep the copy from sharing them with the original. The copy is then
        ' passed to the base class Clone.
        Dim c As BasicDivision = CType(Me.MemberwiseClone, BasicDivision)
        c.NumberSet = CType(Me.NumberSet.Clone, MyMath.NumberSet)
        c.Divisor = CType(Me.Divisor.Clone, BasicDivisionDivisor)
        c.Quotient = CType(Me.Quotient.Clone, BasicDivisionQuotient)
        c = CType(MyBase.Clone(c), BasicDivision)
        Return c
    End Function
End Class
