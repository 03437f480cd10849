' Builds, edits and saves a set of two-addend addition exercises. GenerateNewData makes one empty
' two-number group per exercise in NumberSet, and GenerateNumberPairs then fills each group from
' the Addend1, Addend2 and LimitSums settings. CreateExercises must run after that, because it
' turns each group into a BasicAdditionExercise and computes its solution. WriteElement and
' ReadElement save and restore the settings, the base-class data, the groups and the hidden values
' in one matching layout; WriteOptions and ReadOptions handle only the settings. Clone gives the
' copy its own NumberSet and settings objects.
Option Explicit On
Imports ZallaLor.MathResourceStudio7.Items

Public Class BasicAddition
    Inherits BasicOperations

#Region " Member Declarations "

    ''' <summary>
    ''' The three settings objects are what the grid edits, what generation reads and what
    ''' ReadProperties fills; Clone replaces them on a copy with their own clones.
    ''' </summary>
    Private _addend1 As BasicAdditionAddend1 = New BasicAdditionAddend1
    Private _addend2 As BasicAdditionAddend2 = New BasicAdditionAddend2
    Private _limitSums As BasicAdditionLimitSums = New BasicAdditionLimitSums

#End Region

#Region " Properties "

    Public Property Addend1() As BasicAdditionAddend1
        Get
            Return _addend1
        End Get
        Set(ByVal Value As BasicAdditionAddend1)
            _addend1 = Value
        End Set
    End Property

    Public Property Addend2() As BasicAdditionAddend2
        Get
            Return _addend2
        End Get
        Set(ByVal Value As BasicAdditionAddend2)
            _addend2 = Value
        End Set
    End Property

    Public Property LimitSums() As BasicAdditionLimitSums
        Get
            Return _limitSums
        End Get
        Set(ByVal Value As BasicAdditionLimitSums)
            _limitSums = Value
        End Set
    End Property

#End Region

