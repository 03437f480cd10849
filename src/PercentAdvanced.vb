' Defines a percent exercise set that generates number and percent pairs, works out their
' solutions and builds one exercise per pair for display. Settings from the property grid drive
' GenerateNewData, which fills ValueSets. SetSolutions and SetHiddenValues then push the current
' options into each value set. CreateExercises, CreateStructure and RefreshStructure then build
' and lay out the exercises in that order. ValueSets and Items stay index-aligned, so value set i
' backs exercise i, and Shuffle, XML reading and writing, and Clone all keep the pairs together.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Xml
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.Properties.Editors

Public Class PercentAdvanced
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' Chooses which part of every question is hidden. SetHiddenValues copies it into each value
    ''' set, or rolls a separate choice per set when it is Random.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Percent", "Number", "Answer", "Random"})>
    Property HiddenValue As PercentAdvancedHiddenValueType = PercentAdvancedHiddenValueType.Answer

    ''' <summary>
    ''' SetSolutions copies this style into each value set, so changing it only needs an update, not
    ''' new data.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Line", "Box", "Blank"})>
    Property HiddenValueStyle As HiddenValueDisplayStyleEnumeration = HiddenValueDisplayStyleEnumeration.Line

    ''' <summary>
    ''' Holds the generated pairs. Clone replaces this reference on the copy, so it is a field
    ''' rather than an auto-property.
    ''' </summary>
    Private _valueSets As TCollection(Of PercentAdvancedValueSet) = New TCollection(Of PercentAdvancedValueSet)

    ReadOnly Property ValueSets As TCollection(Of PercentAdvancedValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorPercent), GetType(System.Drawing.Design.UITypeEditor))>
    Property Percents As String = 10

    ''' <summary>
    ''' The percent range is bounded by the validator to 0–9999, the same bounds quoted in the grid
    ''' comment text.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 9999})>
    Property PercentRangeHigh As Integer = 100

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 9999})>
    Property PercentRangeLow As Integer = 10

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Property PercentDecimals As String = 0

    ''' <summary>
    ''' The number range is bounded to 0–999,999,999, matching the second range text built in
    ''' GetProperties.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999999})>
    Property RangeHigh As Integer = 999

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999999})>
    Property RangeLow As Integer = 1

    ''' <summary>
    ''' Affects only the numbers; GenerateNewData always requests percents with a balanced
    ''' distribution.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
    Property Distribution As DistributionEnumeration = DistributionEnumeration.Balanced

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Property Decimals As String = 0

    ''' <summary>
    ''' When set, each random number goes through RoundToHighestValue before any decimal or currency
    ''' scaling.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    Property Round As Boolean

    ''' <summary>
    ''' When set, the random integer is read as cents and divided by 100, and the Decimals
    ''' multipliers are skipped.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    Property Currency As Boolean

    ''' <summary>
    ''' Builds this set's grid page between GetInitialProperties and GetFinalProperties. Settings
    ''' that change only how answers are shown are tagged ExerciseSetUpdate; settings that change
    ''' the generated numbers are tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pe As PropertyEnumerator = GetInitialProperties(propGrid)

        'Hidden Value.
        Dim pc As PropertyEnumerator = propGrid.AppendProperty(pe, 3, "Hidden Value", Me, "HiddenValue", "")
        pc.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pc.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives one row per radio choice, so the four Hidden Value options take four rows.
        pc.Property.HeightMultiplier = pc.Property.Value.GetDisplayedValues.Length
        pc.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pc.Property.Comment = "Sets the hidden values in the questions."

        'Hidden value style.
        pc = propGrid.AppendProperty(pe, 3, "Hidden Value Style", Me, "HiddenValueStyle", "")
        pc.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pc.Property.Value.Look = New PropertyRadioButtonLook
        pc.Property.HeightMultiplier = pc.Property.Value.GetDisplayedValues.Length
        pc.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pc.Property.Comment = "Sets the display style of the hidden values."

        ' Builds the valid-range text with the current culture, for example "0 to 9,999" under a
        ' comma group separator. It is rebuilt later for the number range.
        Dim vr As String = (0).ToString("N0", Globalization.CultureInfo.CurrentCulture) + " to " _
                        + (9999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        'Percents.
        pc = propGrid.AppendSubCategory(pe, 1, "Percent")

        'Percent high and low range.
        Dim pev As PropertyEnumerator = propGrid.AppendProperty(pc, 1, "Range High", Me, "PercentRangeHigh", "")
        pev.Property.Comment = "Sets the high end of the percent value range. Valid values: " + vr
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pev = propGrid.AppendProperty(pc, 1, "Range Low", Me, "PercentRangeLow", "")
        pev.Property.Comment = "Sets the low end of the percent value range. Valid values: " + vr
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'Percent decimals.
        pev = propGrid.AppendProperty(pc, 1, "Decimals", Me, "PercentDecimals", "")
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' A fixed percent such as 17.5% needs equal high and low ranges plus one decimal, because
        ' the multipliers are applied after the integer percent is picked.
        pev.Property.Comment = "Sets the number of decimal places in the percent value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

        'Numbers.
        vr = (0).ToString("N0", Globalization.CultureInfo.CurrentCulture) + " to " _
                + (999999999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        'Numbers.
        pc = propGrid.AppendSubCategory(pe, 1, "Number")

        'Range high and low.
        pev = propGrid.AppendProperty(pc, 1, "Range High", Me, "RangeHigh", "")
        pev.Property.Comment = "Sets the high end of the number value range. Valid values: " + vr
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pev = propGrid.AppendProperty(pc, 1, "Range Low", Me, "RangeLow", "")
        pev.Property.Comment = "Sets the low end of the number value range. Valid values: " + vr
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'Distribution.
        pev = propGrid.AppendProperty(pc, 3, "Distribution", Me, "Distribution", "")
        pev.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pev.Property.Value.Look = New PropertyRadioButtonLook
        pev.Property.HeightMultiplier = pev.Property.Value.GetDisplayedValues.Length
        pev.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'Number decimals.
        pev = propGrid.AppendProperty(pc, 8001, "Decimals", Me, "Decimals", "")
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pev.Property.Comment = "Sets the number of decimal places in each number."
        'Round.
        pev = propGrid.AppendProperty(pc, 2, "Round", Me, "Round", "")
        pev.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pev.Property.Value.Look = New PropertyCheckboxLook
        pev.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'Currency.
        pev = propGrid.AppendProperty(pc, 6, "Currency", Me, "Currency", "")
        pev.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pev.Property.Value.Look = New PropertyCheckboxLook
        pev.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pev.Property.Comment = "Determines whether exercises are formatted as currency."

        ' Must run after all of this set's own rows have been appended.
        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' ElementName is the XML element WriteElement opens; the title starts out equal to the display
    ''' name.
    ''' </summary>
    Public Sub New()

        ElementName = "PercentAdvanced"

        Name = "Percent - Advanced"

        Instructions.Text = "Calculate the given percent of each value."

        Title.Text = Name

        HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' Full rebuild: new random pairs first, then solutions and hidden values computed from them,
    ''' then exercises and their structure, then the base class step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()

        SetSolutions()

        SetHiddenValues()

        CreateExercises()

        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' After loading, ValueSets already holds the saved pairs, so no new data is generated. Hidden
    ''' values are not reassigned, so each value set keeps the hidden value it already holds.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)

        SetSolutions()

        CreateExercises()

        CreateStructure()

        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first, then this set's exercises are reformatted and re-measured.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()

        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Recomputes solutions and hidden values on the existing pairs. When HiddenValue is Random,
    ''' each update rolls new hidden parts.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        SetSolutions()

        SetHiddenValues()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises pairs. Each pair gets a random number in the number
    ''' range and a random percent, each scaled by a randomly chosen decimal multiplier. Pairs equal
    ''' in both number and percent to an earlier pair are retried.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim vs As PercentAdvancedValueSet
        Dim n As Long

        Dim number As Decimal
        Dim percent As Decimal

        'Set user range.
        Dim startDigit As Long = RangeLow
        ' startDigit may be adjusted against this by CheckMinValue before the ranges are built.
        Dim endDigit As Long = RangeHigh
        ' Counts duplicate retries for the current exercise and caps the retry loop.
        Dim accuracy As Integer
        ' Left False for exercise 0, because the comparison loop below has no earlier pairs to
        ' check.
        Dim isDup As Boolean

        'Acquire decimal multipliers based on PercentDecimals parameter.
        Dim pMults() As Decimal = Utilities.AcquireDecimalMultipliers(PercentDecimals, 100)
        'Acquire decimal multipliers based on Decimals parameter.
        Dim mults() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        'Shorthand for percents.
        Dim perA() As Integer = Utilities.AcquirePercentValues(PercentRangeLow, PercentRangeHigh, DistributionEnumeration.Balanced)

        'Check min value in relation to max value.
        startDigit = Utilities.CheckMinValue(startDigit, endDigit)

        'Determine ranges.
        Dim r As TCollection(Of DigitRange) = Utilities.SetRanges(startDigit, endDigit)

        ' Old pairs are discarded, so regenerating replaces rather than appends.
        ValueSets.Clear()

        ' Reset here so the count covers only this generation.
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            accuracy = 0
            ' Exits early through Exit Do when a unique pair is found. Otherwise it retries while
            ' accuracy climbs; on the attempt where accuracy equals 1000 (the 1001st), the
            ' duplicate is added anyway and counted, and accuracy reaching 1001 ends the loop.
            Do
                n = Utilities.GetRandomLong(startDigit, endDigit, _
                                            Distribution, r)
                If Round Then n = Utilities.RoundToHighestValue(n)

                ' With Currency, n = 289 becomes 2.89; otherwise n is scaled by one of the
                ' Decimals multipliers.
                If Currency Then
                    number = CDec(n * 0.01)
                Else
                    number = CDec(n) * mults(Utilities.GetRandomCounter100)
                End If
                ' The integer percent and its multiplier are drawn with separate random indexes,
                ' so they are picked independently.
                percent = CDec(perA(Utilities.GetRandomCounter100))

                percent = percent * pMults(Utilities.GetRandomCounter100)

                ' A pair is a duplicate only if both number and percent match an earlier pair; a
                ' matching number alone is allowed.
                For j As Integer = 0 To i - 1
                    If number = ValueSets(j).Number _
                        And percent = ValueSets(j).Percent Then
                        isDup = True
                        Exit For
                    Else
                        isDup = False
                    End If
                Next
                If Not isDup Then
                    vs = New PercentAdvancedValueSet
                    vs.Number = number
                    vs.Percent = percent
                    ValueSets.Add(vs)
                    Exit Do
                Else
                    If accuracy = 1000 Then
                        vs = New PercentAdvancedValueSet
                        vs.Number = number
                        vs.Percent = percent
                        ValueSets.Add(vs)
                        DuplicateCount += 1
                    End If
                    accuracy += 1
                End If
            Loop Until accuracy > 1000
        Next
        ' Leaves ShowDuplicates untouched when no duplicates were forced.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Currency is set on each value set before CalculateSolution runs, in case the solution
    ''' depends on it. The display style is copied at the same time.
    ''' </summary>
    Private Sub SetSolutions()

        For Each vs As PercentAdvancedValueSet In ValueSets
            vs.Currency = Currency
            vs.CalculateSolution()
            vs.HiddenValueStyle = HiddenValueStyle
        Next

    End Sub

    Private Sub SetHiddenValues()

        For Each vs As PercentAdvancedValueSet In ValueSets
            ' Next(3) yields 0, 1 or 2, drawn separately for each value set.
            If HiddenValue = PercentAdvancedHiddenValueType.Random Then
                vs.HiddenValue = FormWorkspace.MyRandom.Next(3)
            Else
                vs.HiddenValue = HiddenValue
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set. ExerciseIndex records the position,
    ''' which EditItem later uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim ex As PercentAdvancedExercise
        For i As Integer = 0 To ValueSets.Count - 1
            ex = New PercentAdvancedExercise(ValueSets(i))
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

    ''' <summary>
    ''' Runs after CreateExercises, so every item is a freshly built exercise.
    ''' </summary>
    Public Sub CreateStructure()
        For Each ex As Exercise In Me.Items
            ex.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Format and numbering are applied first, then hidden-value label widths, then answer line
    ''' options. Dimensions are calculated last, once every exercise has its widths and options set.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim ex As PercentAdvancedExercise
        ' Computed once for the whole set and given to every exercise.
        Dim cAlign As Integer = AcquireCurrencyAlignmentFactor()
        For Each ex In Me.Items
            ex.CurrencyAlignmentFactor = cAlign
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetHiddenValueLabelWidths()
        For Each ex In Me.Items
            ex.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
        For Each ex In Me.Items
            ex.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' First pass finds the widest percent, number and answer label across all exercises. Second
    ''' pass gives each exercise only the width for the part it hides, so hidden blanks of the same
    ''' kind share one width.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()

        Dim ex As PercentAdvancedExercise
        Dim percentWidth, numberWidth, answerWidth, width As Integer
        For Each ex In Me.Items
            width = ex.AcquirePercentLabelWidth()
            If width > percentWidth Then percentWidth = width
            width = ex.AcquireNumberLabelWidth()
            If width > numberWidth Then numberWidth = width
            width = ex.AcquireAnswerLabelWidth()
            If width > answerWidth Then answerWidth = width
        Next

        ' An exercise whose hidden value matches none of the three cases gets no width set.
        For Each ex In Me.Items
            Select Case ex.AcquireHiddenValue
                Case PercentAdvancedHiddenValueType.Percent
                    ex.SetPercentLabelWidth(percentWidth)
                Case PercentAdvancedHiddenValueType.Number
                    ex.SetNumberLabelWidth(numberWidth)
                Case PercentAdvancedHiddenValueType.Answer
                    ex.SetAnswerLabelWidth(answerWidth)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Both collections are reordered with one shared permutation, so value set i still backs
    ''' exercise i afterwards.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim pavcs As New TCollection(Of PercentAdvancedValueSet)
        Dim exs As New ItemCollection()
        ' For a count of 0 the loops below do nothing and both collections end up empty.
        Dim ris As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            pavcs.Add(ValueSets(ris(i)))
            exs.Add(Me.Items(ris(i)))
        Next
        ' The reordered copies are taken first, because indexing into the old collections must
        ' finish before they are cleared.
        ValueSets.Clear()
        Me.Items.Clear()
        For Each pavc As PercentAdvancedValueSet In pavcs
            ValueSets.Add(pavc)
        Next
        For Each ex As Exercise In exs
            Me.Items.Add(ex)
        Next
    End Sub

    ''' <summary>
    ''' Writes this set's own properties, then the base class properties, then every value set
    ''' inside a ValueSets element. ReadElement expects the same nesting.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Main node.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Properties of this class.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Properties of base class.
        writer = MyBase.WriteElement(writer)

        'Value Sets collection of this class.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each ces As PercentAdvancedValueSet In ValueSets
            writer = ces.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets.

        ' Closes the main element opened at the start, after ValueSets has been closed.
        writer.WriteEndElement() 'ElementName.

        Return writer

    End Function

    ''' <summary>
    ''' Writes settings only: no value sets, unlike WriteElement.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Properties of this class.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Properties of base class.
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads the settings, then the base class data, then the saved value sets. The value sets are
    ''' appended to ValueSets rather than replacing its contents.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Return

        'Properties of this class.
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        'Properties and methods of base class.
        MyBase.ReadElement(iterator)

        'Value Sets collection of this class.
        Dim se As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves to the first ValueSets element found among the descendants.
        se.MoveNext()
        ' Each child element of ValueSets is one saved value set.
        se = se.Current.SelectChildren(XPathNodeType.Element)
        If se.Count > 0 Then
            While se.MoveNext()
                ' A value set's own child elements are passed to ReadXml, so each set reads only
                ' its own fields.
                Dim ces As New PercentAdvancedValueSet
                Dim ex As XPathNodeIterator = se.Current.SelectChildren(XPathNodeType.Element)
                ces.ReadXml(ex)
                ValueSets.Add(ces)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Mirror of WriteOptions: reads settings without touching ValueSets.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Return

        'Properties of this class.
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        'Properties of base class.
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is a PercentAdvancedExercise and its editor reports a
    ''' change. Any other item, or a cancelled edit, returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim ex As PercentAdvancedExercise = TryCast(item, PercentAdvancedExercise)
                If ex IsNot Nothing Then
                    If ex.Edit() Then
                        ' Uses ExerciseIndex to replace this exercise's entry in the answer bank
                        ' with its new solution text.
                        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone would leave both objects sharing one value set collection.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim c As PercentAdvanced = CType(MemberwiseClone(), PercentAdvanced)
        ' Gives the copy its own collection, so adding to or clearing one set's ValueSets leaves
        ' the other's alone.
        c._valueSets = CType(ValueSets.Clone, TCollection(Of PercentAdvancedValueSet))
        ' The base class then completes the copy of its own state on the same object.
        c = CType(MyBase.Clone(c), PercentAdvanced)
        Return c
    End Function

End Class
