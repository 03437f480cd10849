Option Explicit On
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Basic facts of the chosen operations mixed in one set, each exercise taking one operation at
''' random with the settings of its basic activity. The group's Operation (0 to 3) picks the exercise.
''' </summary>
Public Class MixedBasicOps
    Inherits BasicOperations

    ''' <summary>
    ''' Bit n (1 &lt;&lt; n) stands for operation number n in GenerateNewData's loop. The bit order
    ''' must therefore match the 0 to 3 operation values that CreateExercises switches on.
    ''' </summary>
    <Flags()> Public Enum MixedBasicOpsEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    ''' <summary>
    ''' The labels follow bit order. The default value 3 selects addition and subtraction.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")>
    Public Property Operation() As MixedBasicOpsEnumerations = MixedBasicOpsEnumerations.Addition Or MixedBasicOpsEnumerations.Subtraction
    ''' <summary>
    ''' Each of these eight operand settings supplies RangeLow, RangeHigh and Distribution to
    ''' DrawValue. Each is saved under its own key through SettingsParts.
    ''' </summary>
    Public Property Addend1() As New BasicAdditionAddend1
    Public Property Addend2() As New BasicAdditionAddend2
    Public Property Minuend() As New BasicSubtractionMinuend
    Public Property Subtrahend() As New BasicSubtractionSubtrahend
    Public Property Multiplicand() As New BasicMultiplicationMultiplicand
    Public Property Multiplier() As New BasicMultiplicationMultiplier
    Public Property Divisor() As New BasicDivisionDivisor
    Public Property Quotient() As New BasicDivisionQuotient

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim category As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(category, 2, "Operations", Me, "Operation", String.Empty)
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        ' The height is set to the number of displayed values (four) so every operation checkbox
        ' shows at once.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Select the operations to include in the exercise set. NOTE: If no operations are selected, the activity will default to the addition operation."

        ' Each operation gets its own subcategory holding its two operand settings, in the same
        ' order GenerateNewData reads them.
        Dim subcategory As PropertyEnumerator = propGrid.AppendSubCategory(category, 1, "Addition")
        Addend1.GetProperties(propGrid, subcategory, "Addend 1")
        Addend2.GetProperties(propGrid, subcategory, "Addend 2")
        subcategory = propGrid.AppendSubCategory(category, 1, "Subtraction")
        Minuend.GetProperties(propGrid, subcategory, "Minuend")
        Subtrahend.GetProperties(propGrid, subcategory, "Subtrahend")
        subcategory = propGrid.AppendSubCategory(category, 1, "Multiplication")
        Multiplicand.GetProperties(propGrid, subcategory, "Multiplicand")
        Multiplier.GetProperties(propGrid, subcategory, "Multiplier")
        subcategory = propGrid.AppendSubCategory(category, 1, "Division")
        Divisor.GetProperties(propGrid, subcategory, "Divisor")
        Quotient.GetProperties(propGrid, subcategory, "Quotient")

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "MixedBasicOps"
        Name = "Mixed Basic Operations"
        ' ElementName must be set before this lookup, since the active state is looked up by it.
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = "Complete the operations."
        Title.Text = Name
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim operations As New List(Of Integer)
        ' Collects the bit positions that are set. Example: Operation = 5 (Addition Or
        ' Multiplication) tests bits 0 and 2, giving the list {0, 2}.
        For op As Integer = 0 To 3
            If (Operation And CType(1 << op, MixedBasicOpsEnumerations)) <> 0 Then operations.Add(op)
        Next
        ' With no operation ticked, addition is used, as the grid comment tells the user.
        If operations.Count = 0 Then operations.Add(0)

        NumberSet.Groups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim numberGroup As New NumberGroup
            ' Each exercise picks among the chosen operations with equal chance, whatever their
            ' ranges.
            numberGroup.Operation = operations(FormWorkspace.MyRandom.Next(operations.Count))
            Dim number1 As New Number
            Dim number2 As New Number
            numberGroup.Numbers.Add(number1)
            numberGroup.Numbers.Add(number2)
            ' Up to 1001 draws are tried, each overwriting the same two Number objects. The first
            ' draw that is not a duplicate ends the loop.
            For iterations As Integer = 0 To 1000
                Select Case numberGroup.Operation
                    Case MyMath.OperationEnumeration.Addition
                        number1.GeneratedValue = DrawValue(Addend1.RangeLow, Addend1.RangeHigh, Addend1.Distribution)
                        number2.GeneratedValue = DrawValue(Addend2.RangeLow, Addend2.RangeHigh, Addend2.Distribution)
                    Case MyMath.OperationEnumeration.Subtraction
                        number1.GeneratedValue = DrawValue(Minuend.RangeLow, Minuend.RangeHigh, Minuend.Distribution)
                        number2.GeneratedValue = DrawValue(Subtrahend.RangeLow, Subtrahend.RangeHigh, Subtrahend.Distribution)
                        ' Swapping keeps the minuend at least as large as the subtrahend, so
                        ' answers are never negative. Draws 3 and 8 become 8 − 3.
                        If number1.GeneratedValue < number2.GeneratedValue Then
                            Dim larger As Long = number2.GeneratedValue
                            number2.GeneratedValue = number1.GeneratedValue
                            number1.GeneratedValue = larger
                        End If
                    Case MyMath.OperationEnumeration.Multiplication
                        number1.GeneratedValue = DrawValue(Multiplicand.RangeLow, Multiplicand.RangeHigh, Multiplicand.Distribution)
                        number2.GeneratedValue = DrawValue(Multiplier.RangeLow, Multiplier.RangeHigh, Multiplier.Distribution)
                    Case MyMath.OperationEnumeration.Division
                        ' As in BasicDivision: the divisor first, then the dividend made from a quotient.
                        number1.GeneratedValue = DrawValue(Divisor.RangeLow, Divisor.RangeHigh, Divisor.Distribution)
                        ' The dividend is built as divisor × quotient so the division is exact.
                        ' Example: divisor 6 and quotient 7 give 42. Number1 holds the divisor and
                        ' number2 the dividend, the reverse of the other operations' order.
                        number2.GeneratedValue = number1.GeneratedValue * DrawValue(Quotient.RangeLow, Quotient.RangeHigh, Quotient.Distribution)
                End Select
                If Not IsDuplicate(numberGroup) Then Exit For
                ' Counted only when the last try still matches. That duplicate is then kept, since
                ' the group is added below either way.
                If iterations = 1000 Then DuplicateCount += 1
            Next
            NumberSet.Groups.Add(numberGroup)
        Next
        ' This only ever sets the flag; a run without duplicates leaves any earlier True in place.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' The low bound is passed through CheckMinValue against the high bound before the draw, and
    ''' that adjusted low is also the one given to SetRanges.
    ''' </summary>
    Private Shared Function DrawValue(ByVal rangeLow As Long, ByVal rangeHigh As Long, ByVal distribution As DistributionEnumeration) As Long
        rangeLow = NumberSet.CheckMinValue(rangeLow, rangeHigh)
        Return Utilities.GetRandomLong(rangeLow, rangeHigh, distribution, Utilities.SetRanges(rangeLow, rangeHigh))
    End Function

    ''' <summary>
    ''' Only groups already added are compared; the group being built is added after its loop, so it
    ''' never matches itself. The operation must also match, so 3 + 4 and 3 × 4 can both appear.
    ''' </summary>
    Protected Function IsDuplicate(ByVal group As NumberGroup) As Boolean
        For Each other As NumberGroup In NumberSet.Groups
            If other.Operation = group.Operation AndAlso other.Numbers(0).GeneratedValue = group.Numbers(0).GeneratedValue AndAlso other.Numbers(1).GeneratedValue = group.Numbers(1).GeneratedValue Then Return True
        Next
        Return False
    End Function

    Public Overrides Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As BasicOperationsExercise
            ' Addition, and any operation value other than the three named here, becomes an
            ' addition exercise.
            Select Case NumberSet.Groups(i).Operation
                Case MyMath.OperationEnumeration.Subtraction : exercise = New BasicSubtractionExercise(NumberSet.Groups(i))
                Case MyMath.OperationEnumeration.Multiplication : exercise = New BasicMultiplicationExercise(NumberSet.Groups(i))
                Case MyMath.OperationEnumeration.Division : exercise = New BasicDivisionExercise(NumberSet.Groups(i))
                Case Else : exercise = New BasicAdditionExercise(NumberSet.Groups(i))
            End Select
            exercise.CalculateSolution()
            ' The index is the group's position, which is the same as its position in Items.
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes options, then one element per exercise under Exercises, then HiddenValues.
    ''' ReadElement looks for these same names in the same namespace.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As BasicOperationsExercise In Items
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
        ' Own properties go under "General" and each operand setting goes under its SettingsParts
        ' key. ReadOptions uses these same keys, so renaming one on either side loses those
        ' settings on load.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        For Each part As KeyValuePair(Of String, Object) In SettingsParts()
            XmlUtilities.WriteProperties(writer, part.Value, part.Key)
        Next
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        ReadOptions(iterator)

        ' The first Exercises descendant is taken. The file must contain it, because the result of
        ' MoveNext is not checked before Current is used.
        Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext()
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
        While exerciseIterator.MoveNext()
            Dim numberGroup As New NumberGroup
            Dim groupIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
            ' Each child of an exercise element is one number. Its attributes are read by
            ' position: value, then decimal places, then operation. Their order must match what
            ' the exercise's WriteXml writes.
            Do While groupIterator.MoveNext
                Dim number As New Number
                groupIterator.Current.MoveToFirstAttribute()
                number.GeneratedValue = Long.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                groupIterator.Current.MoveToNextAttribute()
                number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                groupIterator.Current.MoveToNextAttribute()
                ' The operation is reassigned from every number, so the last number read decides
                ' the group's operation.
                numberGroup.Operation = Integer.Parse(groupIterator.Current.Value, CultureInfo.InvariantCulture)
                numberGroup.Numbers.Add(number)
                ' Moves the navigator back from the attribute to the number element so the
                ' iterator can advance to the next sibling.
                groupIterator.Current.MoveToParent()
            Loop
            ' Groups are appended to NumberSet.Groups without clearing it first, so reading into a
            ' set that already has groups adds to it.
            NumberSet.Groups.Add(numberGroup)
        End While

        Dim hiddensIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        ' HiddenValues is optional; when it is absent nothing is added.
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
        For Each part As KeyValuePair(Of String, Object) In SettingsParts()
            XmlUtilities.ReadProperties(iterator, part.Value, part.Key, part.Key & "Properties")
        Next
        MyBase.ReadOptions(iterator)
    End Sub

    Private Function SettingsParts() As Dictionary(Of String, Object)
        ' A new dictionary is built on every call. Its keys are the section names that
        ' WriteOptions and ReadOptions must share.
        Return New Dictionary(Of String, Object) From {{"Addend1", Addend1}, {"Addend2", Addend2}, {"Minuend", Minuend}, {"Subtrahend", Subtrahend},
            {"Multiplicand", Multiplicand}, {"Multiplier", Multiplier}, {"Divisor", Divisor}, {"Quotient", Quotient}}
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares NumberSet and the eight operand settings with the original. Each
        ' is replaced by its own clone before the copy goes to the inherited Clone overload, whose
        ' result is returned.
        Dim mixed As MixedBasicOps = DirectCast(MemberwiseClone(), MixedBasicOps)
        mixed.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        mixed.Addend1 = DirectCast(Addend1.Clone, BasicAdditionAddend1)
        mixed.Addend2 = DirectCast(Addend2.Clone, BasicAdditionAddend2)
        mixed.Minuend = DirectCast(Minuend.Clone, BasicSubtractionMinuend)
        mixed.Subtrahend = DirectCast(Subtrahend.Clone, BasicSubtractionSubtrahend)
        mixed.Multiplicand = DirectCast(Multiplicand.Clone, BasicMultiplicationMultiplicand)
        mixed.Multiplier = DirectCast(Multiplier.Clone, BasicMultiplicationMultiplier)
        mixed.Divisor = DirectCast(Divisor.Clone, BasicDivisionDivisor)
        mixed.Quotient = DirectCast(Quotient.Clone, BasicDivisionQuotient)
        mixed = Clone(mixed)
        Return mixed
    End Function

End Class
