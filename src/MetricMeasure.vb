' Builds a worksheet exercise set of metric conversions across length, mass and capacity units.
' The constructor builds a fixed three-category unit tree, and EditElement1 lets the user tick
' categories and units in it. ExerciseSetGenerate runs a fixed pipeline: it sets the litre symbol
' case, draws random values and unit pairs into ValueSets, calculates each solution, wraps each
' value set in an exercise, and builds the exercise structures. ValueSets and Items stay parallel
' by index through generation, shuffling and editing. The XML methods save and restore the
' settings, the unit tree and the value sets, and SetupAfterOpen rebuilds the exercises from value
' sets that were read back.
Imports System.ComponentModel
Imports System.Drawing
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Holds one exercise per value set: entry n of ValueSets belongs to entry n of Items, and every
''' method that reorders or rebuilds one list does the same to the other.
''' </summary>
Public Class MetricMeasure
    Inherits ExerciseSet
#Region " Private Members "
    ''' <summary>
    ''' One value set per generated exercise, in the same order as Items. CreateExercises wraps
    ''' entry n in exercise n, and Shuffle moves both lists with one permutation so that pairing
    ''' holds.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of MetricMeasureValueSet)
    ''' <summary>
    ''' Backs the "Units of Measure" grid row, which shows a button. The actual selection lives in
    ''' the Checked flags of Measures, not in this string.
    ''' </summary>
    Private _selectMeasures As String = String.Empty
    ''' <summary>
    ''' Three categories in Length, Mass, Capacity order, built by LoadMeasures. ChangeLitreFormat,
    ''' EditElement1, ReadElement and Clone all address categories and units by position, so this
    ''' order and the unit order inside each category must not change.
    ''' </summary>
    Private _measures As New MyCollections.TCollection(Of MetricMeasuresCategory)
    ''' <summary>
    ''' The defaults 10 and 99 give two-digit values. The grid validator limits both ends to 1
    ''' through 9,999,999.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' Kept as text because the grid edits it with EditorDecimals. GenerateNewData passes it as it
    ''' stands to Utilities.AcquireDecimalMultipliers.
    ''' </summary>
    Private _decimals As String = CStr(0)
    Private _round As Boolean
    ''' <summary>
    ''' Mixed makes GetUnitPairs choose small-to-large or large-to-small afresh for each pair, so
    ''' one worksheet can mix both.
    ''' </summary>
    Private _conversionDirection As MetricConversionDirectionEnumeration = MetricConversionDirectionEnumeration.Mixed
    ''' <summary>
    ''' Read only in RefreshStructure, which is why its grid row carries the Refresh tag instead of
    ''' ExerciseSetGenerate.
    ''' </summary>
    Private _showAnswerUnits As Boolean = True
    ''' <summary>
    ''' Applied to the capacity units by ChangeLitreFormat at the start of each generation, before
    ''' any symbols are copied into value sets.
    ''' </summary>
    Private _literFormat As MetricLiterFormatEnumeration = MetricLiterFormatEnumeration.Uppercase
