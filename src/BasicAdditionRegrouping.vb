' Builds worksheets of two-addend addition exercises in which the carry from each column, ones up
' to thousands, is forced on, forced off or left to chance. GenerateNewData creates one two-number
' group per exercise. GenerateNumberPairs then draws random addends from the Addend1 and Addend2
' ranges, and SetRegrouping rewrites their digits column by column through ApplyRegrouping.
' Drawing is retried until the pair fits its ranges and is not a duplicate. CreateExercises turns
' each group into a BasicAdditionRegroupingExercise with its sum, and settings and exercise data
' are written to and read back from XML.
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint.SmartPropertyGrid
Imports Telerik.WinControls.UI
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class BasicAdditionRegrouping
    Inherits BasicOperations

    Private _addend1 As New BasicAdditionRegroupingAddend1
#Region "Properties"
    Public Property Addend1() As BasicAdditionRegroupingAddend1
    Get
        Return _addend1
    End Get
    Set(ByVal value As BasicAdditionRegroupingAddend1)
        _addend1 = value
    End Set
End Property

    Private _addend2 As New BasicAdditionRegroupingAddend2

    Public Property Addend2() As BasicAdditionRegroupingAddend2
    Get
        Return _addend2
    End Get
    Set(ByVal value As BasicAdditionRegroupingAddend2)
        _addend2 = value
    End Set
End Property

    ''' <summary>
    ''' Per-column carry options; SetRegrouping reads Regrouping1, Regrouping10, Regrouping100 and
    ''' Regrouping1000 for columns 0 to 3.
    ''' </summary>
    Private _regrouping As New BasicAdditionRegroupingProperties

    Public Property Regrouping() As BasicAdditionRegroupingProperties
    Get
        Return _regrouping
    End Get
    Set(ByVal value As BasicAdditionRegroupingProperties)
        _regrouping = value
    End Set
End Property

