' Generates, formats and stores an advanced subtraction activity, in which each exercise pairs a
' minuend with a subtrahend drawn from ranges the user sets. GenerateNewData builds one empty
' two-number group per exercise, and GenerateNumberPairs fills them. SetRounding then writes each
' ModifiedValue from its GeneratedValue, SetDecimalPlaces reads those ModifiedValues to compare
' scaled sizes, and SetFormatting configures display. CreateExercises wraps each group in an
' exercise object. Throughout, Numbers(0) of a group is the minuend and Numbers(1) the subtrahend.
' The minuend and subtrahend settings live in MinuendProperties and SubtrahendProperties, which
' the property grid, the XML read/write methods and Clone all share.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports System.Globalization
Imports System.ComponentModel

''' <summary>
''' Holds the activity-wide settings and overrides the AdvancedOperations hooks for generating
''' numbers, applying decimals, rounding and formatting, XML persistence, editing and cloning.
''' </summary>
Public Class AdvancedSubtraction : Inherits AdvancedOperations

#Region "Properties"
    ''' <summary>
    ''' Range, distribution and rounding settings for the first number of each group. The setter
    ''' replaces the object wholesale, and Clone gives each copy its own instance.
    ''' </summary>
    Private _minuend As New MinuendProperties
    Public Property Minuend() As MinuendProperties
        Get
            Return _minuend
        End Get
        Set(ByVal value As MinuendProperties)
            _minuend = value
        End Set
    End Property

    ''' <summary>
    ''' Same kind of settings for the second number of each group. These ranges drive subtrahend
    ''' draws and, when negative differences are disallowed, also the minuend's lower bound.
    ''' </summary>
    Private _subtrahend As New SubtrahendProperties
    Public Property Subtrahend() As SubtrahendProperties
        Get
            Return _subtrahend
        End Get
        Set(ByVal value As SubtrahendProperties)
            _subtrahend = value
        End Set
    End Property

    ''' <summary>
    ''' The default is the integer 0, which Visual Basic implicitly converts to the string "0".
    ''' SetDecimalPlaces parses this text through Utilities.GetDecimalPlaces, passing 100 as the
    ''' second argument.
    ''' </summary>
    Private _decimals As String = 0
    ''' <summary>
    ''' Specifies the number of decimal places in each number of all exercises.
    ''' </summary>
    ''' <value>
    ''' decimals: the integer value of a single decimal place (5), or an integer range ("4 - 6"), or a comma-delimited list of single values or ranges ("2, 4 - 6")
    ''' </value>
    ''' <remarks>Do not allow values greater than 100.</remarks>
    <Browsable(True)> _
<Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), _
TypeConverter(GetType(ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' When True, SetDecimalPlaces gives every number exactly two decimal places and ignores
    ''' Decimals. SetFormatting also marks numbers as currency.
    ''' </summary>
    Private _currency As Boolean
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    ''' <summary>
    ''' When False, GenerateNumberPairs raises the minuend's lower bound and redraws pairs, and
    ''' SetDecimalPlaces redraws the subtrahend's decimal places. Both aim to keep minuend minus
    ''' subtrahend from going below zero.
    ''' </summary>
    Private _allowNegativeDifferences As Boolean
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property AllowNegativeDifferences() As Boolean
        Get
            Return _allowNegativeDifferences
        End Get
        Set(ByVal value As Boolean)
            _allowNegativeDifferences = value
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Generates the Advanced Subtraction Properties for the SmartPropertyGrid.
    ''' </summary>
    ''' <param name="propGrid">The SmartPropertyGrid.</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        ' The activity's own entries go into the category returned by GetSecondaryProperties.
        ' Minuend and subtrahend subcategories follow, and GetFinalProperties closes the grid.
        ' Currency and Decimals are tagged ExerciseSetUpdate. AllowNegativeDifferences is tagged
        ' ExerciseSetGenerate, matching its use inside GenerateNumberPairs.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        categoryEnum = GetSecondaryProperties(propGrid)

        propEnum = propGrid.AppendProperty(categoryEnum, 6, "Currency", Me, "Currency", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        propEnum = propGrid.AppendProperty(categoryEnum, 8001, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."
        ' Decimals is disabled only when the grid is built with Currency already on.
        ' SetDecimalPlaces ignores Decimals in that case anyway.
        If Currency Then
            propGrid.EnableProperty(propEnum, False)
        End If

        propEnum = propGrid.AppendProperty(categoryEnum, 2, "Allow Negative Differences", Me, "AllowNegativeDifferences", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Determines whether negative differences are allowed. If unchecked and the " & _
            "selected number ranges do not support non-negative solutions, the range for the minuend will be adjusted to " & _
            "prevent negative differences."

        ' Each settings object appends its own subcategory under the same category. The strings
        ' passed here become the subcategory captions.
        Minuend.GetProperties(propGrid, categoryEnum, "Minuend")
        Subtrahend.GetProperties(propGrid, categoryEnum, "Subtrahend")

        GetFinalProperties(propGrid)
    End Sub

    Sub New()
        ' ElementName becomes the XML element name in WriteElement and is also the key for the
        ' workspace lookup below, so it has to be assigned first.
        ElementName = "AdvancedSubtraction"
        Name = "Advanced Subtraction"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
        ' HasAnswerBank is set here, and EditItem writes to AnswerBank after an exercise is
        ' edited.
        Instructions.Text = My.Resources.InstructionsSubtraction
        Title.Text = Name
        HasAnswerBank = True
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Creates the number group objects.
    ''' </summary>
    ''' <remarks>
    ''' <para>Each number group object contains the minuend and subtrahend numbers and stores the 
    ''' solution.</para></remarks>
    Public Overrides Sub GenerateNewData()
        ' Clears every existing group and creates NumberOfExercises new groups, each holding
        ' exactly two empty Number objects (minuend first, subtrahend second). GenerateNumberPairs
        ' then fills them. When NumberOfExercises is 0, no groups are created and the pair loop
        ' has nothing to fill.
        Dim index As Integer
        Dim number As Number
        Dim numberGroup As NumberGroup

        NumberSet.Groups.Clear()
        For index = 0 To NumberOfExercises - 1

            numberGroup = New NumberGroup

            'minuend
            number = New Number
            numberGroup.Numbers.Add(number)

            'subtrahend
            number = New Number
            numberGroup.Numbers.Add(number)

            NumberSet.Groups.Add(numberGroup)
        Next

        GenerateNumberPairs()
    End Sub

    ''' <summary>
    ''' Generates the numbers in each number group for the advanced subtraction activity.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateNumberPairs()
        ' Copies the ranges into local variables so the adjustments below never change the user's
        ' Minuend and Subtrahend settings. Each group gets up to 1001 attempts to find a pair that
        ' NumberSet.CheckForDuplicates does not flag. When negative differences are disallowed,
        ' each attempt itself makes up to 101 draws looking for a non-negative difference.
        Dim valueLow As Long = Minuend.RangeLow
        Dim subtrahendLow As Long = Subtrahend.RangeLow
        Dim valueHigh As Long = Minuend.RangeHigh
        Dim subtrahendHigh As Long = Subtrahend.RangeHigh
        Dim distribution As DistributionEnumeration = Minuend.Distribution
        Dim subtrahendDistribution As DistributionEnumeration = Subtrahend.Distribution
        Dim counter As Integer
        Dim groupCounter As Integer
        Dim number As Number
        Dim subtrahendNumber As Number
        Dim numberCheck As Long
        Dim subtrahendCounter As Integer
        Dim valueRanges As TCollection(Of DigitRange)
        Dim subtrahendRanges As TCollection(Of DigitRange)
        Dim numberGroup As NumberGroup

        ' Counts groups that were still duplicates after the final attempt. It is reset on every
        ' run and checked at the end.
        DuplicateCount = 0

        ' Each low bound is passed, together with its high bound, through NumberSet.CheckMinValue
        ' before any range is built.
        valueLow = NumberSet.CheckMinValue(valueLow, valueHigh)
        subtrahendLow = NumberSet.CheckMinValue(subtrahendLow, subtrahendHigh)

        ' Lifts the minuend's low bound to the subtrahend's low bound, and its high bound too if
        ' that bound is now below the low. Example: minuend 10–20 with subtrahend 50–99 becomes
        ' minuend 50–50. Every minuend is then 50, and only a subtrahend of exactly 50 gives a
        ' non-negative difference.
        If Not AllowNegativeDifferences Then
            'get range limits without 'call by ref' altering the class values
            If valueLow < subtrahendLow Then
                valueLow = subtrahendLow
                'change initial high range to avoid negative solutions when class values are not used
                If valueHigh < valueLow Then
                    valueHigh = valueLow
                End If
            End If
        End If

        ' The digit ranges are built once per run and reused by every GetRandomLong call below.
        valueRanges = Utilities.SetRanges(valueLow, valueHigh)
        subtrahendRanges = Utilities.SetRanges(subtrahendLow, subtrahendHigh)

        ' groupCounter is the position of the current group, which CheckForDuplicates receives. It
        ' advances after each group, whether or not a unique pair was found.
        For Each numberGroup In NumberSet.Groups
            With numberGroup
                number = .Numbers(0)
                subtrahendNumber = .Numbers(1)

                ' Attempts 0 through 1000 make 1001 tries. The loop exits at the first pair that
                ' is not a duplicate. If the last try is still a duplicate, that pair is kept and
                ' counted in DuplicateCount.
                For counter = 0 To 1000
                    'prevent negative differences
                    If Not AllowNegativeDifferences Then
                        ' The check uses the minuend as SetRounding will later show it, but the
                        ' subtrahend as drawn. Example: with Round on, a drawn 538 is checked as
                        ' 500, so a subtrahend of 520 is rejected even though 538 − 520 is
                        ' positive.
                        For subtrahendCounter = 0 To 100
                            number.GeneratedValue = Utilities.GetRandomLong(valueLow, valueHigh, distribution, valueRanges)

                            If Minuend.Round Then
                                numberCheck = Utilities.RoundToHighestValue(number.GeneratedValue)
                            Else
                                numberCheck = number.GeneratedValue
                            End If

                            subtrahendNumber.GeneratedValue = Utilities.GetRandomLong(subtrahendLow, subtrahendHigh, subtrahendDistribution, subtrahendRanges)

                            If numberCheck - subtrahendNumber.GeneratedValue >= 0 Then
                                Exit For
                            End If
                            ' On the last miss the subtrahend copies the minuend as it will look
                            ' after rounding instead of being drawn from its own range.
                            If subtrahendCounter = 100 Then
                                'just set the subtrahend equal to the minuend
                                subtrahendNumber.GeneratedValue = numberCheck
                            End If
                        Next
                    Else
                        ' With negative differences allowed, both numbers are drawn independently
                        ' from their own ranges with no comparison.
                        number.GeneratedValue = Utilities.GetRandomLong(valueLow, valueHigh, distribution, valueRanges)
                        subtrahendNumber.GeneratedValue = Utilities.GetRandomLong(subtrahendLow, subtrahendHigh, subtrahendDistribution, subtrahendRanges)
                    End If

                    ' A True result means this pair repeats an earlier group, so another attempt
                    ' is made.
                    If NumberSet.CheckForDuplicates(groupCounter, numberGroup) Then

                        If counter = 1000 Then
                            DuplicateCount = DuplicateCount + 1
                        End If
                    Else
                        Exit For
                    End If
                Next
            End With
            groupCounter = groupCounter + 1
        Next

        ' ShowDuplicates is only ever set to True here; this method never clears it.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Creates the Exercise objects.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateExercises()
        ' Rebuilds Items from scratch, one exercise per group in group order. Each exercise
        ' computes its solution, and its ExerciseIndex equals the group's position, which EditItem
        ' later uses to address the answer bank entry.
        Dim index As Integer
        Dim exercise As AdvancedSubtractionExercise

        Items.Clear()
        'and create exercises for each number group
        For index = 0 To NumberSet.Groups.Count - 1
            exercise = New AdvancedSubtractionExercise(NumberSet.Groups(index))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Sets the number of decimal places for all numbers.
    ''' </summary>
    ''' <remarks>
    ''' Do not allow generated decimal values for the subtrahend that result in a negative difference 
    ''' when the minuend is not permitted to be a negative number and AllowNegativeDifferences = False.
    ''' </remarks>
    Public Overrides Sub SetDecimalPlaces()
        ' Picks decimal places from the array parsed from Decimals, taking the index for each pick
        ' from Utilities.GetDecimalCounter. It reads ModifiedValue, so it depends on SetRounding
        ' having already filled those values. Currency overrides everything with two places.
        ' Vertical layout gives both numbers of a group one shared pick. Horizontal layout picks
        ' separately for each number and, when negative differences are disallowed, repicks the
        ' subtrahend's places.
        Dim numberGroup As NumberGroup
        Dim number As Number
        Dim groupCounter As Integer
        Dim counter As Integer
        Dim decimalPlaces As Integer()
        Dim addend As Decimal
        Dim minuendValue As Decimal
        Dim subtrahendValue As Decimal

        decimalPlaces = Utilities.GetDecimalPlaces(Decimals, 100)

        ' Every number gets exactly two places, whatever Decimals holds and whatever the
        ' orientation.
        If Currency Then
            For Each numberGroup In NumberSet.Groups
                For Each number In numberGroup.Numbers
                    number.DecimalPlaces = 2
                Next
            Next
        Else
            If Orientation = OrientationEnumeration.Vertical Then
                'for these subtraction activities, the numbers must have the same number of decimal places
                'when formatted vertically
                For Each numberGroup In NumberSet.Groups
                    numberGroup.VerticalOrientation = True
                    ' One pick is shared by both numbers of the group. The variable named
                    ' groupCounter holds a decimal-place count here, not a group index.
                    groupCounter = decimalPlaces(Utilities.GetDecimalCounter)
                    For Each number In numberGroup.Numbers
                        number.DecimalPlaces = groupCounter
                    Next
                Next
            Else
                For Each numberGroup In NumberSet.Groups
                    numberGroup.VerticalOrientation = False
                    'minuend
                    numberGroup.Numbers(0).DecimalPlaces = decimalPlaces(Utilities.GetDecimalCounter)
                    'subtrahend

                    If Not AllowNegativeDifferences Then
                        ' Scales the integer value by 0.1 raised to its decimal places to get the
                        ' value as displayed. Example: a ModifiedValue of 538 with 2 places
                        ' compares as 5.38.
                        addend = Math.Pow(0.1, numberGroup.Numbers(0).DecimalPlaces)
                        minuendValue = numberGroup.Numbers(0).ModifiedValue * addend
                        counter = 0
                        ' Repicks the subtrahend's places while its scaled value exceeds the
                        ' minuend's. Example: with a minuend of 5.38, a subtrahend of 75 at 1
                        ' place gives 7.5 and is repicked, while 3 places gives 0.075 and is
                        ' accepted.
                        Do
                            numberGroup.Numbers(1).DecimalPlaces = decimalPlaces(Utilities.GetDecimalCounter)
                            'if the subtrahend is greater than the minuend...
                            addend = Math.Pow(0.1, numberGroup.Numbers(1).DecimalPlaces)
                            subtrahendValue = numberGroup.Numbers(1).ModifiedValue * addend
                            counter = counter + 1
                            ' After the 50th pick the loop stops regardless, so the subtrahend may
                            ' still be larger than the minuend.
                            If counter = 50 Then
                                Exit Do
                            End If
                        Loop While subtrahendValue > minuendValue
                    Else
                        'if the differences can be negative numbers, then no need to bother
                        'with any of the above settings. just generate the subtrahend
                        'value using the next decimal place number
                        numberGroup.Numbers(1).DecimalPlaces = decimalPlaces(Utilities.GetDecimalCounter)
                    End If
                Next
            End If
        End If
    End Sub

    Public Overrides Sub SetRounding()
        ' Always recomputes each ModifiedValue from the untouched GeneratedValue, so toggling
        ' Round and rerunning this method reapplies or removes rounding cleanly. Rounded records
        ' which path was taken. The minuend and subtrahend follow their own Round settings
        ' independently.
        Dim numberGroup As NumberGroup

        For Each numberGroup In NumberSet.Groups
            With numberGroup
                If Minuend.Round Then
                    .Numbers(0).ModifiedValue = Utilities.RoundToHighestValue(.Numbers(0).GeneratedValue)
                    .Numbers(0).Rounded = True
                Else
                    .Numbers(0).ModifiedValue = .Numbers(0).GeneratedValue
                    .Numbers(0).Rounded = False
                End If

                If Subtrahend.Round Then
                    .Numbers(1).ModifiedValue = Utilities.RoundToHighestValue(.Numbers(1).GeneratedValue)
                    .Numbers(1).Rounded = True
                Else
                    .Numbers(1).ModifiedValue = .Numbers(1).GeneratedValue
                    .Numbers(1).Rounded = False
                End If
            End With
        Next
    End Sub

    Public Overrides Sub SetFormatting()
        ' Both numbers always get DecimalPadding. With Currency off, neither number is formatted
        ' as currency. With Currency on, the minuend is always currency. The subtrahend is
        ' currency only in horizontal layout, so in vertical layout it is formatted without
        ' currency.
        Dim numberGroup As NumberGroup

        For Each numberGroup In NumberSet.Groups

            If Not Currency Then
                'minuend
                numberGroup.Numbers(0).DecimalPadding = True
                numberGroup.Numbers(0).Currency = False
                numberGroup.Numbers(0).SetDecimalFormatting()

                'subtrahend
                numberGroup.Numbers(1).DecimalPadding = True
                numberGroup.Numbers(1).Currency = False
                numberGroup.Numbers(1).SetDecimalFormatting()
            Else
                'minuend
                numberGroup.Numbers(0).DecimalPadding = True
                numberGroup.Numbers(0).Currency = True
                numberGroup.Numbers(0).SetDecimalFormatting()

                ' In vertical layout the subtrahend is formatted without currency even though
                ' Currency is on.
                If Orientation = OrientationEnumeration.Vertical Then
                    'subtrahend
                    numberGroup.Numbers(1).DecimalPadding = True
                    numberGroup.Numbers(1).Currency = False
                    numberGroup.Numbers(1).SetDecimalFormatting()
                Else
                    'subtrahend
                    numberGroup.Numbers(1).DecimalPadding = True
                    numberGroup.Numbers(1).Currency = True
                    numberGroup.Numbers(1).SetDecimalFormatting()
                End If
            End If
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        ' Writes one element in the activity namespace. Its contents are, in order, the General,
        ' Minuend and Subtrahend property blocks, the base class content, and an Exercises element
        ' holding each item's own XML. ReadElement expects the same labels and finds the Exercises
        ' element by name. A Nothing writer throws ArgumentNullException.
        Dim exercise As AdvancedSubtractionExercise

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'class properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Minuend UC properties
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        'Subtrahend UC properties
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

        writer = MyBase.WriteElement(writer)

        'write exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        For Each exercise In Items
            writer = exercise.WriteXml(writer)
        Next

        ' The first WriteEndElement closes Exercises and the second closes the activity element;
        ' swapping or dropping either would break nesting.
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        ' Writes the same three property blocks and the base options, but no exercises.
        ' ReadOptions reads this layout back.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'write class properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Minuend UC properties
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        'Subtrahend UC properties
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function
    ''' <summary>
    ''' Reads Advanced Subtraction activity data.
    ''' </summary>
    ''' <param name="iterator">The XPathDocument iterator.</param>
    ''' <remarks>XmlUtilities.ReadProperties is required to prevent reformatting activity when 
    ''' properties are set.</remarks>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' Does nothing when iterator is Nothing. Otherwise it reads the three property blocks and
        ' the base data, then finds the first Exercises descendant. Each child element of
        ' Exercises becomes one NumberGroup, and each child of that becomes a Number. The groups
        ' are appended to NumberSet.Groups; nothing is cleared here.
        Dim numberIterator As XPathNodeIterator
        Dim exerciseIterator As XPathNodeIterator
        Dim numbers As NumberGroup
        Dim number As Number

        If iterator IsNot Nothing Then
            'read class properties
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            'read Minuend UC properties
            XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
            'read Subtrahend UC properties
            XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

            MyBase.ReadElement(iterator)

            ' The third argument to SelectDescendants includes the current node itself in the
            ' search.
            numberIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            'move to the Exercises element
            numberIterator.MoveNext()

            exerciseIterator = numberIterator.Current.SelectChildren(XPathNodeType.Element)

            ' When Exercises has no child elements, no groups are added.
            If exerciseIterator.Count > 0 Then
                While exerciseIterator.MoveNext
                    numbers = New NumberGroup

                    Dim subiterator As XPathNodeIterator

                    subiterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)

                    While subiterator.MoveNext
                        number = New Number
                        ' Relies on attribute order: the first attribute holds GeneratedValue and
                        ' the second DecimalPlaces. Both are parsed with the invariant culture,
                        ' and text that is not a valid integer throws.
                        subiterator.Current.MoveToFirstAttribute()
                        number.GeneratedValue = Long.Parse(subiterator.Current.Value, CultureInfo.InvariantCulture)
                        subiterator.Current.MoveToNextAttribute()
                        number.DecimalPlaces = Integer.Parse(subiterator.Current.Value, CultureInfo.InvariantCulture)
                        numbers.Numbers.Add(number)
                        ' Moves the navigator from the attribute back to the element, so the next
                        ' MoveNext continues among the sibling number elements.
                        subiterator.Current.MoveToParent()
                    End While

                    NumberSet.Groups.Add(numbers)
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        ' Mirrors WriteOptions: the same three labelled blocks, then the base options. When
        ' iterator is Nothing, nothing is read.
        If iterator IsNot Nothing Then
            'read class properties
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            'read Minuend UC properties
            XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
            'read Subtrahend UC properties
            XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

            MyBase.ReadOptions(iterator)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Modify selected Exercise Item.
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Returns True only when the item is an exercise of this activity's type and its Edit call
        ' reports a change. In that case the answer bank entry at the exercise's ExerciseIndex is
        ' replaced with the new formatted solution. Any other input, including Nothing, returns
        ' False without side effects.
        Dim exercise As AdvancedSubtractionExercise

        If item IsNot Nothing Then

            If item.ItemType = ItemTypeEnumeration.Exercise Then
                exercise = TryCast(item, AdvancedSubtractionExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit Then
                        'reset answer bank entry
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)

                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
#Region "Implements ICloneable"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing NumberSet, Minuend and Subtrahend with the
        ' original. Each is therefore replaced by its own clone before the base Clone finishes
        ' copying the base-class members.
        Dim operations As AdvancedSubtraction = DirectCast(MyBase.MemberwiseClone, AdvancedSubtraction)

        operations.NumberSet = DirectCast(NumberSet.Clone, NumberSet)

        'Deep copy of UCs
        operations.Minuend = DirectCast(Minuend.Clone, MinuendProperties)
        operations.Subtrahend = DirectCast(Subtrahend.Clone, SubtrahendProperties)

        operations = DirectCast(MyBase.Clone(operations), AdvancedSubtraction)

        Return operations
    End Function

#End Region
End Class

''' <summary>
''' Range, distribution and rounding settings for the minuend, shown as a property grid subcategory.
''' Clone uses MemberwiseClone, and every field is a Long, an enumeration or a Boolean, so the
''' shallow copy shares no state with the original.
''' </summary>
Public Class MinuendProperties : Implements ICloneable

#Region "ICloneable"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return DirectCast(MyBase.MemberwiseClone, MinuendProperties)
    End Function

#End Region

#Region "MinuendProperties"
    ''' <summary>
    ''' The defaults of 10 (low) and 99 (high) give two-digit numbers. The grid validator limits
    ''' each bound to plus or minus 9999999999999999, but nothing here requires low to be at most
    ''' high.
    ''' </summary>
    Private _rangeHigh As Long = 99
    ''' <summary>
    ''' The high end of the allowable number range.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Long.Maxvalue = 9223372036854775807</remarks>
    <Browsable(True), _
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 10
    ''' <summary>
    ''' The low end of the allowable number range.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks></remarks>
    <Browsable(True), _
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to Utilities.GetRandomLong for every minuend draw in GenerateNumberPairs.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' The distribution of generated numbers over the selected range.
    ''' </summary>
    ''' <value>Normal or Balanced.</value>
    ''' <remarks></remarks>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Read both by GenerateNumberPairs, to check differences against the rounded minuend, and by
    ''' SetRounding.
    ''' </summary>
    Private _round As Boolean
    ''' <summary>
    ''' Determines whether non-multiple-of-ten numbers are rounded down to their highest value. (538 becomes 500).
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Numbers less than 10 are unaffected.</remarks>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Generates the Advanced Subtraction Exercise Properties for the SmartPropertyGrid.
    ''' </summary>
    ''' <param name="propGrid">The SmartPropertyGrid.</param>
    ''' <param name="categoryEnum">The property categories enumerator.</param>
    ''' <param name="subcategoryName">The name of the subcategory.</param>
    ''' <remarks></remarks>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
        ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)

        ' Adds a subcategory captioned subcategoryName and fills it with the four settings. The
        ' range comment shows the validator limits formatted with the current culture's group
        ' separators. The Distribution row's height is set to its number of displayed values so
        ' each radio button gets a line. Round is tagged ExerciseSetUpdate, while the ranges and
        ' Distribution are tagged ExerciseSetGenerate.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim catEnum1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim rangeText As String

        catEnum1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        rangeText = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        propEnum1 = propGrid.AppendProperty(catEnum1, 1, "Range High", Me, "RangeHigh", "")
        propEnum1.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum1 = propGrid.AppendProperty(catEnum1, 1, "Range Low", Me, "RangeLow", "")
        propEnum1.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum1 = propGrid.AppendProperty(catEnum1, 3, "Distribution", Me, "Distribution", "")
        propEnum1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum1.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        propEnum1.Property.HeightMultiplier = propEnum1.Property.Value.GetDisplayedValues().Length
        propEnum1.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum1 = propGrid.AppendProperty(catEnum1, 2, "Round", Me, "Round", "")
        propEnum1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum1.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum1.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region