#End Region
#Region " Public Properties "
    ''' <summary>The value sets of the exercises.</summary>
    ''' <value>TCollection(Of MetricMeasureValueSet)</value>
    ''' <returns>TCollection(Of MetricMeasureValueSet)</returns>
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MetricMeasureValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <value>String</value>
    ''' <returns>String</returns>
    <TypeConverter(GetType(TypeConverters.ConverterGeneric))>
    Public Property SelectMeasures() As String
        Get
            Return _selectMeasures
        End Get
        Set(ByVal value As String)
            value = String.Empty
            _selectMeasures = value
        End Set
    End Property
    ''' <summary>A collection of the available units of measure. This is used to create the tree used to select the unit of measure.</summary>
    ''' <value>TCollection(Of MetricMeasuresCategory)</value>
    ''' <returns>TCollection(Of MetricMeasuresCategory)</returns>
    Public ReadOnly Property Measures() As MyCollections.TCollection(Of MetricMeasuresCategory)
        Get
            Return _measures
        End Get
    End Property
    ''' <summary>Sets the high end of the value range.</summary>
    ''' <value>Long</value>
    ''' <returns>Long</returns>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)>
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            ' No check against RangeLow is made here. GenerateNewData runs the low end through
            ' Utilities.CheckMinValue against the high end before drawing values.
            _rangeHigh = value
        End Set
    End Property
    ''' <summary>Sets the low end of the value range.</summary>
    ''' <value>Long</value>
    ''' <returns>Long</returns>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)>
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property
    ''' <summary>Determines the distribution of numbers within the specified range.</summary>
    ''' <value>DistributionEnumeration</value>
    ''' <returns>DistributionEnumeration</returns>
    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    ''' <summary>Determines the number of decimal places in each number.</summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    <Browsable(True)>
    <TypeConverter(GetType(TypeConverters.ConverterGeneric))>
    <Editor(GetType(Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property
    ''' <summary>Determines whether numbers are rounded down to highest value.</summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property
    ''' <summary>Determines the direction of the conversion.</summary>
    ''' <value>MetricConversionDirectionEnumeration</value>
    ''' <returns>MetricConversionDirectionEnumeration</returns>
    <Browsable(True)>
    <PropertyValueDisplayedAs("Small to Large", "Small to Largest", "Large to Small", "Large to Smallest", "Mixed")>
    Public Property ConversionDirection() As MetricConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(ByVal value As MetricConversionDirectionEnumeration)
            _conversionDirection = value
        End Set
    End Property
    ''' <summary>Display units for answers.</summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property ShowAnswerUnits() As Boolean
        Get
            Return _showAnswerUnits
        End Get
        Set(ByVal value As Boolean)
            _showAnswerUnits = value
        End Set
    End Property
    ''' <summary>Display unit of liter as 'l' instead of 'L'.</summary>
    ''' <value>MetricLiterFormatEnumeration</value>
    ''' <returns>MetricLiterFormatEnumeration</returns>
    <Browsable(True)>
    <PropertyValueDisplayedAs("Lowercase", "Uppercase")>
    Public Property LiterFormat() As MetricLiterFormatEnumeration
        Get
            Return _literFormat
        End Get
        Set(ByVal value As MetricLiterFormatEnumeration)
            _literFormat = value
        End Set
    End Property
#End Region
    ''' <summary>Organizes and names the properties.</summary>
    ''' <param name="propGrid">VisualHint.SmartPropertyGrid.PropertyGrid</param>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        ' Fails at once on a missing grid, before any row is appended.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEntry As PropertyEnumerator = Nothing
        Dim propItem As PropertyEnumerator = Nothing

        ' The base rows come first. Every row below is appended under the entry returned here, and
        ' GetFinalProperties runs after them, so this call order fixes the row order shown in the
        ' grid.
        propEntry = GetInitialProperties(propGrid)

        'General
        propItem = propGrid.AppendProperty(propEntry, PropertyIdEnumeration.ButtonEditElement1, "Units of Measure", Me, "SelectMeasures", "")
        propItem.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propItem.Property.ImageIndex = 0
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem.Property.Comment = "Selects the active metric units."
        'Validator parameters.
        Dim validator As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        propItem = propGrid.AppendProperty(propEntry, 1, "Range High", Me, "RangeHigh", "")
        propItem.Property.Comment = "Sets the high end of the value range. Valid values: " & validator
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem = propGrid.AppendProperty(propEntry, 1, "Range Low", Me, "RangeLow", "")
        propItem.Property.Comment = "Sets the low end of the value range. Valid values: " & validator
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem = propGrid.AppendProperty(propEntry, 3, "Distribution", Me, "Distribution", "")
        propItem.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propItem.Property.Value.Look = New PropertyRadioButtonLook
        ' One height unit per displayed value, so the two names from PropertyValueDisplayedAs
        ' ("Normal", "Balanced") give the radio list two rows.
        propItem.Property.HeightMultiplier = propItem.Property.Value.GetDisplayedValues.Length
        propItem.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem = propGrid.AppendProperty(propEntry, 8001, "Decimals", Me, "Decimals", "")
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem.Property.Comment = "Sets the number of decimal places in each number."
        propItem = propGrid.AppendProperty(propEntry, 2, "Round", Me, "Round", "")
        propItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propItem.Property.Value.Look = New PropertyCheckboxLook
        propItem.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem = propGrid.AppendProperty(propEntry, 3, "Conversion Direction", Me, "ConversionDirection", "")
        propItem.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propItem.Property.Value.Look = New PropertyRadioButtonLook
        ' The five displayed directions give this radio list a height multiplier of five.
        propItem.Property.HeightMultiplier = propItem.Property.Value.GetDisplayedValues.Length
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem.Property.Comment = "Sets the direction of the conversion."
        propItem = propGrid.AppendProperty(propEntry, 2, "Show Answer Unit Symbols", Me, "ShowAnswerUnits", "")
        propItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propItem.Property.Value.Look = New PropertyCheckboxLook
        propItem.Property.Comment = "Determines whether the unit symbols are shown for the answers."
        ' Tagged Refresh, unlike the other rows, because the flag only feeds
        ' RefreshStructureFormat and needs no new values.
        propItem.Property.Tag = PropertyTagEnumeration.Refresh
        propItem = propGrid.AppendProperty(propEntry, 3, "Liter Symbol Format", Me, "LiterFormat", "")
        propItem.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propItem.Property.Value.Look = New PropertyRadioButtonLook
        ' LiterFormat has two displayed values, so this list is two rows high.
        propItem.Property.HeightMultiplier = propItem.Property.Value.GetDisplayedValues.Length
        propItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propItem.Property.Comment = "Sets the case of the symbol for liter."

        GetFinalProperties(propGrid)
    End Sub
#Region " Constructor/Destructor "
    ''' <summary>Initializes a new instance of the <see cref="MetricMeasure"/> class.</summary>
    Public Sub New()
        ElementName = "MetricMeasure"
        Name = "Metric Weights and Measures"
        Instructions.Text = "Convert the given measures to new units."
        Title.Text = Me.Name
        ' EditItem writes into AnswerBank after an exercise is edited.
        HasAnswerBank = True

        ' Builds the default unit tree. Only Length, with mm and cm, starts checked, so a fresh
        ' set converts between those two units only; under Mixed each pair is mm to cm or cm to
        ' mm.
        LoadMeasures()
    End Sub
    ''' <summary>Creates the tree of conversion categories and units.</summary>
    Private Sub LoadMeasures()
        ' Units go into each category in ascending size. GetUnitPair decides smaller and larger
        ' from list position, so adding a unit out of order would produce reversed conversions.
        Dim temp As MetricMeasuresCategory
        Dim unit As MetricMeasuresUnit

        'Length
        temp = New MetricMeasuresCategory
        'The order is important!
        temp.Name = "Length"
        ' Only this category and its first two units default to checked. Every other category and
        ' unit starts unselected.
        temp.Checked = True
        unit = New MetricMeasuresUnit
        unit.Name = "mm (millimetre)"
        unit.Abbreviation = "mm"
        unit.Checked = True
        ' Levels rise by one for each tenfold step, from mm at 0 up to km at 6.
        unit.Level = 0
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "cm (centimetre)"
        unit.Abbreviation = "cm"
        unit.Checked = True
        unit.Level = 1
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "dm (decimetre)"
        unit.Abbreviation = "dm"
        unit.Level = 2
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "m (metre)"
        unit.Abbreviation = "m"
        unit.Level = 3
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "dam (decametre)"
        unit.Abbreviation = "dam"
        unit.Level = 4
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "hm (hectometre)"
        unit.Abbreviation = "hm"
        unit.Level = 5
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "km (kilometre)"
        unit.Abbreviation = "km"
        unit.Level = 6
        temp.Units.Add(unit)
        ' Added first, so Length is Measures item 0.
        Measures.Add(temp)

        'Mass
        temp = New MetricMeasuresCategory
        'The order is important!
        temp.Name = "Mass"
        ' No Checked flag is set for Mass or its units, so the category contributes no pairs until
        ' the user selects it.
        unit = New MetricMeasuresUnit
        unit.Name = "mg (milligram)"
        unit.Abbreviation = "mg"
        unit.Level = 0
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "cg (centigram)"
        unit.Abbreviation = "cg"
        unit.Level = 1
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "dg (decigram)"
        unit.Abbreviation = "dg"
        unit.Level = 2
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "g (gram)"
        unit.Abbreviation = "g"
        unit.Level = 3
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "dag (decagram)"
        unit.Abbreviation = "dag"
        unit.Level = 4
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "hg (hectogram)"
        unit.Abbreviation = "hg"
        unit.Level = 5
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "kg (kilogram)"
        unit.Abbreviation = "kg"
        unit.Level = 6
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "t (tonne)"
        unit.Abbreviation = "t"
        ' The tonne sits at 9, three above kg at 6, matching 1 t = 1000 kg. It stays last in the
        ' list, so list order still runs from smallest to largest.
        unit.Level = 9
        temp.Units.Add(unit)
        ' Added second, so Mass is Measures item 1.
        Measures.Add(temp)

        'Capacity
        temp = New MetricMeasuresCategory
        'The order is important!
        temp.Name = "Capacity"
        ' Capacity units start with uppercase L symbols. ChangeLitreFormat later rewrites units 0
        ' to 6 of Measures item 2 to match LiterFormat.
        unit = New MetricMeasuresUnit
        unit.Name = "mL (millilitre)"
        unit.Abbreviation = "mL"
        unit.Level = 0
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "cL (centilitre)"
        unit.Abbreviation = "cL"
        unit.Level = 1
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "dL (decilitre)"
        unit.Abbreviation = "dL"
        unit.Level = 2
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "L (litre)"
        unit.Abbreviation = "L"
        unit.Level = 3
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "daL (decalitre)"
        unit.Abbreviation = "daL"
        unit.Level = 4
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "hL (hectolitre)"
        unit.Abbreviation = "hL"
        unit.Level = 5
        temp.Units.Add(unit)
        unit = New MetricMeasuresUnit
        unit.Name = "kL (kilolitre)"
        unit.Abbreviation = "kL"
        unit.Level = 6
        temp.Units.Add(unit)
        ' Added third, so Capacity is Measures item 2, the index ChangeLitreFormat relies on.
        Measures.Add(temp)
    End Sub
#End Region
#Region " Public Methods "
    ''' <summary>Sets settings and creates new exercise set.</summary>
    Public Overrides Sub ExerciseSetGenerate()
        'Set the liter format
        ChangeLitreFormat()
        'Generate new data
        GenerateNewData()
        'Set solutions
        SetSolutions()
        'Create the exercises
        CreateExercises()
        'Create the structure
        CreateStructure()
        ' The steps above follow a fixed order. Litre symbols are set before GetSelectedUnits
        ' copies abbreviations into pairs. Solutions are calculated before exercises wrap the
        ' value sets. Exercises exist before CreateStructure walks Items. The base generation runs
        ' last, after all of these.
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>Sets formatted values after opening.</summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        'Set the formatted values
        SetFormattedValues()
        ' Value sets loaded from XML are only formatted, not regenerated, so an opened worksheet
        ' keeps its numbers. Exercises and structures are then rebuilt from those sets.
        CreateExercises()
        'Create the structure
        CreateStructure()
        'Refresh the structure (style, worksheet, pages)
        RefreshStructure()
        ' The base setup receives the width only after the exercises are built and refreshed.
        MyBase.SetupAfterOpen(width)
    End Sub
    ''' <summary>Refreshes the exercise set and the structure of its exercises.</summary>
    Public Overrides Sub Refresh()
        ' The base refresh runs first, and RefreshStructure then reapplies fonts, colours, answer
        ' lines and widths to every exercise.
        MyBase.Refresh()
        'Refresh the structure (worksheet, pages)
        RefreshStructure()
    End Sub
    ''' <summary>Changes the number and nature of exercises.</summary>
    ''' <remarks>This method is called when exercise set changes values and we need to update the answer section, labels.</remarks>
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>Generates new data object values.</summary>
    Public Overrides Sub GenerateNewData()
        Dim range As Long
        Dim multipliers() As Decimal
        Dim newValueSet As MetricMeasureValueSet
        Dim value As Decimal
        ' Local copies of the range, so the adjustment by CheckMinValue below never writes back
        ' into RangeLow.
        Dim low As Long = Me.RangeLow
        Dim high As Long = Me.RangeHigh
        Dim pair As MetricUnitPair

        ' Counts attempts for the current exercise. After 1000 failed attempts a duplicate is
        ' accepted.
        Dim counter As Integer
        ' Starts False and stays so for the first exercise, because the check loop below does not
        ' run when n is 0.
        Dim duplicate As Boolean
        Dim pairs As MyCollections.TCollection(Of MetricUnitPair)

        'Set the multipliers.
        multipliers = Utilities.AcquireDecimalMultipliers(Decimals, 100)
        'Set the collection of unit pairs
        pairs = GetUnitPairs()
        'Check the range.
        low = Utilities.CheckMinValue(low, high)
        'Set the range parameters.
        Dim digitRanges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
        'Initialize the collection of metric measure value sets.
        Me.ValueSets.Clear()
        'Initialize the duplicate count.
        DuplicateCount = 0
        'Begin adding exercises.
        For n As Integer = 0 To Me.NumberOfExercises - 1
            ' Reset for each exercise, so every exercise gets up to 1001 attempts. Attempts 0 to
            ' 999 can only add a unique set, and attempt 1000 adds whatever it drew.
            counter = 0
            ' Each pass draws a whole new candidate: value, multiplier and unit pair. Exactly one
            ' value set is added per exercise, either through Exit Do or on the last attempt, so
            ' ValueSets ends with NumberOfExercises entries.
            Do
                'Get a new value within range.
                range = Utilities.GetRandomLong(low, high, Distribution, digitRanges)
                'Format the value.
                If Round Then range = Utilities.RoundToHighestValue(range)
                'Calculate a new value with decimals.
                value = range * multipliers(Utilities.GetRandomCounter100)
                'Retrieve a random unit pair.
                pair = pairs(Utilities.GetRandomCounter100)
                'Verify that this is not already used by checking it against previously added value sets.
                For iNewValueSet As Integer = 0 To n - 1
                    ' A candidate counts as a duplicate only if its value and both symbols match
                    ' an earlier set. For example, 4.5 mm to cm drawn twice matches, but 4.5 mm to
                    ' m does not. Indexes 0 to n-1 exist because each earlier exercise added
                    ' exactly one set.
                    If value = Me.ValueSets(iNewValueSet).OriginalUnit.Value _
                       And pair.OriginalUnit.Abbreviation = Me.ValueSets(iNewValueSet).OriginalUnit.Abbreviation _
                       And pair.ConvertedUnit.Abbreviation = Me.ValueSets(iNewValueSet).ConvertedUnit.Abbreviation Then
                        ' One match is enough, so the scan stops at the first one.
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If duplicate = False Then
                    newValueSet = New MetricMeasureValueSet()
                    ' Only the value, symbols and levels are set here. The solution is left to
                    ' SetSolutions, which calls CalculateSolution on each set.
                    newValueSet.OriginalUnit.Value = value
                    newValueSet.OriginalUnit.Abbreviation = pair.OriginalUnit.Abbreviation
                    newValueSet.OriginalUnit.Level = pair.OriginalUnit.Level
                    newValueSet.ConvertedUnit.Abbreviation = pair.ConvertedUnit.Abbreviation
                    newValueSet.ConvertedUnit.Level = pair.ConvertedUnit.Level
                    Me.ValueSets.Add(newValueSet)
                    Exit Do
                Else
                    ' On the last allowed attempt the duplicate is kept so that the exercise count
                    ' is still met, and DuplicateCount records it for the warning below.
                    If counter = 1000 Then
                        newValueSet = New MetricMeasureValueSet()
                        newValueSet.OriginalUnit.Value = value
                        newValueSet.OriginalUnit.Abbreviation = pair.OriginalUnit.Abbreviation
                        newValueSet.OriginalUnit.Level = pair.OriginalUnit.Level
                        newValueSet.ConvertedUnit.Abbreviation = pair.ConvertedUnit.Abbreviation
                        newValueSet.ConvertedUnit.Level = pair.ConvertedUnit.Level
                        Me.ValueSets.Add(newValueSet)
                        DuplicateCount += 1
                    End If
                End If
                ' Incrementing after a kept duplicate makes counter 1001, which ends the loop.
                counter += 1
            Loop Until counter > 1000
        Next
        'If duplicates exist then notify the user.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>Analyzes the active measurements and returns a collection of metric units.</summary>
    ''' <returns>TCollection(Of MetricUnitPair)</returns>
    Private Function GetUnitPairs() As MyCollections.TCollection(Of MetricUnitPair)
        ' Returns 100 pairs whenever any unit is selected. GenerateNewData then picks one of them
        ' at random for each candidate.
        Dim units As New MyCollections.TCollection(Of MetricUnitPair)
        Dim pair As MetricUnitPair
        Dim direction As Integer
        Dim totalCount As Integer
        Dim counter As Integer
        Dim length, mass, capacity As MyCollections.TCollection(Of MetricMeasuresUnit)

        ' Each list holds only the checked units of a checked category, in ascending order. An
        ' unchecked category yields an empty list.
        length = GetSelectedUnits(MetricCategoryEnumeration.Length)
        mass = GetSelectedUnits(MetricCategoryEnumeration.Mass)
        capacity = GetSelectedUnits(MetricCategoryEnumeration.Capacity)
        ' With nothing selected anywhere, 100 blank pairs are returned, with empty symbols and
        ' level 1, so GenerateNewData still has entries to pick from.
        If length.Count = 0 And mass.Count = 0 And capacity.Count = 0 Then
            For n As Integer = 0 To 99
                'Get a unit pair.
                pair = New MetricUnitPair
                pair = GetEmptyUnitPair()
                'Add the unit pair.
                units.Add(pair)
            Next
            'Return the items for the 'any' selection.
            Return units
        End If

        ' Counts pairs actually added. A draw that lands on an empty category adds nothing, so the
        ' number of draws can exceed 100.
        Do Until counter = 100
            'Retrieve the conversion direction based on the enumeration provided in the 'ConversionDirection' property.
            Select Case ConversionDirection
                ' Directions 0 and 1 make the original the smaller unit, and 2 and 3 make it the
                ' larger one, as GetUnitPair reads them.
                Case MetricConversionDirectionEnumeration.SmallToLarge : direction = 0
                Case MetricConversionDirectionEnumeration.SmallToLargest : direction = 1
                Case MetricConversionDirectionEnumeration.LargeToSmall : direction = 2
                Case MetricConversionDirectionEnumeration.LargeToSmallest : direction = 3
                ' Mixed is resolved for each pair and only ever chooses 0 or 2, never the
                ' "largest" or "smallest" variants.
                Case MetricConversionDirectionEnumeration.Mixed
                    If FormWorkspace.MyRandom.Next(2) = 0 Then direction = 0 Else direction = 2
            End Select
            'Get a unit pair.
            pair = New MetricUnitPair
            'Get the size of the applicable unit pair.
            Select Case FormWorkspace.MyRandom.Next(3)
                ' Each draw picks one of three categories. A draw for an empty category is simply
                ' repeated, so with only Mass selected about two in three draws add nothing.
                Case 0
                    If length IsNot Nothing AndAlso length.Count > 0 Then
                        'Get a unit pair.
                        pair = New MetricUnitPair
                        pair = GetUnitPair(direction, length)
                        'Add the unit pair.
                        units.Add(pair)
                        counter += 1
                    End If
                Case 1
                    If mass IsNot Nothing AndAlso mass.Count > 0 Then
                        'Get a unit pair.
                        pair = New MetricUnitPair
                        pair = GetUnitPair(direction, mass)
                        'Add the unit pair.
                        units.Add(pair)
                        counter += 1
                    End If
                Case 2
                    If capacity IsNot Nothing AndAlso capacity.Count > 0 Then
                        'Get a unit pair.
                        pair = New MetricUnitPair
                        pair = GetUnitPair(direction, capacity)
                        'Add the unit pair.
                        units.Add(pair)
                        counter += 1
                    End If
            End Select
            ' Caps the loop at 10000 draws, whether or not 100 pairs have been added.
            totalCount += 1
            If totalCount = 10000 Then Exit Do
        Loop
        Return units
    End Function
    ''' <summary>Retrieve the units of a specific category.</summary>
    ''' <param name="categoryName">MetricCategoryEnumeration specifying the category.</param>
    ''' <returns>TCollection(Of MetricMeasuresUnit)</returns>
    Private Function GetSelectedUnits(ByVal categoryName As MetricCategoryEnumeration) As MyCollections.TCollection(Of MetricMeasuresUnit)
        ' Returns new unit objects that copy only Abbreviation and Level, in the category's list
        ' order. Later changes to Measures do not reach them.
        Dim selectedUnits As New MyCollections.TCollection(Of MetricMeasuresUnit)
        Dim newUnit As MetricMeasuresUnit

        For Each category As MetricMeasuresCategory In Measures
            'Flow is important!
            If category.Name = categoryName.ToString Then
                ' An unchecked category contributes nothing, even if some of its units are still
                ' checked.
                If category.Checked Then
                    For Each unit As MetricMeasuresUnit In category.Units
                        If unit.Checked Then
                            newUnit = New MetricMeasuresUnit
                            newUnit.Abbreviation = unit.Abbreviation
                            newUnit.Level = unit.Level
                            selectedUnits.Add(newUnit)
                        End If
                    Next
                End If
            End If
        Next
        Return selectedUnits
    End Function
    ''' <summary>Retrieves a metric pair based on the direction of conversion.</summary>
    ''' <param name="direction">Integer variable specifying the direction.</param>
    ''' <param name="units">Collection of metric measure units.</param>
    ''' <returns>MetricUnitPair</returns>
    Private Function GetUnitPair(ByVal direction As Integer, ByVal units As MyCollections.TCollection(Of MetricMeasuresUnit)) As MetricUnitPair
        Dim limiter As Integer
        Dim range As Integer
        ' Smaller and larger mean earlier and later list position, not Level. Directions 0 and 1
        ' put the original first, and 2 and 3 put the converted unit first.
        Dim unitPair As New MetricUnitPair()

        Select Case direction
            Case 0
                Select Case units.Count
                    ' A single selected unit pairs with itself, so the conversion has the same
                    ' symbol on both sides.
                    Case 1
                        unitPair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(0).Level
                    ' With two units the pair is fixed: first to second here, and second to first
                    ' for directions 2 and 3.
                    Case 2
                        unitPair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units.Item(1).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(1).Level
                    Case Else
                        ' The original can never be the last unit, and the converted unit is drawn
                        ' from after it. Example: with mm, cm and m, limiter comes from Next(2);
                        ' limiter 1 (cm) gives range from Next(2, 3), so the pair is cm to m.
                        limiter = FormWorkspace.MyRandom.Next(units.Count - 1)
                        unitPair.OriginalUnit.Abbreviation = units.Item(limiter).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(limiter).Level
                        range = FormWorkspace.MyRandom.Next(limiter + 1, units.Count)
                        unitPair.ConvertedUnit.Abbreviation = units.Item(range).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(range).Level
                End Select
            Case 1
                Select Case units.Count
                    Case 1
                        unitPair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(0).Level
                    Case 2
                        unitPair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units.Item(1).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(1).Level
                    Case Else
                        ' Same draw of the original as direction 0, but the converted unit is
                        ' always the last, largest selected unit.
                        limiter = FormWorkspace.MyRandom.Next(units.Count - 1)
                        unitPair.OriginalUnit.Abbreviation = units.Item(limiter).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(limiter).Level
                        range = units.Count - 1
                        unitPair.ConvertedUnit.Abbreviation = units.Item(range).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(range).Level
                End Select
            Case 2
                Select Case units.Count
                    Case 1
                        unitPair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(0).Level
                        unitPair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(0).Level
                    Case 2
                        unitPair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(0).Level
                        unitPair.OriginalUnit.Abbreviation = units.Item(1).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(1).Level
                    Case Else
                        ' Mirror of direction 0: the converted unit takes the earlier position and
                        ' the original a later one, so the conversion runs from larger to smaller.
                        limiter = FormWorkspace.MyRandom.Next(units.Count - 1)
                        unitPair.ConvertedUnit.Abbreviation = units.Item(limiter).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(limiter).Level
                        range = FormWorkspace.MyRandom.Next(limiter + 1, units.Count)
                        unitPair.OriginalUnit.Abbreviation = units.Item(range).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(range).Level
                End Select
            Case 3
                Select Case units.Count
                    Case 1
                        unitPair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(0).Level
                        unitPair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(0).Level
                    Case 2
                        unitPair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(0).Level
                        unitPair.OriginalUnit.Abbreviation = units.Item(1).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(1).Level
                    Case Else
                        ' The converted unit is pinned to the first, smallest selected unit, and
                        ' the original is drawn from the rest. With mm, cm and m this gives cm to
                        ' mm or m to mm.
                        limiter = 0
                        unitPair.ConvertedUnit.Abbreviation = units.Item(limiter).Abbreviation
                        unitPair.ConvertedUnit.Level = units.Item(limiter).Level
                        range = FormWorkspace.MyRandom.Next(limiter + 1, units.Count)
                        unitPair.OriginalUnit.Abbreviation = units.Item(range).Abbreviation
                        unitPair.OriginalUnit.Level = units.Item(range).Level
                End Select
        End Select
        Return unitPair
    End Function
    ''' <summary>Retrieves an unassigned metric unit pair.</summary>
    ''' <returns>MetricUnitPair</returns>
    Private Shared Function GetEmptyUnitPair() As MetricUnitPair
        Dim unitPair As New MetricUnitPair()
        unitPair.OriginalUnit.Abbreviation = String.Empty
        ' Blank symbols with level 1 on both sides. These pairs are used only when no unit is
        ' selected at all.
        unitPair.OriginalUnit.Level = 1
        unitPair.ConvertedUnit.Abbreviation = String.Empty
        unitPair.ConvertedUnit.Level = 1
        Return unitPair
    End Function
    ''' <summary>Calculates solutions of all exercises.</summary>
    Private Sub SetSolutions()
        ' Runs right after GenerateNewData in ExerciseSetGenerate, so every value set has its
        ' solution before exercises are built from it.
        For Each valueSet As MetricMeasureValueSet In Me.ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub
    ''' <summary>Formats the values of all exercises based on visibility settings.</summary>
    Private Sub SetFormattedValues()
        ' Used after opening, when the value sets came from XML and were not regenerated.
        For Each valueSet As MetricMeasureValueSet In Me.ValueSets
            valueSet.FormatValues()
        Next
    End Sub
    ''' <summary>Creates exercises for this exercise set.</summary>
    Public Sub CreateExercises()
        ' Rebuilt from scratch, so Items holds exactly one exercise per value set, with
        ' ExerciseIndex equal to its position. EditItem later uses that index for the answer bank.
        Me.Items.Clear()
        For iItem As Integer = 0 To Me.ValueSets.Count - 1
            Dim item As New MetricMeasureExercise(Me.ValueSets.Item(iItem))
            item.ExerciseIndex = iItem
            Me.Items.Add(item)
        Next
    End Sub
    ''' <summary>Creates the structure of all items.</summary>
    Public Sub CreateStructure()
        For Each item As Exercise In Me.Items
            item.CreateStructure()
        Next
    End Sub
    ''' <summary>Refreshes appearance and worksheet size.</summary>
    Public Sub RefreshStructure()
        ' Items is walked as MetricMeasureExercise. CreateExercises adds only that type.
        Dim item As MetricMeasureExercise
        Dim maxwidth As Integer
        'Set the structure and number.
        For Each item In Me.Items
            ' ShowAnswerUnits takes effect here, not during generation, so toggling it only needs
            ' a refresh.
            item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ShowAnswerUnits)
            item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetAnswerLines()
        'Set the dimensions.
        For Each item In Me.Items
            item.CalculateDimensions()
        Next
        'Assess and set the maximum width.
        For Each item In Me.Items
            ' OuterWidth is read only after every CalculateDimensions call above. Example: outer
            ' widths 120, 150 and 135 give every exercise a MaxWidth of 150.
            If maxwidth < item.OuterWidth Then maxwidth = item.OuterWidth
        Next
        'Set the maximum width.
        For Each item In Me.Items
            item.MaxWidth = maxwidth
        Next
    End Sub
    ''' <summary>Sets and resets the answer line lengths based on settings.</summary>
    Public Sub SetAnswerLines()
        ' maxWidth starts at 0, so with no items nothing is set. With label widths 40, 65 and 52,
        ' every answer line becomes 65 wide and the answers line up.
        Dim maxWidth, w As Integer
        Dim exe As Exercise
        'Set the width of the answer.
        For Each item As Exercise In Me.Items
            w = item.AcquireAnswerLabelWidth
            If w > maxWidth Then
                maxWidth = w
            End If
        Next
        For Each item As Exercise In Me.Items
            exe = item
            exe.AnswerLineWidth = maxWidth
            'Set the answer line.
            exe.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>Sets the case of the liter symbols.</summary>
    Private Sub ChangeLitreFormat()
        ' Capacity is found at position 2, and its units at 0 to 6, in the order LoadMeasures
        ' added them. Name and Abbreviation are both rewritten so they agree. Any value other than
        ' Lowercase restores the uppercase symbols.
        Dim category As MetricMeasuresCategory = Me.Measures.Item(2)
        If LiterFormat = MetricLiterFormatEnumeration.Lowercase Then
            category.Units(0).Abbreviation = "ml"
            category.Units(0).Name = "ml (millilitre)"
            category.Units(1).Abbreviation = "cl"
            category.Units(1).Name = "cl (centilitre)"
            category.Units(2).Abbreviation = "dl"
            category.Units(2).Name = "dl (decilitre)"
            category.Units(3).Abbreviation = "l"
            category.Units(3).Name = "l (litre)"
            category.Units(4).Abbreviation = "dal"
            category.Units(4).Name = "dal (decalitre)"
            category.Units(5).Abbreviation = "hl"
            category.Units(5).Name = "hl (hectolitre)"
            category.Units(6).Abbreviation = "kl"
            category.Units(6).Name = "kl (kilolitre)"
        Else
            category.Units(0).Abbreviation = "mL"
            category.Units(0).Name = "mL (millilitre)"
            category.Units(1).Abbreviation = "cL"
            category.Units(1).Name = "cL (centilitre)"
            category.Units(2).Abbreviation = "dL"
            category.Units(2).Name = "dL (decilitre)"
            category.Units(3).Abbreviation = "L"
            category.Units(3).Name = "L (litre)"
            category.Units(4).Abbreviation = "daL"
            category.Units(4).Name = "daL (decalitre)"
            category.Units(5).Abbreviation = "hL"
            category.Units(5).Name = "hL (hectolitre)"
            category.Units(6).Abbreviation = "kL"
            category.Units(6).Name = "kL (kilolitre)"
        End If
    End Sub
    ''' <summary>Rearranges the exercise items.</summary>
    Public Overrides Sub Shuffle()
        'Create collections for temporary storage.
        Dim cloneValueSets As New MyCollections.TCollection(Of MetricMeasureValueSet)
        Dim cloneItems As New ItemCollection
        'Set the shuffle order by acquiring unique random numbers.
        Dim shuffleOrder As MyCollections.TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        'Copy the original items to their new position within the temporary value set and item collections.
        For n As Integer = 0 To Me.ValueSets.Count - 1
            ' The same index from shuffleOrder is used for both lists, so value set n stays paired
            ' with exercise n. For example, order 2, 0, 1 moves the third pair to the front.
            cloneValueSets.Add(Me.ValueSets.Item(shuffleOrder.Item(n)))
            cloneItems.Add(Me.Items.Item(shuffleOrder.Item(n)))
        Next
        'Clear the original value set and item collections.
        Me.ValueSets.Clear()
        ' The originals are cleared only after both temporary lists are complete, because those
        ' lists are filled by reading them.
        Me.Items.Clear()
        'Add the exercises back to their respective collections.
        For Each value As MetricMeasureValueSet In cloneValueSets
            Me.ValueSets.Add(value)
        Next
        For Each item As Exercise In cloneItems
            Me.Items.Add(item)
        Next
    End Sub
