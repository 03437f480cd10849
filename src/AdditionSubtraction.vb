' Builds sets of mixed addition and subtraction exercises from settings edited in a property grid,
' and saves and restores them as XML. GenerateNewData picks a value count and a subtrahend count
' for each exercise from pipe-separated settings. It then builds a random addition/subtraction
' order for each exercise and draws values so that each subtrahend is capped at the running total.
' The resulting groups live in NumberSet, which IsDuplicate, CreateExercises, SetRounding,
' SetFormatting and ReadElement all read or fill. CreateExercises must run after generation or
' reading to turn those groups into exercise items with solutions.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

Public Class AdditionSubtraction : Inherits BasicOperations

#Region "Properties"
    ''' <summary>
    ''' Kept as a string so it can hold pipe-separated alternatives such as "3|4". GetNumberOfValues
    ''' picks one of them at random for each exercise.
    ''' </summary>
    Private _numberOfValues As String = CStr(4)
    <ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorValues), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property NumberOfValues() As String
        Get
            Return Me._numberOfValues
        End Get
        Set(ByVal value As String)
            Me._numberOfValues = value
        End Set
    End Property
    ''' <summary>
    ''' Same pipe-separated form as NumberOfValues. After parsing, each chosen count is clipped to
    ''' one less than that exercise's value count.
    ''' </summary>
    Private _numberOfSubtrahends As String = CStr(2)
    <ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorSubtrahends), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property NumberOfSubtrahends() As String
        Get
            Return Me._numberOfSubtrahends
        End Get
        Set(ByVal value As String)
            Me._numberOfSubtrahends = value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator holds this to 0 through 999999. GenerateNewData uses it as the upper
    ''' bound for addends and the base for the first value.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999})>
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Same 0 to 999999 limit. Before use it goes through CheckMinValue together with RangeHigh.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999})>
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Integer)
            Me._rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to GetDistributedRandomInteger for every value drawn in GenerateNewData.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property
#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim en1, en2 As PropertyEnumerator
        en1 = Me.GetInitialProperties(propGrid)

        en2 = propGrid.AppendProperty(en1, 3, "Exercise Orientation", Me, "Orientation", "")
        en2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        en2.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed choices, so each radio button gets its
        ' own line.
        en2.Property.HeightMultiplier = en2.Property.Value.GetDisplayedValues.Length
        ' Orientation is tagged ExerciseSetUpdate, while the count and range rows are tagged
        ' ExerciseSetGenerate, so grid handlers can tell the two kinds of change apart.
        en2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        en2.Property.Comment = "Sets the exercise orientation."

        en2 = propGrid.AppendProperty(en1, 1, "Number of Values", Me, "NumberOfValues", "")
        en2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        en2.Property.Comment = "Sets the number of values in each exercise. Select multiple values to vary the number of values in the exercise set. Example: 3|4 will produce a set of 3 and 4 value exercises."
        en2 = propGrid.AppendProperty(en1, 1, "Number of Subtrahends", Me, "NumberOfSubtrahends", "")
        en2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        en2.Property.Comment = "Sets the number of subtrahends in each exercise. Note that subtrahends will always be at least one less than the total number of values and that if the number of subtrahends exceed the number of addends the first addend will be greater than the selected ranges to avoid negative values."

        ' Builds the range text from the same 0 and 999999 bounds that the RangeHigh and RangeLow
        ' validators use, formatted with the current culture's digit grouping.
        Dim rangeValues As String = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 999999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        en2 = propGrid.AppendProperty(en1, 1, "Range High", Me, "RangeHigh", "")
        en2.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeValues
        en2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        en2 = propGrid.AppendProperty(en1, 1, "Range Low", Me, "RangeLow", "")
        en2.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeValues
        en2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        Me.GetFinalProperties(propGrid)

    End Sub
    Public Sub New()
        ElementName = "AdditionSubtraction"
        Name = "Multiple Operations: Addition Subtraction"

        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name
    End Sub

    ''' <summary>
    ''' The middle value, focalValue, is computed on an unnumbered line: with RangeLow 1 and
    ''' RangeHigh 9 it is (8 \ 2) + 1 = 5. It sets the first value's range when additions and
    ''' subtractions balance, and caps subtrahends when addends do not clearly outnumber them.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim currentMinValue As Integer = RangeLow
        Dim currentMaxValue As Integer = RangeHigh

        'Check the minimum value against the maximum value
        currentMinValue = MyMath.Utilities.CheckMinValue(currentMinValue, currentMaxValue)

        'Set the focal value
        Dim focalValue As Integer = ((currentMaxValue - currentMinValue) \ 2) + currentMinValue 'this sets the middle value

        'Get and reinitialize the ranges
        Dim ranges = MyMath.Utilities.SetRanges(currentMinValue, currentMaxValue)

        Dim num As Number = Nothing
        Dim newGroup As NumberGroup = Nothing
        Dim firstMinValue, firstMaxValue As Integer

        'convert number of values and number of subtrahends to arrays, then adjust to ensure 'Subrahends' is always one less than values
        Dim valueCounts As Integer() = GetNumberOfValues()
        ' Subtrahend counts are drawn independently of value counts. Both arrays have
        ' NumberOfExercises entries, so index i refers to the same exercise in each.
        Dim subtrahendCounts As Integer() = GetNumberOfSubtrahends()
        For i = 0 To valueCounts.Length - 1
            ' Example: 4 values with 5 subtrahends becomes 3 subtrahends, because the first value
            ' is always an addend.
            If subtrahendCounts(i) >= valueCounts(i) Then subtrahendCounts(i) = valueCounts(i) - 1
        Next

        'Create subtraction/addition operation sequences
        Dim sequences As New TCollection(Of ArrayList)
        Dim subtractionSequence As ArrayList
        ' Builds one 0/1 sequence per exercise, where 0 means add and 1 means subtract. Position 0
        ' is always 0. At position c, temNumValues equals numValues minus c, the number of
        ' positions still to fill.
        For s = 0 To valueCounts.Length - 1
            Dim numValues, temNumValues, numSubtrahends, concatenation As Integer
            numValues = valueCounts(s)
            temNumValues = numValues
            numSubtrahends = subtrahendCounts(s)
            subtractionSequence = New ArrayList
            For c = 0 To numValues - 1
                If c = 0 Then
                    subtractionSequence.Add(0)
                Else
                    If numSubtrahends > 0 Then
                        ' While fewer subtrahends remain than open positions, a coin flip decides.
                        ' Otherwise every remaining position is forced to 1. Trace with 4 values
                        ' and 2 subtrahends: c=1 flips 0, c=2 has 2 not less than 2 and is forced
                        ' to 1, c=3 is forced to 1, giving 0,0,1,1 with exactly two subtractions.
                        If numSubtrahends < temNumValues Then
                            concatenation = My.Forms.FormWorkspace.MyRandom.Next(2)
                            subtractionSequence.Add(concatenation)
                            If concatenation = 1 Then
                                numSubtrahends -= 1
                            End If
                        Else
                            subtractionSequence.Add(1)
                            numSubtrahends -= 1
                        End If
                    Else
                        subtractionSequence.Add(0)
                    End If
                End If
                temNumValues -= 1
            Next
            sequences.Add(subtractionSequence)
        Next

        'Give the NumberSet a Reset
        NumberSet.Groups.Clear()
        ' Reset together with the cleared groups, so the count covers only this generation run.
        DuplicateCount = 0

        'Generate the random values
        For s = 0 To sequences.Count - 1
            subtractionSequence = sequences(s)
            Dim numValues As Integer = valueCounts(s)
            Dim numSubtrahend As Integer = subtrahendCounts(s)
            ' numAddend includes the first value. Example: 4 values and 3 subtrahends give 1
            ' addend, extraSubtractions 2 and movements -2.
            Dim numAddend As Integer = numValues - numSubtrahend
            Dim extraSubtractions As Integer = numSubtrahend - numAddend
            Dim movements As Integer = numAddend - numSubtrahend 'Represents the net movement
            'If the subtractions exceed the additions, the first addend will be larger than the range

            For counterTemp = 0 To 100
                newGroup = New NumberGroup
                Dim workingValue As Integer = 0
                'cycle through the sequence, creating the values of a single equation
                For i = 0 To numValues - 1
                    If i = 0 Then
                        num = New Number
                        Select Case movements
                            Case Is = 0 'the number of additions and subtractions will be the same and therefore the first addend can be large
                                firstMaxValue = currentMaxValue
                                firstMinValue = focalValue
                            Case Is > 0 'the first addend can use the full range
                                firstMaxValue = currentMaxValue
                                firstMinValue = currentMinValue
                            Case Is < 0 'the first addend will be larger than the range
                                ' Lifts the first value so that later subtractions have room. With
                                ' range 1 to 9, focal 5 and extraSubtractions 2, the first value
                                ' is drawn from 11 to 19.
                                firstMaxValue = currentMaxValue + (focalValue * extraSubtractions)
                                firstMinValue = currentMinValue + (focalValue * extraSubtractions)
                        End Select
                        num.GeneratedValue = MyMath.Utilities.GetDistributedRandomInteger(firstMinValue, firstMaxValue, Distribution, ranges)
                        num.NumberType = 0
                        workingValue += CInt(num.GeneratedValue)
                    Else
                        ' A 0 in the sequence means addition, and additions never touch the focal
                        ' cap.
                        If CInt(subtractionSequence(i)) = 0 Then 'the operation is addition so the new addend can use the full range
                            num = New Number
                            firstMaxValue = currentMaxValue
                            firstMinValue = currentMinValue
                            num.GeneratedValue = MyMath.Utilities.GetDistributedRandomInteger(firstMinValue, firstMaxValue, Distribution, ranges)
                            num.NumberType = 0
                            workingValue += CInt(num.GeneratedValue)
                        Else 'the operation is subtraction so the new subtrahend must accomodate remaining subtractions and additions
                            num = New Number
                            ' The full range is used only when addends outnumber subtrahends by at
                            ' least two. Otherwise the subtrahend is capped at the focal value.
                            If movements > 1 Then
                                firstMaxValue = currentMaxValue
                                firstMinValue = currentMinValue
                            Else
                                firstMaxValue = focalValue
                                firstMinValue = currentMinValue
                            End If
                            ' Capping at the running total keeps the subtraction from going below
                            ' zero. Example: workingValue 3 with movements 0 gives max 5, cut to
                            ' 3, min 1. If workingValue is 0, both bounds become 0.
                            If firstMaxValue >= workingValue Then firstMaxValue = workingValue
                            If firstMinValue > firstMaxValue Then firstMinValue = firstMaxValue
                            num.GeneratedValue = MyMath.Utilities.GetDistributedRandomInteger(firstMinValue, firstMaxValue, Distribution, ranges)
                            ' NumberType 1 marks a subtraction and 0 an addition. IsDuplicate
                            ' compares this field, and ReadElement restores it.
                            num.NumberType = 1
                            workingValue -= CInt(num.GeneratedValue)
                        End If
                    End If
                    newGroup.Numbers.Add(num)
                Next
                ' Compares only against groups already accepted into NumberSet, not against
                ' earlier rejected attempts.
                If IsDuplicate(newGroup) Then
                    If counterTemp >= 100 Then
                        DuplicateCount += 1
                    End If
                Else
                    Exit For
                End If
            Next
            NumberSet.Groups.Add(newGroup)
        Next

        ' Raises ShowDuplicates only when at least one exercise used up all its attempts.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' A group counts as a duplicate only if an existing group has the same length and matches
    ''' position by position in both GeneratedValue and NumberType. The same numbers in another
    ''' order, or with other operations, do not count.
    ''' </summary>
    Private Function IsDuplicate(ByVal myNumbergroup As NumberGroup) As Boolean
        ' Nothing converts to False here. It is always set before being read.
        Dim allMatch As Boolean = Nothing
        For i = 0 To NumberSet.Groups.Count - 1
            If NumberSet.Groups(i).Numbers.Count = myNumbergroup.Numbers.Count Then
                allMatch = True
                For j = 0 To NumberSet.Groups(i).Numbers.Count - 1
                    If Not (myNumbergroup.Numbers(j).GeneratedValue = NumberSet.Groups(i).Numbers(j).GeneratedValue) OrElse
                        Not (myNumbergroup.Numbers(j).NumberType = NumberSet.Groups(i).Numbers(j).NumberType) Then
                        allMatch = False
                        Exit For
                    End If
                Next
                If allMatch Then Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Splits NumberOfValues on "|" and picks one entry at random for each exercise, since Next(0,
    ''' n) returns 0 to n-1. With "3|4" and 10 exercises, the result is ten entries, each 3 or 4.
    ''' </summary>
    Private Function GetNumberOfValues() As Integer()
        Dim temNumbers As Integer()
        Try
            Dim numsTemA As String()
            Dim ch As Char = "|"
            numsTemA = Me.NumberOfValues.Split(ch)
            Dim numValues As Integer = numsTemA.Length
            Dim sel As Integer
            temNumbers = New Integer(Me.NumberOfExercises - 1) {}
            For i = 0 To temNumbers.Length - 1
                sel = My.Forms.FormWorkspace.MyRandom.Next(0, numValues)
                temNumbers(i) = CInt(numsTemA(sel))
            Next
        Catch ex As ArgumentOutOfRangeException
            Call Exceptions.Handle(ex)
            Return Nothing
        Finally
        End Try
        Return temNumbers
    End Function
    ''' <summary>
    ''' Mirrors GetNumberOfValues for the subtrahend setting, with its own random picks, so value
    ''' and subtrahend counts are not paired.
    ''' </summary>
    Private Function GetNumberOfSubtrahends() As Integer()
        Dim temNumbers As Integer()
        Try
            Dim numsTemA As String()
            Dim ch As Char = "|"
            numsTemA = Me.NumberOfSubtrahends.Split(ch)
            Dim numValues As Integer = numsTemA.Length
            Dim sel As Integer
            temNumbers = New Integer(Me.NumberOfExercises - 1) {}
            For i = 0 To temNumbers.Length - 1
                sel = My.Forms.FormWorkspace.MyRandom.Next(0, numValues)
                temNumbers(i) = CInt(numsTemA(sel))
            Next
        Catch ex As ArgumentOutOfRangeException
            Call Exceptions.Handle(ex)
            Return Nothing
        Finally
        End Try
        Return temNumbers
    End Function
    ''' <summary>
    ''' Rebuilds Items from NumberSet in group order. The stored ExerciseIndex is what EditItem
    ''' later passes to the answer bank.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        Dim exercise As AdditionSubtractionExercise
        For i = 0 To NumberSet.Groups.Count - 1
            exercise = New AdditionSubtractionExercise(NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub
    ''' <summary>
    ''' No rounding applies to these integers, so each ModifiedValue is simply the generated value.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each group In NumberSet.Groups
            For Each num In group.Numbers
                num.ModifiedValue = num.GeneratedValue
                num.Rounded = False
            Next
        Next
    End Sub

    Public Overrides Sub SetFormatting()
        For Each group In NumberSet.Groups
            For Each num In group.Numbers
                num.DecimalPadding = True
                num.Currency = False
                num.SetDecimalFormatting()
            Next
        Next
    End Sub

#Region "Read/Write Configuration"
    ''' <summary>
    ''' Writes the outer element with the General properties and the base content. It then wraps
    ''' each exercise's XML in an Exercises element. The two WriteEndElement calls close Exercises
    ''' first and then the outer element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        ' The typed loop variable casts every item, so Items must hold only
        ' AdditionSubtractionExercise objects.
        For Each exercise As AdditionSubtractionExercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement() 'End Exercises
        writer.WriteEndElement() 'End Element
        Return writer
    End Function

    ''' <summary>
    ''' Same properties and base options as WriteElement, but without exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'read properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        MyBase.ReadElement(iterator)

        'add the values back into the number set groups

        Dim numSetIterator As System.Xml.XPath.XPathNodeIterator
        ' matchSelf True lets the current node itself count as Exercises. MoveNext positions on
        ' the first match before its element children are taken.
        numSetIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        numSetIterator.MoveNext()
        numSetIterator = numSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If numSetIterator.Count > 0 Then
            Do While numSetIterator.MoveNext
                Dim newGroup As New NumberGroup
                Dim valueIterator As System.Xml.XPath.XPathNodeIterator
                valueIterator = numSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Dim myNumber As New Number
                Do While valueIterator.MoveNext
                    ' Attributes are read by position: first the value, second the decimal places,
                    ' the third is skipped, and fourth the number type. A change in attribute
                    ' order would misread the data.
                    valueIterator.Current.MoveToFirstAttribute()
                    myNumber.GeneratedValue = Long.Parse(valueIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    valueIterator.Current.MoveToNextAttribute()
                    myNumber.DecimalPlaces = Integer.Parse(valueIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    valueIterator.Current.MoveToNextAttribute()
                    valueIterator.Current.MoveToNextAttribute()
                    myNumber.NumberType = Integer.Parse(valueIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                    newGroup.Numbers.Add(myNumber)
                    ' Returns the navigator from the attribute to its element, so the next
                    ' MoveNext continues with the sibling values.
                    valueIterator.Current.MoveToParent()
                    ' A fresh Number for each value keeps the entries in a group from sharing one
                    ' instance.
                    myNumber = New Number
                Loop
                NumberSet.Groups.Add(newGroup)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

    ''' <summary>
    ''' Returns True only for an AdditionSubtractionExercise whose Edit reports a change. In that
    ''' case the answer bank entry at its ExerciseIndex gets the new formatted solution. A null item
    ''' returns Nothing, which is False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return Nothing

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim e As AdditionSubtractionExercise = TryCast(item, AdditionSubtractionExercise)
            If e IsNot Nothing Then

                If e.Edit Then
                    'change the answerbank value
                    AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.NumberGroup.Solution.FormattedValue)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies fields shallowly. NumberSet is then replaced with the result of
        ' NumberSet.Clone, and the copy is passed through the Clone overload that takes an object.
        Dim myNewClass As AdditionSubtraction = CType(Me.MemberwiseClone(), AdditionSubtraction)
        myNewClass.NumberSet = CType(Me.NumberSet.Clone, MyMath.NumberSet)
        myNewClass = Clone(myNewClass)
        Return myNewClass
    End Function
End Class