End Class

''' <summary>
''' Settings for the subtrahend with the same shape as MinuendProperties. Its Round is applied only
''' in SetRounding, not in the non-negative check in GenerateNumberPairs. Clone is a full copy
''' because every field is a value type.
''' </summary>
Public Class SubtrahendProperties : Implements ICloneable

#Region "ICloneable"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return DirectCast(MyBase.MemberwiseClone, SubtrahendProperties)
    End Function

#End Region

#Region "SubtrahendProperties"
    ''' <summary>
    ''' The same 10–99 defaults and validator limits as the minuend. When negative differences are
    ''' disallowed, the low bound here can also become the minuend's low bound.
    ''' </summary>
    Private _rangeHigh As Long = 99
    ''' <summary>
    '''  The high end of the allowable number range.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks></remarks>
    <Browsable(True), _
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 10
    ''' <summary>
    '''  The low end of the allowable number range.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks></remarks>
    <Browsable(True), _
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to Utilities.GetRandomLong for every subtrahend draw.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    '''  The distribution of generated numbers over the selected range.
    ''' </summary>
    ''' <value>Normal or Balanced.</value>
    ''' <remarks></remarks>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by SetRounding in this activity.
    ''' </summary>
    Private _round As Boolean
    ''' <summary>
    ''' Determines whether non-multiple-of-ten numbers are rounded down to their highest value. (538 becomes 500).
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Numbers less than 10 are unaffected.</remarks>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Generates the Advanced Subtraction Exercise Properties for the SmartPropertyGrid.
    ''' </summary>
    ''' <param name="propGrid">The SmartPropertyGrid.</param>
    ''' <param name="categoryEnum">The property categories enumerator.</param>
    ''' <param name="subcategoryName">The name of the subcategory.</param>
    ''' <remarks></remarks>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
        ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)

        ' Builds the same subcategory layout as MinuendProperties.GetProperties, bound to this
        ' object's properties, with the same tags and range text.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim catEnum1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim rangeText As String

        catEnum1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        rangeText = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        propEnum1 = propGrid.AppendProperty(catEnum1, 1, "Range High", Me, "RangeHigh", "")
        propEnum1.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum1 = propGrid.AppendProperty(catEnum1, 1, "Range Low", Me, "RangeLow", "")
        propEnum1.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum1 = propGrid.AppendProperty(catEnum1, 3, "Distribution", Me, "Distribution", "")
        propEnum1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum1.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        propEnum1.Property.HeightMultiplier = propEnum1.Property.Value.GetDisplayedValues().Length
        propEnum1.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum1 = propGrid.AppendProperty(catEnum1, 2, "Round", Me, "Round", "")
        propEnum1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum1.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum1.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

    End Sub
#End Region
End Class