#End Region
#Region " Xml Methods "
    ''' <summary>
    ''' Writes one element holding the general properties, the base content, the whole unit tree and
    ''' every value set, in that order. ReadElement finds them again by the Measures and ValueSets
    ''' names.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.worksheet-publisher.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        ' All categories are written, checked or not, so ReadElement can match them back by
        ' position.
        writer.WriteStartElement("Measures", "http://www.worksheet-publisher.example")
        For Each category As MetricMeasuresCategory In Measures
            writer = category.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteStartElement("ValueSets", "http://www.worksheet-publisher.example")
        For Each valueSet As MetricMeasureValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Same as WriteElement, but without the enclosing element and without ValueSets. Only settings
    ''' and the unit tree are saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteStartElement("Measures", "http://www.worksheet-publisher.example")
        For Each category As MetricMeasuresCategory In Measures
            writer = category.WriteXml(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Does nothing when the iterator is Nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)
            Dim iValuesets As System.Xml.XPath.XPathNodeIterator
            Dim iValueset As System.Xml.XPath.XPathNodeIterator
            Dim iItem As System.Xml.XPath.XPathNodeIterator
            Dim valueset As MetricMeasureValueSet
            ' With matchSelf True, SelectDescendants finds the first Measures element at or below
            ' the current node. Its element children are then the saved categories.
            iValuesets = iterator.Current.SelectDescendants("Measures", "http://www.worksheet-publisher.example", True)
            iValuesets.MoveNext()
            iValuesets = iValuesets.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iValuesets.Count > 0 Then
                ' Saved categories are applied by position. Each category in Measures advances the
                ' iterator once and reads the next element, so they must have been written in
                ' LoadMeasures order.
                For Each category As MetricMeasuresCategory In Measures
                    iValuesets.MoveNext()
                    category.ReadMeasuresXml(iValuesets)
                Next
            End If
            'Read the value sets.
            iValueset = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheet-publisher.example", True)
            iValueset.MoveNext()
            iValueset = iValueset.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iValueset.Count > 0 Then
                ' Each value set element's children are handed to a new value set, which is
                ' appended in document order. SetFormattedValues and CreateExercises later rebuild
                ' the display from them.
                Do While iValueset.MoveNext
                    valueset = New MetricMeasureValueSet()
                    iItem = iValueset.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    valueset.ReadXml(iItem)
                    ValueSets.Add(valueset)
                Loop
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads what WriteOptions wrote: the settings and the unit tree, with no value sets.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
            Dim iValuesets As System.Xml.XPath.XPathNodeIterator
            iValuesets = iterator.Current.SelectDescendants("Measures", "http://www.worksheet-publisher.example", True)
            iValuesets.MoveNext()
            iValuesets = iValuesets.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iValuesets.Count > 0 Then
                For Each category As MetricMeasuresCategory In Measures
                    iValuesets.MoveNext()
                    category.ReadMeasuresXml(iValuesets)
                Next
            End If
        End If
    End Sub
#End Region
#Region " Components "
    ''' <summary>Dispatched when a specified item is edited to update the item and its associated data.</summary>
    ''' <param name="item">Item to edit.</param>
    ''' <returns>Boolean</returns>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Rejects items that are not exercises. Nothing passes this test but then fails the cast
        ' below, so the result is False.
        If item IsNot Nothing AndAlso Not item.ItemType = ItemTypeEnumeration.Exercise Then Return False
        Dim exe As MetricMeasureExercise = TryCast(item, MetricMeasureExercise)
        If exe IsNot Nothing Then
            ' Only a confirmed edit updates the answer bank. It writes the exercise's new solution
            ' text at its ExerciseIndex.
            If exe.Edit Then
                'Change the answer.
                AnswerBank.ChangeAnswerBank(exe.ExerciseIndex, exe.AcquireStringSolution)
                'Return the positive value.
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>Launches the selector of the units of measure.</summary>
    Public Overrides Function EditElement1() As Boolean
        ' Using disposes the dialog on every return path, including the early returns inside.
        Using selector As New MetricMeasuresSelector(Me.Measures)
        Dim result As DialogResult = selector.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Dim node As TreeNode
            Dim child As TreeNode
            ' Tree nodes are mapped back by index, so the selector must list categories and units
            ' in Measures order. Only Checked, and IsExpanded for categories, are copied back
            ' before the set is regenerated.
            For t As Integer = 0 To selector.TreeView1.Nodes.Count - 1
                node = selector.TreeView1.Nodes.Item(t)
                Me.Measures.Item(t).Checked = node.Checked
                Me.Measures.Item(t).IsExpanded = node.IsExpanded
                For c As Integer = 0 To node.Nodes.Count - 1
                    child = node.Nodes.Item(c)
                    Me.Measures.Item(t).Units.Item(c).Checked = child.Checked
                Next
            Next
            'Update exercise set.
            Me.ExerciseSetGenerate()
            'Return positive value.
            Return True
        Else
            'Return negative value.
            Return False
        End If
        End Using
    End Function