#End Region

    ''' <summary>
    ''' The grid shows the base settings first, then a subcategory for each addend and one for the
    ''' carry options under the secondary category, then whatever GetFinalProperties appends.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim secondaryCategory As PropertyEnumerator = Nothing
        secondaryCategory = GetSecondaryProperties(propGrid)

        Me.Addend1.GetProperties(propGrid, secondaryCategory, "Addend 1")

        Me.Addend2.GetProperties(propGrid, secondaryCategory, "Addend 2")

        Me.Regrouping.GetProperties(propGrid, secondaryCategory, "Regrouping")

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        MyBase.New()
        ' ElementName is the tag WriteElement opens for this worksheet.
        ElementName = "BasicAdditionRegrouping"
        Name = "Basic Addition and Regrouping"
        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name
    End Sub

    Public Overrides Sub GenerateNewData()
        ' Old groups are dropped first so the set holds exactly NumberOfExercises groups.
        NumberSet.Groups.Clear()
        Dim k As Integer
        For k = 0 To NumberOfExercises - 1
            Dim myNumberGroup As New Mymath.NumberGroup
            Dim myNumber As New Mymath.Number
            myNumberGroup.Numbers.Add(myNumber)
            ' A fresh Number fills the second slot, so the two addends are separate objects and
            ' not one object added twice.
            myNumber = New Number()
            myNumberGroup.Numbers.Add(myNumber)
            NumberSet.Groups.Add(myNumberGroup)
        Next
        GenerateNumberPairs()
    End Sub

    ''' <summary>
    ''' For each group, up to 101 draws are made and each is passed through SetRegrouping; the first
    ''' pair still inside both ranges is kept, otherwise the last draw stands. That pair is checked
    ''' for duplicates, and the whole draw repeats up to 101 times; a group still duplicated on the
    ''' final pass is counted in DuplicateCount.
    ''' </summary>
    Private Sub GenerateNumberPairs()

        Dim addend1_RangeLow As Integer = Addend1.RangeLow
        Dim addend2_RangeLow As Integer = Me.Addend2.RangeLow
        Dim addend1_RangeHigh As Integer = Addend1.RangeHigh
        Dim addend2_RangeHigh As Integer = Me.Addend2.RangeHigh
        Dim addend1_Distribution As DistributionEnumeration = Me.Addend1.Distribution
        Dim addend2_Distribution As DistributionEnumeration = Me.Addend2.Distribution
        DuplicateCount = 0
        'start by checking to see if house numbers are reversed or if they are the same. Then just switch them and go with this.
        addend1_RangeLow = NumberSet.CheckMinValue(addend1_RangeLow, addend1_RangeHigh)
        addend2_RangeLow = NumberSet.CheckMinValue(addend2_RangeLow, addend2_RangeHigh)
        Dim myNumberGroup As NumberGroup
        Dim myNumber1 As Mymath.Number
        Dim myNumber2 As Mymath.Number

        Dim IterationA, j As Integer
        Dim myDigitArray1 As TCollection(Of DigitRange) = Utilities.SetRanges(addend1_RangeLow, addend1_RangeHigh)
        Dim myDigitArray2 As TCollection(Of DigitRange) = Utilities.SetRanges(addend2_RangeLow, addend2_RangeHigh)

        For Each myNumberGroup In NumberSet.Groups
            myNumber1 = myNumberGroup.Numbers(0)
            myNumber2 = myNumberGroup.Numbers(1)
            For IterationA = 0 To 100
                For IterationB As Integer = 0 To 100
                    myNumber1.GeneratedValue = Utilities.GetRandomLong(addend1_RangeLow, addend1_RangeHigh, addend1_Distribution, myDigitArray1)
                    myNumber2.GeneratedValue = Utilities.GetRandomLong(addend2_RangeLow, addend2_RangeHigh, addend2_Distribution, myDigitArray2)
                    ' Digit changes can move a value out of range: with Addend1 limited to
                    ' 100..199, a No setting on the hundreds column can replace the leading 1 with
                    ' any digit from 1 to 9, hence the range test below.
                    SetRegrouping(myNumber1.GeneratedValue, myNumber2.GeneratedValue)
                    If myNumber1.GeneratedValue >= addend1_RangeLow AndAlso myNumber1.GeneratedValue <= addend1_RangeHigh AndAlso _
                        myNumber2.GeneratedValue >= addend2_RangeLow AndAlso myNumber2.GeneratedValue <= addend2_RangeHigh Then
                        Exit For
                    End If
                Next
                'once numbers passed won check, check for duplicates
                If Not NumberSet.CheckForDuplicates(j, myNumberGroup) Then
                    Exit For
                Else
                    'just complete the loop, if duplicate numbers happen, whatever.
                    If IterationA = 100 Then
                        ' Counted only when the last retry is still a duplicate, so each group
                        ' adds at most one.
                        DuplicateCount += 1
                    End If
                End If
            Next
            j += 1
        Next
        ' This method only ever sets ShowDuplicates to True, never back to False.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Digits are reversed so index 0 is the ones column. Only columns present in both numbers and
    ''' no higher than thousands are changed. Because VB copies ByRef property arguments back, the
    ''' rebuilt values replace each Number's GeneratedValue.
    ''' </summary>
    Private Sub SetRegrouping(ByRef firstNumber As Long, ByRef secondNumber As Long)
        Dim digitArray1() As Integer = NumberSet.NumberToReversedArray(firstNumber)
        Dim digitArray2() As Integer = NumberSet.NumberToReversedArray(secondNumber)
        Dim digit As Integer

        For digit = 0 To digitArray1.Length - 1 Step 1
            If digitArray2.Length - 1 < digit Then
                Exit For
            End If
            Dim leadingDigit1, leadingDigit2, regroupFromPrevious As Boolean
            ' A digit is leading when it is the highest column of its number, which
            ' ApplyRegrouping keeps from becoming 0.
            If digitArray1.Length - 1 = digit Then
                leadingDigit1 = True
            Else
                leadingDigit1 = False
            End If
            If digitArray2.Length - 1 = digit Then
                leadingDigit2 = True
            Else
                leadingDigit2 = False
            End If
            regroupFromPrevious = False

            Select Case digit
                Case Is = 0 'ones columns
                    ' The ones digit is never treated as leading, so a one-digit addend may end up
                    ' 0.
                    leadingDigit1 = False
                    leadingDigit2 = False
                    ApplyRegrouping(Regrouping.Regrouping1, digitArray1(digit), digitArray2(digit), leadingDigit1, leadingDigit2, regroupFromPrevious)
                Case Is = 1 'tens columns
                    ' A column is told a carry arrives only when the column below is set to Yes; a
                    ' Random setting below counts as no carry.
                    If Regrouping.Regrouping1 = RegroupingEnumeration.Yes Then regroupFromPrevious = True
                    ApplyRegrouping(Regrouping.Regrouping10, digitArray1(digit), digitArray2(digit), leadingDigit1, leadingDigit2, regroupFromPrevious)
                Case Is = 2 'hundreds columns
                    If Regrouping.Regrouping10 = RegroupingEnumeration.Yes Then regroupFromPrevious = True
                    ApplyRegrouping(Regrouping.Regrouping100, digitArray1(digit), digitArray2(digit), leadingDigit1, leadingDigit2, regroupFromPrevious)
                Case Is = 3 'thousands columns
                    If Regrouping.Regrouping100 = RegroupingEnumeration.Yes Then regroupFromPrevious = True
                    ApplyRegrouping(Regrouping.Regrouping1000, digitArray1(digit), digitArray2(digit), leadingDigit1, leadingDigit2, regroupFromPrevious)

            End Select
        Next
        firstNumber = NumberSet.ReversedArrayToNumber(digitArray1)
        secondNumber = NumberSet.ReversedArrayToNumber(digitArray2)
    End Sub

    ''' <summary>
    ''' Changes one column's digit pair in place: Random keeps the drawn digits, No keeps the column
    ''' total below 10 even with an incoming carry, and Yes forces it to 10 or more.
    ''' </summary>
    Private Sub ApplyRegrouping(ByVal regroupOption As RegroupingEnumeration, ByRef digit1 As Integer, ByRef digit2 As Integer, _
                                    ByVal leadingDigit1 As Boolean, ByVal leadingDigit2 As Boolean, ByVal regroupFromPrevious As Boolean)
        Dim topLimit2, bottomLimit2 As Integer
        Select Case regroupOption
            Case Is = RegroupingEnumeration.Random

            Case Is = RegroupingEnumeration.No
                Dim upperValue As Integer
                ' With a carry coming in, the digits may total at most 8, so digit1 + digit2 + 1
                ' stays at most 9.
                If Not regroupFromPrevious Then
                    upperValue = 9
                Else
                    upperValue = 8
                End If
                ' Example with upperValue 9: digits 7 and 6 total 13, so digit1 is redrawn, say as
                ' 4; topLimit2 becomes 5, and Next(5) gives digit2 from 0 to 4, a total of at most
                ' 8.
                If digit2 + digit1 > upperValue Then
                    If leadingDigit1 Then
                        digit1 = FormWorkspace.MyRandom.Next(1, upperValue + 1)
                    Else
                        digit1 = FormWorkspace.MyRandom.Next(0, upperValue + 1)
                    End If
                    topLimit2 = upperValue - digit1
                    digit2 = FormWorkspace.MyRandom.Next(topLimit2)
                End If
                ' A leading second digit cannot stay 0. Its new value is drawn from 1 up to just
                ' below the gap between digit1 and the first digit of Addend2.RangeHigh, or below
                ' 9 - digit1 when that gap is not positive. Example: RangeHigh 999 and digit1 3
                ' give topLimit2 6 and digit2 from 1 to 5.
                If leadingDigit2 And digit2 = 0 Then
                    ' Capping digit1 at 8 keeps 9 - digit1 at 1 or more.
                    If digit1 = 9 Then digit1 = 8
                    Dim myValue As Int32 = CInt(Me.Addend2.RangeHigh.ToString(CultureInfo.InvariantCulture).Substring(0, 1))

                    If myValue - digit1 > 0 Then
                        topLimit2 = myValue - digit1
                    Else
                        topLimit2 = 9 - digit1
                    End If
                    digit2 = FormWorkspace.MyRandom.Next(1, topLimit2)
                End If
                ' If the total plus the carry still passes 9, one digit is lowered by 1; digit1 is
                ' lowered only while it stays at 1 or more.
                If regroupFromPrevious Then
                    If digit1 + digit2 + 1 > 9 Then
                        If digit1 > 1 Then
                            digit1 -= 1
                        Else
                            digit2 -= 1
                        End If
                    End If
                End If

            Case Is = RegroupingEnumeration.Yes
                ' A 0 is raised to 1 because 0 plus any single digit cannot reach 10.
                If digit1 = 0 Then digit1 = 1
                ' Example: digits 3 and 4 total 7, so bottomLimit2 is 7 and digit2 is drawn from 7
                ' to 9, giving totals of 10 to 12.
                If digit2 + digit1 < 10 Then
                    bottomLimit2 = 10 - digit1
                    digit2 = FormWorkspace.MyRandom.Next(bottomLimit2, 10)
                End If
                If leadingDigit2 And digit2 = 0 Then digit2 = 1
        End Select
    End Sub

    ''' <summary>
    ''' Each exercise's ExerciseIndex equals its group's position, which EditItem later uses to
    ''' update the answer bank.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        Dim index As Integer
        Dim newExercise As BasicAdditionRegroupingExercise
        For index = 0 To NumberSet.Groups.Count - 1
            newExercise = New BasicAdditionRegroupingExercise(NumberSet.Groups(index))
            newExercise.CalculateSolution()
            newExercise.ExerciseIndex = index
            Me.Items.Add(newExercise)
        Next
    End Sub


    ''' <summary>
    ''' The four property sections, the base data, an Exercises element and a HiddenValues element
    ''' with one value per entry are all nested in ElementName; ReadElement looks for these same
    ''' section and element names.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If
        writer.WriteStartElement(Me.ElementName, "http://www.worksheet-maker.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Me.Regrouping, "Regrouping")
        writer = MyBase.WriteElement(writer)
        'write exercise data
        writer.WriteStartElement("Exercises", "http://www.worksheet-maker.example")
        Dim item As BasicAdditionRegroupingExercise
        For Each item In Me.Items
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement()
        'write hidden values
        writer.WriteStartElement("HiddenValues", "http://www.worksheet-maker.example")
        Dim number As Integer
        For Each number In Me.HiddenValues
            writer.WriteElementString("value", CStr(number))
        Next
        writer.WriteEndElement()
        'close the element
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes the same settings sections as WriteElement, but no exercise or hidden-value data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Me.Regrouping, "Regrouping")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Each child of Exercises becomes a group, and each of its child elements becomes a Number,
    ''' with the first attribute read as GeneratedValue and the second as DecimalPlaces, so
    ''' attribute order matters. Groups are added to NumberSet without clearing it, and HiddenValues
    ''' is read only when present.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
            XmlUtilities.ReadProperties(iterator, Me.Regrouping, "Regrouping", "RegroupingProperties")
            MyBase.ReadElement(iterator)
            Dim childIterator As System.Xml.XPath.XPathNodeIterator
            childIterator = iterator.Current.SelectDescendants("Exercises", "http://www.worksheet-maker.example", True)
            childIterator.MoveNext()
            childIterator = childIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If childIterator.Count > 0 Then
                Dim numberGroup As NumberGroup
                Dim number As Number
                Dim grandChildIterator As Xml.XPath.XPathNodeIterator
                While childIterator.MoveNext
                    numberGroup = New NumberGroup
                    grandChildIterator = childIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                    While grandChildIterator.MoveNext
                        number = New Number
                        grandChildIterator.Current.MoveToFirstAttribute()
                        number.GeneratedValue = Long.Parse(grandChildIterator.Current.Value, CultureInfo.InvariantCulture)
                        grandChildIterator.Current.MoveToNextAttribute()
                        number.DecimalPlaces = Integer.Parse(grandChildIterator.Current.Value, CultureInfo.InvariantCulture)
                        numberGroup.Numbers.Add(number)
                        ' Puts the navigator back on the number element after visiting its
                        ' attributes, before the iterator moves on.
                        grandChildIterator.Current.MoveToParent()
                    End While
                    Me.NumberSet.Groups.Add(numberGroup)
                End While
            End If
            Dim hiddenIterator As System.Xml.XPath.XPathNodeIterator
            hiddenIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.worksheet-maker.example", True)
            If hiddenIterator.Count > 0 Then
                hiddenIterator.MoveNext()
                hiddenIterator = hiddenIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                If hiddenIterator.Count > 0 Then
                    While hiddenIterator.MoveNext
                        Me.HiddenValues.Add(Utilities.IntegerStringToInvariantInteger(hiddenIterator.Current.Value))
                    End While
                End If
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
            XmlUtilities.ReadProperties(iterator, Me.Regrouping, "Regrouping", "RegroupingProperties")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for an exercise of this worksheet that the user confirms in the editor;
    ''' its answer bank entry is then replaced with the new formatted sum.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As BasicAdditionRegroupingExercise = TryCast(item, BasicAdditionRegroupingExercise)
                If Not exercise Is Nothing Then
                    If exercise.Edit Then
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so NumberSet and the three settings objects are
        ' replaced with their own clones before the base class finishes the copy.
        Dim newBasicAdditionRegrouping As BasicAdditionRegrouping = Me.MemberwiseClone
        newBasicAdditionRegrouping.NumberSet = CType(Me.NumberSet.Clone, NumberSet)
        newBasicAdditionRegrouping.Addend1 = CType(Me.Addend1.Clone, BasicAdditionRegroupingAddend1)
        newBasicAdditionRegrouping.Addend2 = CType(Me.Addend2.Clone, BasicAdditionRegroupingAddend2)
        newBasicAdditionRegrouping.Regrouping = CType(Me.Regrouping.Clone, BasicAdditionRegroupingProperties)
        newBasicAdditionRegrouping = MyBase.Clone(newBasicAdditionRegrouping)
        Return newBasicAdditionRegrouping
    End Function

End Class
