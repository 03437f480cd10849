' Builds a worksheet exercise set from random numbers in a configurable range. Each number can be
' scaled to a decimal, and each exercise converts between standard form and the notation selected
' by Task. The numbers live in ValueSets. SetSolutions copies Task into each value set and has it
' compute its solution, CreateExercises wraps each value set in an exercise that records its
' position, and CreateStructure and RefreshStructure build and format those exercises.
' AdjustQuestionsToFitColumnWidth then evens out widths, line counts and line heights across all
' exercises. Settings and value sets are written to XML and read back, and Shuffle reorders
' ValueSets and Items with one shared permutation.
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Versions
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters

Public Class ExpandedNotation
    Inherits ExerciseSet

    ''' <summary>
    ''' One entry per exercise. CreateExercises builds Items in the same order, and Shuffle applies
    ''' one permutation to both, so ValueSets(i) always backs Items(i).
    ''' </summary>
    Private _valueSets As New TCollection(Of ExpandedNotationValueSet)
    ReadOnly Property ValueSets() As TCollection(Of ExpandedNotationValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Must be one of the ten displayed strings. SetDefaultInstructions matches them exactly, so
    ''' any other text leaves the instructions unchanged, and SetSolutions copies the value into
    ''' every value set.
    ''' </summary>
    Private _task As String = "Standard to Words"
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs({"Standard to Words", "Words to Standard", "Standard to Expanded", "Expanded to Standard",
                                                                                       "Standard to Full Expanded", "Full Expanded to Standard",
                                                                                       "Standard to Place Value", "Place Value to Standard",
                                                                                       "Standard to Expanded Exponential", "Expanded Exponential to Standard"})>
    Property Task() As String
        Get
            Return _task
        End Get
        Set(value As String)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator limits both range ends to 1 through 9,999,999,999,999. GenerateNewData
    ''' passes RangeLow through Utilities.CheckMinValue against this value before drawing numbers.
    ''' </summary>
    Private _rangeHigh As Long = 9999
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)>
    Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 10
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)>
    Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs({"Normal", "Balanced"})>
    Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Declared as a String but initialised from the integer 0, which Visual Basic converts to "0".
    ''' GenerateNewData hands it to Utilities.AcquireDecimalMultipliers.
    ''' </summary>
    Private _decimalPlaces As String = 0
    <System.ComponentModel.Browsable(True),
        System.ComponentModel.Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)),
        System.ComponentModel.TypeConverter(GetType(ConverterGeneric))>
    Property DecimalPlaces() As String
        Get
            Return _decimalPlaces
        End Get
        Set(value As String)
            _decimalPlaces = value
        End Set
    End Property

    ''' <summary>
    ''' When False, SetDefaultInstructions leaves Instructions.Text untouched, so custom
    ''' instructions survive later changes to Task.
    ''' </summary>
    Private _useDefaultInstructions As Boolean = True
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs({"", ""})>
    Public Property UseDefaultInstructions() As Boolean
        Get
            Return _useDefaultInstructions
        End Get
        Set(value As Boolean)
            _useDefaultInstructions = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's rows to the category returned by GetInitialProperties, then calls
    ''' GetFinalProperties last. Task and the instructions checkbox are tagged
    ''' ExerciseSetUpdateSecondary, while the range, distribution and decimals rows are tagged
    ''' ExerciseSetGenerate, matching the two overrides below.
    ''' </summary>
    Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(propGrid))
        End If

        Dim catGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        catGeneral = GetInitialProperties(propGrid)

        prop = propGrid.AppendProperty(catGeneral, 2,
            "Use Default Instructions", Me, NameOf(UseDefaultInstructions), "")

        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary

        prop.Property.Comment = "Sets whether the default instructions are used in place of any custom instructions."

        ' Task

        prop = propGrid.AppendProperty(catGeneral, 3,
                    "Task", Me, NameOf(Task), "")

        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' The row height is multiplied by the number of radio options, so the ten Task choices
        ' give a row ten units tall and the two Distribution choices give a row two units tall.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary

        prop.Property.Comment = "Sets the activity task."

        ' Range High

        Dim validValues As String = 1.ToString("N0", CultureInfo.CurrentCulture) & " to " &
            9999999999999L.ToString("N0", CultureInfo.CurrentCulture)

        ' The valid-values text built above uses the current culture and the same limits as the
        ' validator, for example "1 to 9,999,999,999,999" with comma grouping.
        prop = propGrid.AppendProperty(catGeneral, 1,
                   "Range High", Me, NameOf(RangeHigh), "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Range Low

        prop = propGrid.AppendProperty(catGeneral, 1,
           "Range Low", Me, NameOf(RangeLow), "")

        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Distribution

        prop = propGrid.AppendProperty(catGeneral, 3,
                    "Distribution", Me, NameOf(Distribution), "")

        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Decimals

        prop = propGrid.AppendProperty(catGeneral, 8001,
                                       "Decimals", Me, NameOf(DecimalPlaces), "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places."

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Field initialisers run before this body, so SetDefaultInstructions sees Task "Standard to
    ''' Words" with UseDefaultInstructions True, and a new set starts with "Write each value in
    ''' words."
    ''' </summary>
    Sub New()

        ElementName = "ExpandedNotation"
        Name = "Expanded Notation"
        Title.Text = Name

        SetDefaultInstructions()
        HasAnswerBank = True
        HasExercisesPerRowLimited2 = True

    End Sub

    ''' <summary>
    ''' Full regeneration: draw new numbers, derive solutions from the current Task, rebuild the
    ''' exercises from ValueSets, build their structure, then let the base class finish.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()

        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Does not draw numbers, because ValueSets already holds what ReadElement loaded. It
    ''' recomputes solutions, rebuilds and formats the exercises, and only then calls the base with
    ''' the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)

        SetSolutions()

        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the existing numbers and exercises and only recomputes solutions.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Instructions are reset first because a Task change picks a different default text, and
    ''' solutions are recomputed because they depend on Task.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdateSecondary()
        SetDefaultInstructions()
        SetSolutions()
        MyBase.ExerciseSetUpdateSecondary()
    End Sub

    ''' <summary>
    ''' For each exercise it draws a whole number in range, scales it by a randomly picked decimal
    ''' multiplier, and retries on a duplicate of an earlier entry. The counter starts at 0 and the
    ''' loop ends once it passes 1000, so there are at most 1001 draws per exercise. If the last
    ''' draw is still a duplicate, it is added anyway and counted in DuplicateCount, so ValueSets
    ''' always ends with NumberOfExercises entries. With a range of 10 to 12, no decimals and five
    ''' exercises, the fourth and fifth numbers would each be forced in as duplicates.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim valueSet As ExpandedNotationValueSet
        Dim number As Decimal
        Dim low As Long = RangeLow
        Dim high As Long = RangeHigh
        Dim tries As Integer
        Dim duplicateFlag As Boolean

        ' Each drawn integer is multiplied below by an entry of this array chosen through
        ' Utilities.GetRandomCounter100.
        Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(DecimalPlaces, 100)

        low = Utilities.CheckMinValue(low, high)
        ' Built from the already checked low and high, and passed with Distribution on every draw.
        Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

        ' Old value sets and the duplicate count are discarded, so a regeneration never mixes old
        ' and new numbers.
        ValueSets.Clear()
        DuplicateCount = 0

        For i = 0 To NumberOfExercises - 1

            tries = 0

            Do
                number = New Decimal(Utilities.GetRandomLong(low, high, Distribution, digitRanges))

                number = number * decimalMultipliers(Utilities.GetRandomCounter100())

                For j = 0 To i - 1
                    ' Compares the scaled Decimal values. Decimal equality ignores trailing zeros,
                    ' so draws such as 150 × 0.01 and 15 × 0.1 would both give 1.5 and count as
                    ' duplicates. For the first exercise this loop is empty, so duplicateFlag
                    ' keeps its initial False and the first number is accepted.
                    If number = ValueSets(j).Number Then
                        duplicateFlag = True
                        Exit For
                    Else
                        duplicateFlag = False
                    End If
                Next

                If duplicateFlag = False Then
                    valueSet = New ExpandedNotationValueSet

                    valueSet.Number = number

                    ValueSets.Add(valueSet)

                    Exit Do
                Else
                    ' Reached only on the last permitted draw, which here is accepted even though
                    ' it repeats an earlier value.
                    If tries = 1000 Then

                        valueSet = New ExpandedNotationValueSet
                        valueSet.Number = number
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1

                    End If

                End If

                tries += 1

            Loop Until tries > 1000

        Next

        ' Only ever sets the flag to True and never clears it here, so an earlier True stays.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ' Sets the solutions (strings).

    Private Sub SetSolutions()
        Dim valueSet As ExpandedNotationValueSet

        ' Task is copied before CalculateSolution because the solution depends on it. This lets a
        ' Task change re-derive every answer without drawing new numbers.
        For Each valueSet In ValueSets
            valueSet.Task = Task
            valueSet.CalculateSolution()
        Next
    End Sub

    Private Sub SetDefaultInstructions()
        If UseDefaultInstructions = True Then
            Select Case Task
                Case "Standard to Words"
                    Instructions.Text = "Write each value in words."
                Case "Words to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
                Case "Standard to Expanded"
                    Instructions.Text = "Provide the expanded notation for each value."
                Case "Expanded to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
                Case "Standard to Full Expanded"
                    Instructions.Text = "Provide the expanded notation for each value."
                Case "Full Expanded to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
                Case "Standard to Place Value"
                    Instructions.Text = "Provide the place value notation for each value."
                Case "Place Value to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
                Case "Standard to Expanded Exponential"
                    Instructions.Text = "Provide the expanded notation for each value using powers of ten."
                Case "Expanded Exponential to Standard"
                    Instructions.Text = "Provide the standard notation for each value."
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch. ExerciseIndex records each exercise's position, and EditItem
    ''' later uses it to address the matching answer bank entry.
    ''' </summary>
    Sub CreateExercises()

        Dim valueSet As Integer
        Dim exercise As ExpandedNotationExercise

        Items.Clear()

        For valueSet = 0 To ValueSets.Count - 1

            exercise = New ExpandedNotationExercise(ValueSets(valueSet))
            exercise.ExerciseIndex = valueSet
            Items.Add(exercise)

        Next

    End Sub

    Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Fonts, colours and numbers are applied to every exercise before any dimensions are
    ''' calculated, in a separate pass.
    ''' </summary>
    Sub RefreshStructure()

        Dim exercise As ExpandedNotationExercise
        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise In Items
            exercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Works out the widest number label, gives every exercise the same answer width, then finds
    ''' the tallest line and the largest line count. Every exercise is rebuilt with that shared
    ''' count and height, and answer lines are set last.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(columnWidth As Integer, numberOfItemColumns As Integer)

        Dim answerWidth As Integer

        Dim longestExpandedLineLength As Integer
        Dim longestLineHeight As Integer

        Dim maxNumberOfExpandedLines As Integer
        Dim numberOfExpandedLines As Integer

        Dim longestNumberLabelWidth As Integer

        ' Get the longest exercise.

        For Each exercise As ExpandedNotationExercise In Items
            If exercise.AcquireNumberLabelWidth > longestNumberLabelWidth Then
                longestNumberLabelWidth = exercise.AcquireNumberLabelWidth
            End If
        Next

        ' Get the maximum width for numbers.

        If numberOfItemColumns > 1 Then
            ' The answer width is the column width less the widest number label and 4, and less
            ' another 8 when there are several columns. For example, a width of 300 with a 40-wide
            ' label gives 256 in one column and 248 in several.
            answerWidth = columnWidth - longestNumberLabelWidth - 4 - 8
        Else
            answerWidth = columnWidth - longestNumberLabelWidth - 4
        End If


        ' Cycle through each expanded exercise and adjust it's width.

        For Each exercise As ExpandedNotationExercise In Items
            exercise.ReCalculateDimensions(answerWidth)
        Next

        ' Retrieve the length of longest expanded line and the height of the tallest line.

        For Each exercise As ExpandedNotationExercise In Items
            ' Despite its name, this variable holds each exercise's line height, and only the
            ' tallest is kept.
            longestExpandedLineLength = exercise.GetExpandedLineHeight()
            If longestExpandedLineLength > longestLineHeight Then
                longestLineHeight = longestExpandedLineLength
            End If
        Next

        ' Get the exercise with the most lines.

        For Each exercise As ExpandedNotationExercise In Items
            numberOfExpandedLines = exercise.GetNumberOfExpandedLines()
            If numberOfExpandedLines > maxNumberOfExpandedLines Then
                maxNumberOfExpandedLines = numberOfExpandedLines
            End If
        Next

        ' Create expanded lines based on number of expanded lines and longest slug.

        For Each exercise As ExpandedNotationExercise In Items
            ' Every exercise receives the same line count and line height, whatever its own
            ' expansion needs.
            exercise.CreateExpandedLines(maxNumberOfExpandedLines, longestLineHeight)
        Next

        ' Set answer lines.

        SetAnswerLines()

    End Sub

    ''' <summary>
    ''' Finds the widest answer label and the widest number label across all exercises, then applies
    ''' both maxima to every exercise along with the answer line style.
    ''' </summary>
    Sub SetAnswerLines()
        Dim exercise As ExpandedNotationExercise
        Dim answerLabelWidth As Integer
        Dim longestAnswerLabelWidth As Integer
        Dim numberLabelWidth As Integer
        Dim longestNumberLabelWidth As Integer

        For Each exercise In Items
            answerLabelWidth = exercise.AcquireAnswerLabelWidth
            If answerLabelWidth > longestAnswerLabelWidth Then
                longestAnswerLabelWidth = answerLabelWidth
            End If
        Next

        For Each exercise In Items
            numberLabelWidth = exercise.AcquireNumberLabelWidth
            If numberLabelWidth > longestNumberLabelWidth Then
                longestNumberLabelWidth = numberLabelWidth
            End If
        Next

        For Each exercise In Items
            exercise.NumberLabelWidth = longestNumberLabelWidth
            exercise.AnswerLineWidth = longestAnswerLabelWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()

        Dim vSets As New TCollection(Of ExpandedNotationValueSet)
        Dim shuffledItems As New ItemCollection
        Dim scrambledNumbers As TCollection(Of Integer)
        Dim i As Integer

        ' A single list of scrambled indices reorders both collections, so each value set stays
        ' paired with its exercise.
        scrambledNumbers = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i = 0 To ValueSets.Count - 1
            vSets.Add(ValueSets(scrambledNumbers(i)))
            shuffledItems.Add(Items(scrambledNumbers(i)))
        Next

        ' The collections are cleared and refilled rather than replaced, so the same collection
        ' objects are kept.
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet In vSets
            ValueSets.Add(valueSet)
        Next

        For Each item In shuffledItems
            Items.Add(item)
        Next

    End Sub

    Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
        MyBase.AddToDisplayColumn(column)
    End Sub

    ''' <summary>
    ''' Writes this set's properties, then the base content, then a ValueSets element with one child
    ''' per value set. ReadElement looks up that ValueSets element to restore the numbers.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(writer))
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        Dim valueSet As ExpandedNotationValueSet

        For Each valueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement() ' ExpandedNotation

        Return writer

    End Function

    ''' <summary>
    ''' Writes settings only, with no value sets, unlike WriteElement.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(writer))
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' A Nothing iterator is ignored. HasExercisesPerRowLimited2 is set again after the base read.
    ''' Value sets are appended without clearing, each child element's own children go to ReadXml,
    ''' and solutions are left for SetupAfterOpen to compute.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        MyBase.ReadElement(iterator)

        HasExercisesPerRowLimited2 = True

        Dim valueSetsIterator As XPathNodeIterator

        ' Takes the first ValueSets descendant. MoveNext must run before Current is used, and the
        ' iterator is then swapped for that element's child elements.
        valueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        valueSetsIterator.MoveNext()

        valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)

        If valueSetsIterator.Count > 0 Then

            Do While valueSetsIterator.MoveNext()
                Dim valueSet As New ExpandedNotationValueSet
                Dim valueSetIterator As XPathNodeIterator

                valueSetIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(valueSetIterator)
                ValueSets.Add(valueSet)

            Loop

        End If

    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the item is an exercise of this type and its editor reports a change.
    ''' In that case the answer bank entry at the exercise's ExerciseIndex is replaced with its new
    ''' string solution, and in every other case it returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exerciseItem As ExpandedNotationExercise = TryCast(item, ExpandedNotationExercise)
                If exerciseItem IsNot Nothing Then
                    If exerciseItem.Edit() = True Then

                        AnswerBank.ChangeAnswerBank(exerciseItem.ExerciseIndex, exerciseItem.AcquireStringSolution)

                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone shares reference fields, so the value set collection is replaced with
        ' its own clone before the copy is passed to the Clone overload and returned.
        Dim copy As ExpandedNotation = DirectCast(MemberwiseClone(), ExpandedNotation)

        copy._valueSets = DirectCast(ValueSets.Clone, TCollection(Of ExpandedNotationValueSet))

        copy = CType(Clone(copy), ExpandedNotation)

        Return copy

    End Function

End Class