#End Region
#Region " Clone "
    ''' <summary>Creates a new object that is a copy of the current instance.</summary>
    ''' <returns>Object</returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references. The value-set collection is then replaced
        ' by its own clone, and the unit tree is rebuilt with the same selection and symbols,
        ' so the copy shares neither list. The base Clone sets the remaining references.
        Dim member As MetricMeasure = CType(Me.MemberwiseClone(), MetricMeasure)
        'Create properties.
        member._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of MetricMeasureValueSet))
        ' MemberwiseClone left _measures shared with this instance, and LoadMeasures adds to
        ' Measures. The copy therefore needs a fresh empty list, or the rebuilt categories would
        ' be appended to the shared one.
        member._measures = New MyCollections.TCollection(Of MetricMeasuresCategory)
        member.LoadMeasures()
        ' Both trees come from LoadMeasures, so their indexes line up. Copying Abbreviation and
        ' Name carries a lowercase litre setting over to the copy.
        For t As Integer = 0 To Me.Measures.Count - 1
            member.Measures.Item(t).Checked = Me.Measures.Item(t).Checked
            member.Measures.Item(t).IsExpanded = Me.Measures.Item(t).IsExpanded
            For c As Integer = 0 To Me.Measures.Item(t).Units.Count - 1
                member.Measures.Item(t).Units.Item(c).Checked = Me.Measures.Item(t).Units.Item(c).Checked
                member.Measures.Item(t).Units.Item(c).Abbreviation = Me.Measures.Item(t).Units.Item(c).Abbreviation
                member.Measures.Item(t).Units.Item(c).Name = Me.Measures.Item(t).Units.Item(c).Name
            Next
        Next
        'Set the cloned references.
        member = CType(MyBase.Clone(member), MetricMeasure)
        Return member
    End Function
#End Region
End Class