#Region " Method:  GetProperties "

    ''' <summary>
    ''' The rows are appended in a fixed order: the base class's secondary category, then the three
    ''' settings subcategories under the category it returns, then the base class's final rows.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        propEnum = GetSecondaryProperties(propGrid)
        Addend1.GetProperties(propGrid, propEnum, "Addend 1")
        Addend2.GetProperties(propGrid, propEnum, "Addend 2")
        LimitSums.GetProperties(propGrid, propEnum, "Limit Sums")
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        ElementName = "BasicAddition"
        Name = "Basic Addition"
        ' ElementName is used as the workspace key here, so it must be set before this call.
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name
    End Sub

#End Region

#Region " Method:  GenerateNewData "

    ''' <summary>
    ''' Groups are cleared and rebuilt, so the group count always equals NumberOfExercises, and each
    ''' group holds exactly two Numbers at positions 0 and 1, which GenerateNumberPairs reads. If
    ''' NumberOfExercises is 0, NumberSet is left empty.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim i As Integer
        Dim number As MyMath.Number
        Dim numberGroup As MyMath.NumberGroup

        NumberSet.Groups.Clear()

        For i = 0 To NumberOfExercises - 1
            numberGroup = New MyMath.NumberGroup
            number = New MyMath.Number
            numberGroup.Numbers.Add(number)
            number = New MyMath.Number
            numberGroup.Numbers.Add(number)
            NumberSet.Groups.Add(numberGroup)
        Next

        GenerateNumberPairs()
    End Sub

#End Region

#Region " Method: GenerateNumberPairs "

    ''' <summary>
    ''' Each group is drawn freely from the two addend ranges, or, when LimitSums.Limit is set,
    ''' drawn so that the sum falls between the minimum and maximum sums. A group that
    ''' CheckForDuplicates still reports as a duplicate after the last retry is kept and counted in
    ''' DuplicateCount.
    ''' </summary>
    Private Sub GenerateNumberPairs()
        Dim addend1Low As Integer = Addend1.RangeLow
        Dim addend2Low As Integer = Addend2.RangeLow
        Dim addend1High As Integer = Addend1.RangeHigh
        Dim addend2High As Integer = Addend2.RangeHigh
        Dim limitedAddend1LowMinus As Integer
        Dim limitedAddend2LowMinus As Integer
        Dim limitedAddend1High As Integer
        Dim limitedAddend2High As Integer
        Dim addend1Distribution As Enumerations.DistributionEnumeration = Addend1.Distribution
        Dim addend2Distribution As Enumerations.DistributionEnumeration = Addend2.Distribution
        Dim sumMinimum As Integer = LimitSums.MinimumSum
        Dim sumMaximum As Integer = LimitSums.MaximumSum

        ' DuplicateCount is reset on every run; ShowDuplicates is only ever set to True below,
        ' never cleared here.
        DuplicateCount = 0

        addend1Low = MyMath.NumberSet.CheckMinValue(addend1Low, addend1High)
        addend2Low = MyMath.NumberSet.CheckMinValue(addend2Low, addend2High)
        sumMinimum = MyMath.NumberSet.CheckMinValue(sumMinimum, sumMaximum)

        Dim numberGroup As MyMath.NumberGroup
        Dim number1 As MyMath.Number
        Dim number2 As MyMath.Number
        Dim iterations As Integer
        ' The position of the current group, passed to CheckForDuplicates. It starts at 0 and
        ' rises by one per group.
        Dim group As Integer
        Dim targetSum As Integer
        Dim sumFound As Boolean
        Dim sumIterations As Integer

        ' The digit ranges come from the full addend ranges, and the same ones are used on the
        ' limited path even though that path narrows the bounds.
        Dim digitRanges1 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(addend1Low, addend1High)
        Dim digitRanges2 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(addend2Low, addend2High)

        For Each numberGroup In NumberSet.Groups
            number1 = numberGroup.Numbers(0)
            number2 = numberGroup.Numbers(1)
            iterations = 0
            Do
                If LimitSums.Limit = False Then
                    number1.GeneratedValue = MyMath.Utilities.GetRandomLong(addend1Low, addend1High, addend1Distribution, digitRanges1)
                    number2.GeneratedValue = MyMath.Utilities.GetRandomLong(addend2Low, addend2High, addend2Distribution, digitRanges2)
                Else
                    ' No addend can exceed the maximum sum, so both bounds of each range are
                    ' clamped to it. For example, a range of 1 to 50 with a maximum sum of 20
                    ' becomes 1 to 20, and a range of 30 to 50 becomes 20 to 20.
                    limitedAddend1High = GetLimitedRangeValue(addend1High, sumMaximum)
                    limitedAddend1LowMinus = GetLimitedRangeValue(addend1Low, sumMaximum)
                    limitedAddend2High = GetLimitedRangeValue(addend2High, sumMaximum)
                    limitedAddend2LowMinus = GetLimitedRangeValue(addend2Low, sumMaximum)
                    sumFound = False
                    sumIterations = 0
                    ' sumIterations runs from 0 through 100, so at most 101 pairs are drawn while
                    ' looking for a sum between sumMinimum and sumMaximum inclusive.
                    Do
                        number1.GeneratedValue = MyMath.Utilities.GetRandomLong(limitedAddend1LowMinus, limitedAddend1High, addend1Distribution, digitRanges1)
                        number2.GeneratedValue = MyMath.Utilities.GetRandomLong(limitedAddend2LowMinus, limitedAddend2High, addend2Distribution, digitRanges2)
                        If number1.GeneratedValue + number2.GeneratedValue <= sumMaximum And _
                            number1.GeneratedValue + number2.GeneratedValue >= sumMinimum Then
                            sumFound = True
                            Exit Do
                        End If
                        sumIterations += 1
                    Loop While sumIterations <= 100
                    ' The fallback ignores the addend ranges. It picks a target sum in
                    ' sumMinimum..sumMaximum (Next excludes its upper bound, hence the +1) and
                    ' splits it. For example, a target of 12 with a draw of 5 gives 5 + 7.
                    If sumFound = False Then
                        targetSum = FormWorkspace.MyRandom.Next(sumMinimum, sumMaximum + 1)
                        number1.GeneratedValue = FormWorkspace.MyRandom.Next(targetSum + 1)
                        number2.GeneratedValue = targetSum - number1.GeneratedValue
                    End If
                End If
                ' The loop ends as soon as the group is unique. Otherwise it redraws, up to 1001
                ' attempts in all (iterations 0 through 1000), and only a duplicate on the final
                ' attempt is counted.
                If NumberSet.CheckForDuplicates(group, numberGroup) = False Then
                    Exit Do
                Else
                    If iterations = 1000 Then
                        DuplicateCount += 1
                    End If
                End If
                iterations += 1
            Loop While iterations <= 1000
            group += 1
        Next

        ' The duplicates flag is raised only when at least one group could not be made unique.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

#Region " Method:  GetLimitedRangeValue "

    ''' <summary>
    ''' Returns the smaller of the two values, acting as an upper clamp: (30, 20) gives 20 and (5,
    ''' 20) gives 5.
    ''' </summary>
    Private Shared Function GetLimitedRangeValue(ByVal currentValue As Integer, _
        ByVal limitedValue As Integer) As Integer

        If currentValue > limitedValue Then
            Return limitedValue
        Else
            Return currentValue
        End If
    End Function

#End Region

#End Region

#Region " Method:  CreateExercises "

    ''' <summary>
    ''' Items is rebuilt from the current groups. ExerciseIndex i ties each exercise to its group
    ''' and to the answer-bank slot that EditItem updates.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim i As Integer
        Dim exercise As BasicAdditionExercise

        Items.Clear()

        For i = 0 To NumberSet.Groups.Count - 1
            exercise = New BasicAdditionExercise(NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

#End Region

#Region " Method:  WriteXML "

    ''' <summary>
    ''' Writes one ElementName element containing, in order: the general properties, the three
    ''' settings blocks, the base-class content, an Exercises element that each exercise writes
    ''' into, and a HiddenValues element with one "value" child per entry. ReadElement reads this
    ''' same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Dim exercise As BasicAdditionExercise
        Dim value As Integer

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, LimitSums, "LimitSums")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise In Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each value In HiddenValues
            writer.WriteElementString("value", value)
        Next
        writer.WriteEndElement() ' Hidden values
        writer.WriteEndElement() ' ElementName

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings and the base-class options, with no exercises or hidden values;
    ''' ReadOptions reads this back.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, LimitSums, "LimitSums")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

