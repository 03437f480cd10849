' Holds the settings for a worksheet activity that mixes addition, subtraction, multiplication and
' division exercises, and turns them into numbers and exercises. GenerateNewData spreads the
' exercise count over the selected operations, draws operand pairs for each operation, and merges
' them into NumberSet.Groups in shuffled order. SetRounding, SetDecimalPlaces and SetFormatting
' then refine each group's numbers, and SetDecimalPlaces calls SetRounding itself because it needs
' the ModifiedValue it sets. CreateExercises wraps each group in an exercise that matches its
' operation. The XML read and write pairs handle the settings blocks in one fixed order, so the
' two sides must stay in step.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class MixedAdvancedOps
    Inherits AdvancedOperations

#Region "Class Fields"

    ''' <summary>
    ''' When True, money formatting is used. It disables the two Decimals grid entries, forces two
    ''' decimal places on the first operand, changes which second operands are formatted as
    ''' currency, and fixes division rounding at RoundTo3.
    ''' </summary>
    Private _currency As Boolean
    ''' <summary>
    ''' Each member is a distinct power of two, so several operations can be combined in one value.
    ''' For example, Addition Or Division gives 9, and GetSelectedOperationsArray recovers each part
    ''' by masking.
    ''' </summary>
    <Flags()> Public Enum MixedAdvancedOpsEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum
    ''' <summary>
    ''' Addition is the default, which matches the fallback in GetSelectedOperationsArray when no
    ''' bit is set.
    ''' </summary>
    Private _operation As MixedAdvancedOpsEnumerations = MixedAdvancedOpsEnumerations.Addition
    ''' <summary>
    ''' The operand settings objects are created with the instance, so GetProperties, the generators
    ''' and the XML routines can use them without null checks unless a setter later assigns Nothing.
    ''' </summary>
    Private _addend1 As New Addend1Properties()
    Private _addend2 As New Addend2Properties()
    ''' <summary>
    ''' This is a String field initialised from the integer 0, so it starts as the text "0".
    ''' SetDecimalPlaces passes it to GetDecimalPlaces to get the candidate decimal counts.
    ''' </summary>
    Private _decimalsAddition As String = 0
    Private _minuend As New MinuendProperties()
    Private _subtrahend As New SubtrahendProperties()
    ''' <summary>
    ''' Subtraction counterpart of _decimalsAddition. SetDecimalPlaces reads it for every
    ''' subtraction group, in both orientations.
    ''' </summary>
    Private _decimalsSubtraction As String = 0
    ''' <summary>
    ''' When False, the subtraction generator raises the minuend range and redraws pairs, and
    ''' horizontal SetDecimalPlaces redraws the subtrahend's decimals, to avoid negative
    ''' differences.
    ''' </summary>
    Private _allowNegativeDifferences As Boolean
    Private _multiplicand As New MultiplicandProperties()
    Private _multiplier As New MultiplierProperties()
    Private _dividend As New DividendProperties()
    Private _divisor As New DivisorProperties()
    ''' <summary>
    ''' Division exercises get this rounding only when Currency is False. Otherwise CreateExercises
    ''' uses RoundTo3.
    ''' </summary>
    Private _roundAnswers As DecimalRoundingEnumeration = DecimalRoundingEnumeration.RoundTo3

#End Region

#Region "Class Properties"

    ''' <summary>
    ''' Shown as a checkbox. GetProperties reads it while building the grid to decide whether the
    ''' Decimals entries are enabled and what to pass to the Multiplicand and Dividend grid
    ''' builders.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property
    ''' <summary>
    ''' Holds a bitwise combination of the flags enum, edited through checkboxes in the grid. A
    ''' value of zero is treated as Addition only.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")> _
    Public Property Operation() As MixedAdvancedOpsEnumerations
        Get
            Return _operation
        End Get
        Set(ByVal value As MixedAdvancedOpsEnumerations)
            _operation = value
        End Set
    End Property
    Public Property Addend1() As Addend1Properties
        Get
            Return _addend1
        End Get
        Set(ByVal value As Addend1Properties)
            _addend1 = value
        End Set
    End Property
    Public Property Addend2() As Addend2Properties
        Get
            Return _addend2
        End Get
        Set(ByVal value As Addend2Properties)
            _addend2 = value
        End Set
    End Property
    ''' <summary>
    ''' Edited as text through a decimals editor. It is passed to GetDecimalPlaces for addition
    ''' groups, in both orientations.
    ''' </summary>
    <Browsable(True), _
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DecimalsAddition() As String
        Get
            Return _decimalsAddition
        End Get
        Set(ByVal value As String)
            _decimalsAddition = value
        End Set
    End Property
    Public Property Minuend() As MinuendProperties
        Get
            Return _minuend
        End Get
        Set(ByVal value As MinuendProperties)
            _minuend = value
        End Set
    End Property
    Public Property Subtrahend() As SubtrahendProperties
        Get
            Return _subtrahend
        End Get
        Set(ByVal value As SubtrahendProperties)
            _subtrahend = value
        End Set
    End Property
    ''' <summary>
    ''' Despite its grid label, this setting only drives subtraction groups. In SetDecimalPlaces it
    ''' is loaded into the local array named decimals2Addition.
    ''' </summary>
    <Browsable(True), _
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
     Public Property DecimalsSubtraction() As String
        Get
            Return _decimalsSubtraction
        End Get
        Set(ByVal value As String)
            _decimalsSubtraction = value
        End Set
    End Property
    ''' <summary>
    ''' Read both when pairs are generated and when subtrahend decimal places are chosen in
    ''' horizontal layout, so changing it affects both steps.
    ''' </summary>
    <Browsable(True), _
   PropertyValueDisplayedAs("", "")> _
    Public Property AllowNegativeDifferences() As Boolean
        Get
            Return _allowNegativeDifferences
        End Get
        Set(ByVal value As Boolean)
            _allowNegativeDifferences = value
        End Set
    End Property
    Public Property Multiplicand() As MultiplicandProperties
        Get
            Return _multiplicand
        End Get
        Set(ByVal value As MultiplicandProperties)
            _multiplicand = value
        End Set
    End Property
    Public Property Multiplier() As MultiplierProperties
        Get
            Return _multiplier
        End Get
        Set(ByVal value As MultiplierProperties)
            _multiplier = value
        End Set
    End Property
    Public Property Dividend() As DividendProperties
        Get
            Return _dividend
        End Get
        Set(ByVal value As DividendProperties)
            _dividend = value
        End Set
    End Property
    Public Property Divisor() As DivisorProperties
        Get
            Return _divisor
        End Get
        Set(ByVal value As DivisorProperties)
            _divisor = value
        End Set
    End Property
    ''' <summary>
    ''' The grid lists six choices, from one to six decimals. CreateExercises only hands this to
    ''' division exercises.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAs("1 Decimal", "2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals")> _
     Public Property RoundAnswers() As DecimalRoundingEnumeration
        Get
            Return _roundAnswers
        End Get
        Set(ByVal value As DecimalRoundingEnumeration)
            _roundAnswers = value
        End Set
    End Property

#End Region

#Region "Class Methods"

    ''' <summary>
    ''' Adds custom properties to the property grid that are shared by classes within the Mixed Advanced Operations family.
    ''' </summary>
    ''' <param name="propGrid">The property grid to add the properties to.</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        ' The grid is needed for every append call below, so a missing grid is rejected before
        ' anything is added.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' myEnum2 is the parent returned by GetInitialProperties. myEnum3 is reused for each
        ' top-level entry or subcategory, and myProp for entries inside a subcategory.
        Dim myEnum2, myEnum3 As PropertyEnumerator
        Dim myProp As PropertyEnumerator

        'Add initial properties and save a reference.
        myEnum2 = GetInitialProperties(propGrid)

        'Add Operation property.
        myEnum3 = propGrid.AppendProperty(myEnum2, 2, "Operations", Me, "Operation", String.Empty)
        ' The checkbox feel with a checkbox look lets the flags value be edited as one checkbox
        ' per operation.
        myEnum3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myEnum3.Property.Value.Look = New PropertyCheckboxLook
        ' The row height is set to the number of displayed values, so all four operation
        ' checkboxes are visible at once.
        myEnum3.Property.HeightMultiplier = myEnum3.Property.Value.GetDisplayedValues.Length
        myEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myEnum3.Property.Comment = "Select the operations to include in the exercise set. NOTE: If no operations are selected, the activity will default to the addition operation."

        'Add Orientation property.
        myEnum3 = propGrid.AppendProperty(myEnum2, 3, "Exercise Orientation", Me, "Orientation", String.Empty)
        ' Binds the inherited Orientation property by name. The radio button look and the height
        ' multiplier show one row per orientation choice.
        myEnum3.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        myEnum3.Property.Value.Look = New PropertyRadioButtonLook
        myEnum3.Property.HeightMultiplier = myEnum3.Property.Value.GetDisplayedValues.Length
        myEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        myEnum3.Property.Comment = "Sets the exercise orientation."

        'Add Currency property.
        myEnum3 = propGrid.AppendProperty(myEnum2, 6, "Currency", Me, "Currency", String.Empty)
        ' Currency is bound on this instance. Its value at build time decides whether the two
        ' Decimals entries below are disabled.
        myEnum3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myEnum3.Property.Value.Look = New PropertyCheckboxLook
        myEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myEnum3.Property.Comment = "Determines whether exercises are formatted as currency."

        'Add Addition property subcategory.
        myEnum3 = propGrid.AppendSubCategory(myEnum2, 1, "Addition")

        'Add Addend 1 properties.
        Addend1.GetProperties(propGrid, myEnum3, "Addend 1")

        'Add Addend 2 properties.
        Addend2.GetProperties(propGrid, myEnum3, "Addend 2")

        'Append Decimals property to the Addition subcategory.
        myProp = propGrid.AppendProperty(myEnum3, 8001, "Decimals", Me, "DecimalsAddition", String.Empty)
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        myProp.Property.Comment = "Sets the number of decimal places in the addends."

        'Decimals can't be set if Currency is checked.
        If Currency = True Then
            ' The enabled state is fixed when the grid is built, so a change to Currency only
            ' affects this entry after GetProperties runs again.
            propGrid.EnableProperty(myProp, False)
        End If

        'Add Subtraction property subcategory.
        myEnum3 = propGrid.AppendSubCategory(myEnum2, 1, "Subtraction")

        'Add Minuend properties.
        Minuend.GetProperties(propGrid, myEnum3, "Minuend")

        'Add Subtrahend properties.
        Subtrahend.GetProperties(propGrid, myEnum3, "Subtrahend")

        'Append Decimals property to the Subtraction subcategory.
        myProp = propGrid.AppendProperty(myEnum3, 8002, "Decimals", Me, "DecimalsSubtraction", String.Empty)
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        myProp.Property.Comment = "Sets the number of decimal places in the minuend and subtrahend."

        'Decimals can't be set if Currency is checked.
        If Currency = True Then
            ' Same build-time rule as for the addition Decimals entry.
            propGrid.EnableProperty(myProp, False)
        End If

        'Append Allow Negative Differences property to the Subtraction subcategory.
        myProp = propGrid.AppendProperty(myEnum3, 2, "Allow Negative Differences", Me, "AllowNegativeDifferences", String.Empty)
        ' This option has its own checkbox look because it is a plain Boolean inside the
        ' Subtraction subcategory.
        myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myProp.Property.Value.Look = New PropertyCheckboxLook
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myProp.Property.Comment = "Determines whether negative differences are allowed. If unchecked and the selected number ranges do not support non-negative solutions, the range for the minuend will be adjusted to prevent negative differences."

        'Add Multiplication property subcategory.
        myEnum3 = propGrid.AppendSubCategory(myEnum2, 1, "Multiplication")

        'Add Multiplicand properties.
        Multiplicand.GetProperties(propGrid, myEnum3, "Multiplicand", Currency)

        'Add Multiplier properties.
        Multiplier.GetProperties(propGrid, myEnum3, "Multiplier")

        'Add Division property subcategory.
        myEnum3 = propGrid.AppendSubCategory(myEnum2, 1, "Division")

        'Add Dividend properties.
        Dividend.GetProperties(propGrid, myEnum3, "Dividend", Currency)

        'Add Divisor properties.
        Divisor.GetProperties(propGrid, myEnum3, "Divisor")

        'Append Round Answers property to the Division subcategory.
        myProp = propGrid.AppendProperty(myEnum3, 1, "Round Answers", Me, "RoundAnswers", String.Empty)
        ' The list feel shows the six rounding choices as a dropdown, not as radio buttons.
        myProp.Property.Feel = propGrid.GetRegisteredFeel("list")
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        myProp.Property.Comment = "Determines how many decimal places the quotients are rounded to."

        'Add final properties.
        GetFinalProperties(propGrid)

    End Sub
    ''' <summary>
    ''' ElementName is assigned first because GetSetReferenceIsActive looks up the active state by
    ''' that key. It is also the XML element name used by WriteElement.
    ''' </summary>
    Public Sub New()
        ElementName = "MixedAdvancedOps"
        Name = "Mixed Advanced Operations"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = "Complete the operations."
        Title.Text = Name
        ' Marks the activity as one with an answer bank, which EditItem updates when an exercise
        ' is edited.
        HasAnswerBank = True
    End Sub
    ''' <summary>
    ''' Generates new data for the number group.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub GenerateNewData()

        ' The four counts, four indexes and four lists work as parallel slots, one per operation.
        ' The counts size each generator call, and the indexes then walk each generated list while
        ' the shuffled order is rebuilt.
        Dim countAddition As Integer
        Dim countSubtraction As Integer
        Dim countMultiplication As Integer
        Dim countDivision As Integer
        Dim indexAddition As Integer
        Dim indexSubtraction As Integer
        Dim indexMultiplication As Integer
        Dim indexDivision As Integer
        Dim addition As New TCollection(Of MyMath.NumberGroup)
        Dim subtraction As New TCollection(Of MyMath.NumberGroup)
        Dim multiplication As New TCollection(Of MyMath.NumberGroup)
        Dim division As New TCollection(Of MyMath.NumberGroup)
        Dim counter As Integer

        ' The list always holds at least one operation name, because GetSelectedOperationsArray
        ' adds addition when nothing is selected.
        Dim selectedOperations As ArrayList = GetSelectedOperationsArray()
        If selectedOperations.Count = 0 Then Return

        Dim exercise As String = String.Empty
        Dim newOperationsList As New ArrayList
        ' Operations are assigned round-robin. For example, with addition and division selected
        ' and NumberOfExercises = 5, the list becomes addition, division, addition, division,
        ' addition, giving three addition and two division slots.
        For x As Integer = 0 To NumberOfExercises - 1
            exercise = CType(selectedOperations(counter), String)
            newOperationsList.Add(exercise)
            ' counter wraps to 0 after the last selected operation, so the cycle repeats for any
            ' exercise count.
            If selectedOperations.Count - 1 > counter Then
                counter = counter + 1
            Else
                counter = 0
            End If
        Next

        Dim scrambledList As New ArrayList
        ' The round-robin list is reordered through the indexes that GetScrambledIntegers returns
        ' for its length, so operations of the same kind are not kept in a fixed pattern.
        Dim scrambledNumbers As TCollection(Of Integer) = GetScrambledIntegers(newOperationsList.Count)

        For x As Integer = 0 To newOperationsList.Count - 1
            exercise = CType(newOperationsList(scrambledNumbers(x)), String)
            scrambledList.Add(exercise)
        Next

        ' Counts come from the scrambled list, so each generator produces exactly as many groups
        ' as there are slots in the final order that will consume them.
        For x As Integer = 0 To scrambledList.Count - 1
            Select Case CType(scrambledList(x), String)
                Case "addition"
                    countAddition = countAddition + 1
                Case "subtraction"
                    countSubtraction = countSubtraction + 1
                Case "multiplication"
                    countMultiplication = countMultiplication + 1
                Case "division"
                    countDivision = countDivision + 1
            End Select
        Next

        ' Each generator checks duplicates only within its own operation. Duplicates across
        ' operations cannot match, because the later full-set check also compares Operation.
        addition = GenerateNumberPairsAddition(countAddition)
        subtraction = GenerateNumberPairsSubtraction(countSubtraction)
        multiplication = GenerateNumberPairsMultiplication(countMultiplication)
        division = GenerateNumberPairsDivision(countDivision)

        ' Previous groups are discarded. The merge below fills NumberSet.Groups in the scrambled
        ' order, so group positions match the exercise positions that CreateExercises later uses.
        NumberSet.Groups.Clear()

        ' Each operation name pulls the next unused group from its list, so every generated group
        ' is used exactly once.
        For x As Integer = 0 To scrambledList.Count - 1
            Select Case CType(scrambledList(x), String)
                Case "addition"
                    NumberSet.Groups.Add(addition(indexAddition))
                    indexAddition = indexAddition + 1
                Case "subtraction"
                    NumberSet.Groups.Add(subtraction(indexSubtraction))
                    indexSubtraction = indexSubtraction + 1
                Case "multiplication"
                    NumberSet.Groups.Add(multiplication(indexMultiplication))
                    indexMultiplication = indexMultiplication + 1
                Case "division"
                    NumberSet.Groups.Add(division(indexDivision))
                    indexDivision = indexDivision + 1
            End Select
        Next

        'Set duplicate count and show duplicates if appropriate. 
        DuplicateCount = 0
        ' Each group is compared only with the groups after it. With three identical groups at
        ' positions 0, 1 and 2, groups 0 and 1 each find a later match and group 2 finds none, so
        ' DuplicateCount becomes 2.
        For x As Integer = 0 To NumberSet.Groups.Count - 1
            If IsDuplicate(NumberSet.Groups(x), x + 1) Then DuplicateCount = DuplicateCount + 1
        Next
        ' ShowDuplicates is only ever set to True here. A clean regeneration leaves any earlier
        ' True value as it was.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub
    ''' <summary>
    ''' Scans NumberSet.Groups from countStart to the end. A match needs equal GeneratedValue for
    ''' both numbers and the same Operation, so an addition 3,4 and a multiplication 3,4 do not
    ''' count as duplicates.
    ''' </summary>
    Private Function IsDuplicate(ByVal myGroup As MyMath.NumberGroup, ByVal countStart As Integer) As Boolean

        For x As Integer = countStart To NumberSet.Groups.Count - 1
            If myGroup.Numbers(0).GeneratedValue = NumberSet.Groups(x).Numbers(0).GeneratedValue AndAlso _
                myGroup.Numbers(1).GeneratedValue = NumberSet.Groups(x).Numbers(1).GeneratedValue AndAlso _
                myGroup.Operation = NumberSet.Groups(x).Operation Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' Builds groupCount addition groups, each holding two Numbers in addend order. All addends are
    ''' drawn from the Addend1 and Addend2 ranges and distributions.
    ''' </summary>
    Private Function GenerateNumberPairsAddition(groupCount As Integer) As TCollection(Of MyMath.NumberGroup)

        Dim addend1Low As Long = Addend1.RangeLow
        Dim addend2Low As Long = Addend2.RangeLow
        Dim addend1High As Long = Addend1.RangeHigh
        Dim addend2High As Long = Addend2.RangeHigh
        Dim addend1Distribution As DistributionEnumeration = Addend1.Distribution
        Dim addend2Distribution As DistributionEnumeration = Addend2.Distribution
        Dim groupList As New TCollection(Of MyMath.NumberGroup)

        ' The ranges below are built from the checked low bounds, so any change CheckMinValue
        ' makes applies to both SetRanges and every draw.
        addend1Low = MyMath.NumberSet.CheckMinValue(addend1Low, addend1High)
        addend2Low = MyMath.NumberSet.CheckMinValue(addend2Low, addend2High)

        ' The digit ranges are computed once per call and reused for every draw, instead of being
        ' rebuilt for each group.
        Dim addend1Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(addend1Low, addend1High)
        Dim addend2Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(addend2Low, addend2High)

        For x As Integer = 0 To groupCount - 1
            Dim myGroup As New MyMath.NumberGroup
            myGroup.Operation = MyMath.OperationEnumeration.Addition

            'Addend 1.
            Dim number1 As New MyMath.Number
            ' Both Numbers are added before drawing, so the duplicate check can read Numbers(0)
            ' and Numbers(1) for the group being built.
            myGroup.Numbers.Add(number1)

            'Addend 2.
            Dim number2 As New MyMath.Number
            myGroup.Numbers.Add(number2)

            'Loop to prevent duplicates.
            For n As Integer = 0 To 50
                ' The loop runs from 0 to 50, which allows up to 51 attempts. If every pair
                ' duplicates an earlier one, the last pair drawn is kept anyway, so the method
                ' always returns groupCount groups.
                number1.GeneratedValue = GetRandomLong(addend1Low, addend1High, addend1Distribution, addend1Ranges)
                number2.GeneratedValue = GetRandomLong(addend2Low, addend2High, addend2Distribution, addend2Ranges)
                If IsDuplicate(myGroup, groupList) = False Then Exit For
            Next

            ' The group is added only after its final pair is drawn, so the duplicate check never
            ' compares a group with itself.
            groupList.Add(myGroup)
        Next

        Return groupList

    End Function
    ''' <summary>
    ''' Same structure as the addition generator, but with optional adjustments that keep the
    ''' minuend at or above the subtrahend.
    ''' </summary>
    Private Function GenerateNumberPairsSubtraction(ByVal groupCount As Integer) As TCollection(Of MyMath.NumberGroup)

        Dim minuend1Low As Long = Minuend.RangeLow
        Dim subtrahend2Low As Long = Subtrahend.RangeLow
        Dim minuend1High As Long = Minuend.RangeHigh
        Dim subtrahend2High As Long = Subtrahend.RangeHigh
        Dim minuend1Distribution As DistributionEnumeration = Minuend.Distribution
        Dim subtrahend2Distribution As DistributionEnumeration = Subtrahend.Distribution
        Dim groupList As New TCollection(Of MyMath.NumberGroup)

        ' The checked low bounds pass through CInt before being stored back in the Long variables.
        minuend1Low = CInt(MyMath.NumberSet.CheckMinValue(minuend1Low, minuend1High))
        subtrahend2Low = CInt(MyMath.NumberSet.CheckMinValue(subtrahend2Low, subtrahend2High))

        'AllowNegativeDifferences property will default to false and preclude the more obtuse settings in
        'the Subtraction section of the Operations Properties grid.
        If AllowNegativeDifferences = False Then

            'Minuend range wider than subtrahend range is necessary.
            'Minuend should be equal to or greater than the lowest subtrahend number.
            'Adjust settings accordingly.
            If minuend1Low < subtrahend2Low Then
                ' For example, with a minuend range of 1 to 5 and a subtrahend range of 10 to 20,
                ' the minuend becomes 10 to 10, so at least one non-negative pair exists: 10 minus
                ' 10.
                minuend1Low = subtrahend2Low
                ' The high bound is raised only when it has fallen below the new low bound, which
                ' keeps the range non-empty for SetRanges.
                If minuend1High < minuend1Low Then
                    minuend1High = minuend1Low
                End If
            End If
        End If

        ' The minuend ranges are built after the adjustment above, so draws respect the raised
        ' bounds.
        Dim minuend1Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(minuend1Low, minuend1High)
        Dim subtrahend2Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(subtrahend2Low, subtrahend2High)

        For x As Integer = 0 To groupCount - 1
            Dim myGroup As New MyMath.NumberGroup
            'Change Operation value for subtraction.
            myGroup.Operation = MyMath.OperationEnumeration.Subtraction

            'Minuend 1.
            Dim number1 As New MyMath.Number
            myGroup.Numbers.Add(number1)

            'Subtrahend 2
            Dim number2 As New MyMath.Number
            myGroup.Numbers.Add(number2)

            'Loop to check for duplicates.
            For n As Integer = 0 To 50
                ' The outer loop guards against duplicates. When negative differences are not
                ' allowed, the inner loop also redraws the pair until the difference is
                ' non-negative.
                If AllowNegativeDifferences = False Then

                    'Loop to allow a chance at a non-negative difference.
                    For i As Integer = 0 To 100
                        ' The inner loop runs from 0 to 100, which gives up to 101 draws of the
                        ' minuend and subtrahend together.
                        number1.GeneratedValue = GetRandomLong(minuend1Low, minuend1High, minuend1Distribution, minuend1Ranges)
                        Dim value1 As Long

                        'Chceck whether rounding is necessary.
                        If Minuend.Round = True Then
                            ' When the minuend will be rounded, the sign test uses the rounded
                            ' value that will later appear, while the subtrahend is compared as
                            ' generated.
                            value1 = RoundToHighestValue(number1.GeneratedValue)
                        Else
                            value1 = number1.GeneratedValue
                        End If

                        ' The subtrahend is redrawn on every pass, not only the minuend, so both
                        ' sides vary while the loop searches for a valid pair.
                        number2.GeneratedValue = GetRandomLong(subtrahend2Low, subtrahend2High, subtrahend2Distribution, subtrahend2Ranges)

                        'Determine whether the difference is negative.
                        If value1 - number2.GeneratedValue >= 0 Then Exit For

                        'If this is the last loop, check for the unlikely possibility that 100 negative subtractions were sent in a row.
                        'If so, make a 0 difference and try again.
                        If i = 100 Then
                            ' On the final pass, the subtrahend is set equal to the generated
                            ' minuend, which gives a zero difference on the generated values when
                            ' no draw succeeded.
                            number2.GeneratedValue = number1.GeneratedValue
                        End If
                    Next
                Else
                    ' When negative differences are allowed, the pair is drawn once per duplicate
                    ' attempt, with no sign check.
                    number1.GeneratedValue = GetRandomLong(minuend1Low, minuend1High, minuend1Distribution, minuend1Ranges)
                    number2.GeneratedValue = GetRandomLong(subtrahend2Low, subtrahend2High, subtrahend2Distribution, subtrahend2Ranges)
                End If
                ' Duplicates are tested after any sign correction, so the pair being compared is
                ' the one that will be stored.
                If IsDuplicate(myGroup, groupList) = False Then Exit For

            Next

            ' A pair is kept even if all 51 duplicate attempts failed, so the returned count
            ' always equals groupCount.
            groupList.Add(myGroup)

        Next

        Return groupList

    End Function
    ''' <summary>
    ''' Builds groupCount multiplication groups from the Multiplicand and Multiplier settings, with
    ''' the same 51-attempt duplicate guard as addition and no other checks on the values.
    ''' </summary>
    Private Function GenerateNumberPairsMultiplication(groupCount As Integer) As TCollection(Of MyMath.NumberGroup)

        Dim multiplicand1Low As Long = Multiplicand.RangeLow
        Dim multiplier2Low As Long = Multiplier.RangeLow
        Dim multiplicand1High As Long = Multiplicand.RangeHigh
        Dim multiplier2High As Long = Multiplier.RangeHigh
        Dim multiplicand1Distribution As DistributionEnumeration = Multiplicand.Distribution
        Dim multiplier2Distribution As DistributionEnumeration = Multiplier.Distribution
        Dim groupList As New TCollection(Of MyMath.NumberGroup)

        multiplicand1Low = MyMath.NumberSet.CheckMinValue(multiplicand1Low, multiplicand1High)
        multiplier2Low = MyMath.NumberSet.CheckMinValue(multiplier2Low, multiplier2High)

        Dim multiplicand1Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(multiplicand1Low, multiplicand1High)
        Dim multiplier2Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(multiplier2Low, multiplier2High)

        For x As Integer = 0 To groupCount - 1
            Dim myGroup As New MyMath.NumberGroup
            'Change Operaton value for multiplication.
            myGroup.Operation = MyMath.OperationEnumeration.Multiplication

            'Multiplicand.
            Dim number1 As New MyMath.Number
            myGroup.Numbers.Add(number1)

            'Multiplier.
            Dim number2 As New MyMath.Number
            myGroup.Numbers.Add(number2)

            'Loop to prevent duplicates.
            For n As Integer = 0 To 50
                ' Both factors are redrawn on every attempt. Zero is not replaced here, unlike in
                ' division.
                number1.GeneratedValue = GetRandomLong(multiplicand1Low, multiplicand1High, multiplicand1Distribution, multiplicand1Ranges)
                number2.GeneratedValue = GetRandomLong(multiplier2Low, multiplier2High, multiplier2Distribution, multiplier2Ranges)
                If IsDuplicate(myGroup, groupList) = False Then Exit For
            Next

            groupList.Add(myGroup)
        Next

        Return groupList

    End Function
    ''' <summary>
    ''' Builds groupCount division groups from the Dividend and Divisor settings. Any zero drawn for
    ''' either number is replaced with 1.
    ''' </summary>
    Private Function GenerateNumberPairsDivision(groupCount As Integer) As TCollection(Of MyMath.NumberGroup)

        Dim dividend1Low As Long = Dividend.RangeLow
        Dim divisor2Low As Long = Divisor.RangeLow
        Dim dividend1High As Long = Dividend.RangeHigh
        Dim divisor2High As Long = Divisor.RangeHigh
        Dim dividend1Distribution As DistributionEnumeration = Dividend.Distribution
        Dim divisor2Distribution As DistributionEnumeration = Divisor.Distribution
        Dim groupList As New TCollection(Of MyMath.NumberGroup)

        dividend1Low = MyMath.NumberSet.CheckMinValue(dividend1Low, dividend1High)
        divisor2Low = MyMath.NumberSet.CheckMinValue(divisor2Low, divisor2High)

        Dim dividend1Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(dividend1Low, dividend1High)
        Dim divisor2Ranges As TCollection(Of MyMath.DigitRange) = SetRanges(divisor2Low, divisor2High)

        For x As Integer = 0 To groupCount - 1
            Dim myGroup As New MyMath.NumberGroup
            myGroup.Operation = MyMath.OperationEnumeration.Division

            'Dividend 1.
            Dim number1 As New MyMath.Number
            myGroup.Numbers.Add(number1)

            'Divisor 2.
            Dim number2 As New MyMath.Number
            myGroup.Numbers.Add(number2)

            'Loop to prevent duplicates.
            For n As Integer = 0 To 50
                number1.GeneratedValue = GetRandomLong(dividend1Low, dividend1High, dividend1Distribution, dividend1Ranges)
                number2.GeneratedValue = GetRandomLong(divisor2Low, divisor2High, divisor2Distribution, divisor2Ranges)
                ' The substitution happens before the duplicate test, so a replaced 0 is compared
                ' as 1. The divisor is never stored as zero.
                If number1.GeneratedValue = 0 Then number1.GeneratedValue = 1
                If number2.GeneratedValue = 0 Then number2.GeneratedValue = 1
                If IsDuplicate(myGroup, groupList) = False Then Exit For
            Next

            groupList.Add(myGroup)

        Next

        Return groupList

    End Function
    ''' <summary>
    ''' Compares only the two GeneratedValues, without Operation. It is only called with a list from
    ''' a single generator, where every group has the same operation.
    ''' </summary>
    Private Function IsDuplicate(ByVal myGroup As MyMath.NumberGroup, myGroups As TCollection(Of MyMath.NumberGroup)) As Boolean

        'Check for duplicates.
        For x As Integer = 0 To myGroups.Count - 1
            ' Returns on the first match. An empty list gives False, so the first group of each
            ' generator is accepted on its first draw.
            If myGroup.Numbers(0).GeneratedValue = myGroups(x).Numbers(0).GeneratedValue AndAlso _
                myGroup.Numbers(1).GeneratedValue = myGroups(x).Numbers(1).GeneratedValue Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' Turns the flags value into lowercase operation names in a fixed order: addition,
    ''' subtraction, multiplication, division. GenerateNewData relies on these exact strings in its
    ''' Select Case blocks.
    ''' </summary>
    Private Function GetSelectedOperationsArray() As ArrayList

        Dim CurrentOperations As New ArrayList

        'Check the Mixed Advanced Operations operations against the selected Operations.
        'And add the Operation name to the list of operations.
        If (Operation And MixedAdvancedOpsEnumerations.Addition) = MixedAdvancedOpsEnumerations.Addition Then CurrentOperations.Add("addition")
        If (Operation And MixedAdvancedOpsEnumerations.Subtraction) = MixedAdvancedOpsEnumerations.Subtraction Then CurrentOperations.Add("subtraction")
        If (Operation And MixedAdvancedOpsEnumerations.Multiplication) = MixedAdvancedOpsEnumerations.Multiplication Then CurrentOperations.Add("multiplication")
        If (Operation And MixedAdvancedOpsEnumerations.Division) = MixedAdvancedOpsEnumerations.Division Then CurrentOperations.Add("division")

        ' With no flags set, addition is used, which matches the grid comment and means the list
        ' is never empty.
        If CurrentOperations.Count = 0 Then CurrentOperations.Add("addition")

        Return CurrentOperations

    End Function
    ''' <summary>
    ''' Rebuilds Items from NumberSet.Groups in order. Each exercise receives its group's position
    ''' as ExerciseIndex, which EditItem later uses to find the matching answer bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        ' Clearing first keeps Items aligned with the current groups. Old exercises would
        ' otherwise shift every ExerciseIndex.
        Me.Items.Clear()

        For x As Integer = 0 To NumberSet.Groups.Count - 1

            Select Case NumberSet.Groups(x).Operation
                Case MyMath.OperationEnumeration.Addition
                    Dim myExercise As New AdvancedAdditionExercise(NumberSet.Groups(x))
                    myExercise.CalculateSolution()
                    myExercise.ExerciseIndex = x
                    Me.Items.Add(myExercise)

                Case MyMath.OperationEnumeration.Subtraction
                    Dim myExercise As New AdvancedSubtractionExercise(NumberSet.Groups(x))
                    myExercise.CalculateSolution()
                    myExercise.ExerciseIndex = x
                    Me.Items.Add(myExercise)

                Case MyMath.OperationEnumeration.Multiplication
                    Dim myExercise As New AdvancedMultiplicationExercise(NumberSet.Groups(x))
                    myExercise.CalculateSolution()
                    myExercise.ExerciseIndex = x
                    Me.Items.Add(myExercise)

                Case MyMath.OperationEnumeration.Division
                    ' Division is the only operation that needs a rounding setting, and it must be
                    ' set before CalculateSolution so the solution uses it.
                    Dim myExercise As New AdvancedDivisionDivisorsExercise(NumberSet.Groups(x))
                    ' With Currency on, RoundAnswers is ignored and quotients are rounded with
                    ' RoundTo3.
                    If Currency = False Then
                        myExercise.RoundAnswer = RoundAnswers
                    Else
                        myExercise.RoundAnswer = DecimalRoundingEnumeration.RoundTo3
                    End If
                    myExercise.CalculateSolution()
                    myExercise.ExerciseIndex = x
                    Me.Items.Add(myExercise)

            End Select
        Next

    End Sub
    ''' <summary>
    ''' Assigns DecimalPlaces to both Numbers of every group. Candidate counts come from
    ''' GetDecimalPlaces, picked at the index GetDecimalCounter returns, with separate rules for
    ''' currency, vertical layout and horizontal layout.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

        ' Each array comes from one setting's text, with 100 passed as the second argument. Each
        ' GetDecimalCounter call chooses one entry from these arrays.
        Dim decimals1Addition() As Integer = GetDecimalPlaces(DecimalsAddition, 100)
        ' Despite its name, this array is filled from DecimalsSubtraction and is used only for
        ' subtraction groups.
        Dim decimals2Addition() As Integer = GetDecimalPlaces(DecimalsSubtraction, 100)
        Dim decimals1Multiplicand() As Integer = GetDecimalPlaces(Multiplicand.Decimals, 100)
        Dim decimals2Multiplier() As Integer = GetDecimalPlaces(Multiplier.Decimals, 100)
        Dim decimals1Dividend() As Integer = GetDecimalPlaces(Dividend.Decimals, 100)
        Dim decimals2Divisor() As Integer = GetDecimalPlaces(Divisor.Decimals, 100)

        ' The subtraction check below compares the ModifiedValue that SetRounding assigns.
        Me.SetRounding()

        ' With Currency on, every first operand gets two places. Addition and subtraction give the
        ' second operand two places as well, while the multiplier and divisor keep their own
        ' settings.
        If Currency = True Then

            'Set decimals to 2.
            For Each myGroup As MyMath.NumberGroup In NumberSet.Groups

                Select Case myGroup.Operation
                    Case MyMath.OperationEnumeration.Addition, MyMath.OperationEnumeration.Subtraction
                        ' Both numbers get the same two places, so currency sums and differences
                        ' line up.
                        myGroup.Numbers(0).DecimalPlaces = 2
                        myGroup.Numbers(1).DecimalPlaces = 2
                    Case MyMath.OperationEnumeration.Multiplication
                        myGroup.Numbers(0).DecimalPlaces = 2
                        ' The multiplier keeps its configured decimals, so an exercise can
                        ' multiply an amount by, for example, a whole number.
                        myGroup.Numbers(1).DecimalPlaces = decimals2Multiplier(GetDecimalCounter)
                    Case MyMath.OperationEnumeration.Division
                        myGroup.Numbers(0).DecimalPlaces = 2
                        myGroup.Numbers(1).DecimalPlaces = decimals2Divisor(GetDecimalCounter)
                End Select
            Next
        Else
            ' Vertical addition and subtraction use one drawn count for both numbers, so the
            ' decimal points line up in the stacked layout.
            If Orientation = OrientationEnumeration.Vertical Then
                For Each myGroup As MyMath.NumberGroup In NumberSet.Groups
                    ' Set the decimals to decimals1 for both.
                    Dim x As Integer
                    Select Case myGroup.Operation
                        Case MyMath.OperationEnumeration.Addition
                            ' x is drawn once and shared. Two separate GetDecimalCounter calls
                            ' could give different counts.
                            x = decimals1Addition(GetDecimalCounter)
                            myGroup.Numbers(0).DecimalPlaces = x
                            myGroup.Numbers(1).DecimalPlaces = x
                        Case MyMath.OperationEnumeration.Subtraction
                            ' Both numbers are scaled by the same power of ten, so their order
                            ' stays the same and no extra negative-difference check is needed
                            ' here.
                            x = decimals2Addition(GetDecimalCounter)
                            myGroup.Numbers(0).DecimalPlaces = x
                            myGroup.Numbers(1).DecimalPlaces = x
                        Case MyMath.OperationEnumeration.Multiplication
                            myGroup.Numbers(0).DecimalPlaces = decimals1Multiplicand(GetDecimalCounter)
                            myGroup.Numbers(1).DecimalPlaces = decimals2Multiplier(GetDecimalCounter)
                        Case MyMath.OperationEnumeration.Division
                            myGroup.Numbers(0).DecimalPlaces = decimals1Dividend(GetDecimalCounter)
                            myGroup.Numbers(1).DecimalPlaces = decimals2Divisor(GetDecimalCounter)
                    End Select
                Next
            Else
                ' In horizontal layout, each number gets its own GetDecimalCounter call, so the
                ' two operands can show different decimal counts.
                For Each myGroup As MyMath.NumberGroup In NumberSet.Groups
                    Select Case myGroup.Operation
                        Case MyMath.OperationEnumeration.Addition
                            myGroup.Numbers(0).DecimalPlaces = decimals1Addition(GetDecimalCounter)
                            myGroup.Numbers(1).DecimalPlaces = decimals1Addition(GetDecimalCounter)
                        Case MyMath.OperationEnumeration.Subtraction
                            myGroup.Numbers(0).DecimalPlaces = decimals2Addition(GetDecimalCounter)
                            ' Different decimal counts can reverse the order of the two numbers.
                            ' When negative differences are not allowed, the subtrahend's count is
                            ' redrawn until its scaled value no longer exceeds the minuend's.
                            If AllowNegativeDifferences = False Then
                                Dim subtractFactor As Decimal = CDec(0.1 ^ myGroup.Numbers(0).DecimalPlaces)
                                ' compareDifference is the displayed minuend. For example, a
                                ' ModifiedValue of 52 with one place gives 52 × 0.1 = 5.2.
                                Dim compareDifference As Decimal = myGroup.Numbers(0).ModifiedValue * subtractFactor
                                Dim checkDifference As Decimal
                                Dim loopCount As Integer = 0

                                'Limit loop to prevent possible infinite loop.
                                Do

                                    'Adjust decimal places for Number 2.
                                    myGroup.Numbers(1).DecimalPlaces = decimals2Addition(GetDecimalCounter)
                                    ' Continuing the example, a subtrahend of 47 with no decimals
                                    ' gives 47, which is more than 5.2, so the loop redraws. With
                                    ' two places it gives 0.47, and the loop stops.
                                    subtractFactor = CDec(0.1 ^ myGroup.Numbers(1).DecimalPlaces)
                                    checkDifference = myGroup.Numbers(1).ModifiedValue * subtractFactor

                                    loopCount = loopCount + 1
                                    ' The loop stops after 50 draws even if the subtrahend is
                                    ' still larger, so it always ends.
                                    If Not loopCount < 50 Then Exit Do

                                    'Check to see if negative difference is a possibility.
                                    'If so, loop again.
                                Loop While checkDifference > compareDifference
                            Else
                                ' When negative differences are allowed, one draw is enough.
                                myGroup.Numbers(1).DecimalPlaces = decimals2Addition(GetDecimalCounter)
                            End If
                        Case MyMath.OperationEnumeration.Multiplication
                            myGroup.Numbers(0).DecimalPlaces = decimals1Multiplicand(GetDecimalCounter)
                            myGroup.Numbers(1).DecimalPlaces = decimals2Multiplier(GetDecimalCounter)
                        Case MyMath.OperationEnumeration.Division
                            myGroup.Numbers(0).DecimalPlaces = decimals1Dividend(GetDecimalCounter)
                            myGroup.Numbers(1).DecimalPlaces = decimals2Divisor(GetDecimalCounter)
                    End Select

                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets each Number's ModifiedValue and Rounded flag from the Round setting of the operand it
    ''' belongs to. SetDecimalPlaces calls this first because its subtraction check reads
    ''' ModifiedValue.
    ''' </summary>
    Public Overrides Sub SetRounding()

        For Each myGroup As MyMath.NumberGroup In NumberSet.Groups

            Dim roundNumber1 As Boolean = False
            Dim roundNumber2 As Boolean = False

            ' The operand setting that applies depends on the group's Operation. For example,
            ' Numbers(0) of a division group follows Dividend.Round.
            Select Case myGroup.Operation
                Case MyMath.OperationEnumeration.Addition
                    If Addend1.Round = True Then roundNumber1 = True
                    If Addend2.Round = True Then roundNumber2 = True
                Case MyMath.OperationEnumeration.Subtraction
                    If Minuend.Round = True Then roundNumber1 = True
                    If Subtrahend.Round = True Then roundNumber2 = True
                Case MyMath.OperationEnumeration.Multiplication
                    If Multiplicand.Round = True Then roundNumber1 = True
                    If Multiplier.Round = True Then roundNumber2 = True
                Case MyMath.OperationEnumeration.Division
                    If Dividend.Round = True Then roundNumber1 = True
                    If Divisor.Round = True Then roundNumber2 = True
            End Select

            If roundNumber1 = True Then
                ' A rounded number stores the result of RoundToHighestValue, converted to Decimal,
                ' and is flagged Rounded. Otherwise GeneratedValue is copied, so ModifiedValue is
                ' always assigned on every pass.
                myGroup.Numbers(0).ModifiedValue = CDec(RoundToHighestValue(myGroup.Numbers(0).GeneratedValue))
                myGroup.Numbers(0).Rounded = True
            Else
                myGroup.Numbers(0).ModifiedValue = myGroup.Numbers(0).GeneratedValue
                myGroup.Numbers(0).Rounded = False
            End If

            If roundNumber2 = True Then
                myGroup.Numbers(1).ModifiedValue = CDec(RoundToHighestValue(myGroup.Numbers(1).GeneratedValue))
                myGroup.Numbers(1).Rounded = True
            Else
                myGroup.Numbers(1).ModifiedValue = myGroup.Numbers(1).GeneratedValue
                myGroup.Numbers(1).Rounded = False
            End If
        Next

    End Sub
    ''' <summary>
    ''' Sets the <c>DecimalPadding</c> and <c>Currency</c> values of the <c>Number</c>.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetFormatting()

        ' Every number gets DecimalPadding before SetDecimalFormatting runs. Only the Currency
        ' flag differs between the branches, and SetDecimalFormatting is called last so it sees
        ' both settings.
        For Each myGroup As MyMath.NumberGroup In NumberSet.Groups

            'Special consideration needs to be made for the possibility that that operation is 
            'mulitplication or division and the orientation is horizontal. If that is the case then the
            'Number 1 needs to be checked for Currency, but Number 2 does not. Otherwise, that take the form of .50 x 5.
            If Currency = False Then
                ' Without currency, neither number shows currency.
                myGroup.Numbers(0).DecimalPadding = True
                myGroup.Numbers(0).Currency = False
                myGroup.Numbers(0).SetDecimalFormatting()

                myGroup.Numbers(1).DecimalPadding = True
                myGroup.Numbers(1).Currency = False
                myGroup.Numbers(1).SetDecimalFormatting()
            Else
                ' With currency on, the first operand is always formatted as currency.
                myGroup.Numbers(0).DecimalPadding = True
                myGroup.Numbers(0).Currency = True
                myGroup.Numbers(0).SetDecimalFormatting()
                ' In vertical layout, the second operand never shows currency, whatever the
                ' operation.
                If Orientation = OrientationEnumeration.Vertical Then
                    myGroup.Numbers(1).DecimalPadding = True
                    myGroup.Numbers(1).Currency = False
                    myGroup.Numbers(1).SetDecimalFormatting()
                Else
                    myGroup.Numbers(1).DecimalPadding = True
                    ' In horizontal layout, the second operand of multiplication and division
                    ' stays plain, so an exercise reads as an amount times a plain number.
                    ' Addition and subtraction show currency on both sides.
                    If myGroup.Operation = MyMath.OperationEnumeration.Multiplication OrElse myGroup.Operation = MyMath.OperationEnumeration.Division Then
                        myGroup.Numbers(1).Currency = False
                    Else
                        myGroup.Numbers(1).Currency = True
                    End If
                    myGroup.Numbers(1).SetDecimalFormatting()
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Writes this activity as one element: settings blocks, then the base class content, then an
    ''' Exercises element. ReadElement expects the settings blocks in this same order and name.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.worksheets.example")
        ' The operand blocks follow the General block in a fixed order, and each name matches a
        ' ReadProperties call in ReadElement and ReadOptions.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
        ' Base content is written inside this element and before Exercises.
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.worksheets.example")
        ' Every item is cast to AdvancedOperationsExercise, so an item of any other type raises an
        ' InvalidCastException here.
        For Each item As Items.Item In Me.Items
            Dim myExercise As AdvancedOperationsExercise
            myExercise = CType(item, AdvancedOperationsExercise)
            writer = myExercise.WriteXml(writer)
        Next
        ' The first WriteEndElement closes Exercises and the second closes the activity element,
        ' in reverse order of opening.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes the same settings blocks as WriteElement, but without an outer element or exercises,
    ''' so the options can be saved without the generated content.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Does nothing when the iterator is Nothing. Otherwise it restores the settings, then rebuilds
    ''' NumberSet.Groups from the stored exercises.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            ' Each block is read by the same name used when writing. The last argument is a second
            ' name passed along with each block.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
            XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
            XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")
            XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
            XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")
            XmlUtilities.ReadProperties(iterator, Dividend, "Dividend", "DividendProperties")
            XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")
            MyBase.ReadElement(iterator)

            ' Searches all descendants for Exercises in the namespace used by WriteElement, and
            ' uses the first match.
            Dim myIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.worksheets.example", True)
            myIterator.MoveNext()
            ' Each child element of Exercises becomes one NumberGroup, and each child element of
            ' that becomes one Number.
            myIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
            If myIterator.Count > 0 Then
                Do While myIterator.MoveNext()

                    ' Groups are appended to NumberSet.Groups, which is not cleared here.
                    Dim myGroup As New MyMath.NumberGroup

                    'Number(s)
                    Dim nodeIterator As XPathNodeIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
                    ' A new Number is created before each loop pass, so no two groups share a
                    ' Number instance.
                    Dim myNumber As New MyMath.Number
                    Do While nodeIterator.MoveNext()

                        'Get Number value of GeneratedValue.
                        nodeIterator.Current.MoveToFirstAttribute()
                        ' Attributes are read by position, not by name: first GeneratedValue, then
                        ' DecimalPlaces, then Operation. Changing the attribute order in the
                        ' exercise XML would break this.
                        myNumber.GeneratedValue = Long.Parse(nodeIterator.Current.Value, CultureInfo.InvariantCulture)

                        'Get DecimalPlaces value of Number.
                        nodeIterator.Current.MoveToNextAttribute()
                        ' Invariant culture parsing matches numbers written in a culture-neutral
                        ' form.
                        myNumber.DecimalPlaces = Integer.Parse(nodeIterator.Current.Value, CultureInfo.InvariantCulture)

                        'Get Operation value of Group.
                        nodeIterator.Current.MoveToNextAttribute()
                        ' Every number element carries the operation, so the group's Operation is
                        ' set again for each number and the last one read wins.
                        myGroup.Operation = Integer.Parse(nodeIterator.Current.Value)

                        'Add to group collection.
                        myGroup.Numbers.Add(myNumber)

                        'Move to parent and then create a new Number values.
                        nodeIterator.Current.MoveToParent()
                        ' MoveToParent returns the navigator from the attribute to the number
                        ' element, so the next MoveNext continues with sibling numbers.
                        myNumber = New MyMath.Number

                    Loop

                    'Add to groups collection.
                    NumberSet.Groups.Add(myGroup)

                Loop
            End If

        End If

    End Sub
    ''' <summary>
    ''' Restores only the settings blocks and base options written by WriteOptions. Exercises and
    ''' NumberSet are left unchanged.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
            XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
            XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")
            XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
            XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")
            XmlUtilities.ReadProperties(iterator, Dividend, "Dividend", "DividendProperties")
            XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")
            MyBase.ReadOptions(iterator)
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the item is an exercise of type AdvancedOperationsExercise and its
    ''' Edit call returns True.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim myItem As AdvancedOperationsExercise
                myItem = TryCast(item, AdvancedOperationsExercise)
                If myItem IsNot Nothing Then
                    If myItem.Edit = True Then
                        ' ExerciseIndex was set to the group position by CreateExercises, so the
                        ' answer bank entry at that index is replaced with the edited solution's
                        ' formatted text.
                        AnswerBank.ChangeAnswerBank(myItem.ExerciseIndex, myItem.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Produces a copy whose NumberSet and operand settings objects are separate from the
    ''' original's, so editing the copy's ranges or groups does not change this instance.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the fields, so object fields still point to the original's
        ' objects until they are replaced below.
        Dim clonedSet As MixedAdvancedOps = CType(Me.MemberwiseClone(), MixedAdvancedOps)
        clonedSet = CType(MyBase.Clone(clonedSet), MixedAdvancedOps)
        ' The NumberSet and each operand settings object are replaced with their own Clone
        ' results, after the base class has processed the copy.
        clonedSet.NumberSet = CType(NumberSet.Clone(), MyMath.NumberSet)
        clonedSet.Addend1 = CType(Addend1.Clone(), Addend1Properties)
        clonedSet.Addend2 = CType(Addend2.Clone(), Addend2Properties)
        clonedSet.Minuend = CType(Minuend.Clone(), MinuendProperties)
        clonedSet.Subtrahend = CType(Subtrahend.Clone(), SubtrahendProperties)
        clonedSet.Multiplicand = CType(Multiplicand.Clone(), MultiplicandProperties)
        clonedSet.Multiplier = CType(Multiplier.Clone(), MultiplierProperties)
        clonedSet.Dividend = CType(Dividend.Clone(), DividendProperties)
        clonedSet.Divisor = CType(Divisor.Clone(), DivisorProperties)
        Return clonedSet
    End Function
#End Region

End Class