#End Region

#Region " Method:  ReadXML "

    ''' <summary>
    ''' Mirrors WriteElement. A null iterator leaves everything unchanged. The groups read here are
    ''' appended to NumberSet without clearing it, and Items is not rebuilt.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Dim exerciseIterator As System.Xml.XPath.XPathNodeIterator
        Dim groupIterator As System.Xml.XPath.XPathNodeIterator
        Dim numberGroup As MyMath.NumberGroup
        Dim number As MyMath.Number
        Dim hiddensIterator As System.Xml.XPath.XPathNodeIterator

        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        XmlUtilities.ReadProperties(iterator, LimitSums, "LimitSums", "LimitSumsProperties")
        MyBase.ReadElement(iterator)
        exerciseIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext() ' Move to exercises
        ' Each child of Exercises becomes one NumberGroup, and each element inside it becomes one
        ' Number.
        exerciseIterator = exerciseIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If exerciseIterator.Count > 0 Then
            While exerciseIterator.MoveNext()
                numberGroup = New MyMath.NumberGroup
                groupIterator = exerciseIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While groupIterator.MoveNext
                    number = New MyMath.Number
                    ' Attributes are read by position, not by name: the first is GeneratedValue
                    ' and the second is DecimalPlaces, so their order must match what the exercise
                    ' writes.
                    groupIterator.Current.MoveToFirstAttribute()
                    number.GeneratedValue = Long.Parse(groupIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    groupIterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(groupIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    numberGroup.Numbers.Add(number)
                    ' The navigator is moved back from the attribute to its element so that the
                    ' next MoveNext continues with the following sibling element.
                    groupIterator.Current.MoveToParent()
                Loop
                NumberSet.Groups.Add(numberGroup)
            End While
        End If
        hiddensIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        ' HiddenValues is optional; when it is absent or empty, nothing is added.
        If hiddensIterator.Count > 0 Then
            hiddensIterator.MoveNext()
            hiddensIterator = hiddensIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If hiddensIterator.Count > 0 Then
                While hiddensIterator.MoveNext()
                    HiddenValues.Add(MyMath.Utilities.IntegerStringToInvariantInteger(hiddensIterator.Current.Value))
                End While
            End If
        End If
    End Sub

#End Region

#Region " Method:  ReadXMLOptions "

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        XmlUtilities.ReadProperties(iterator, LimitSums, "LimitSums", "LimitSumsProperties")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region " Method:  EditItem "

    ''' <summary>
    ''' Returns True only when the item is a BasicAdditionExercise and its Edit returns True; in
    ''' that case the answer bank entry at the exercise's index gets the new formatted solution. A
    ''' null item or any other type returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio7.Items.Item) As Boolean
        Dim additionExercise As BasicAdditionExercise

        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                additionExercise = TryCast(item, BasicAdditionExercise)
                If additionExercise IsNot Nothing Then
                    If additionExercise.Edit = True Then
                        AnswerBank.ChangeAnswerBank(additionExercise.ExerciseIndex, _
                            additionExercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

#End Region

#Region " Method:  Cloneable "

    Public Overrides Function Clone() As Object
        Dim addition As BasicAddition

        ' MemberwiseClone alone would leave the copy sharing NumberSet and the settings objects
        ' with the original, so each one is replaced with its own clone before the copy goes
        ' through the Clone overload.
        addition = DirectCast(MyBase.MemberwiseClone, BasicAddition)
        addition.NumberSet = DirectCast(NumberSet.Clone, MyMath.NumberSet)
        addition.Addend1 = DirectCast(Addend1.Clone, BasicAdditionAddend1)
        addition.Addend2 = DirectCast(Addend2.Clone, BasicAdditionAddend2)
        addition.LimitSums = DirectCast(LimitSums.Clone, BasicAdditionLimitSums)
        addition = Clone(addition)

        Return addition
    End Function

#End Region

End Class
