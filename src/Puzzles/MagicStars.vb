' Generates, formats, saves and loads a set of magic star exercises, each built from a
' MagicStarsValueSet kept in ValueSets. For each exercise, GenerateNewData draws a base and an
' increment, rotates two fixed six-value rings, offsets and scales them, and retries when the
' result equals an earlier set. SetSolutions then has each value set work out its solution and
' clues. CreateExercises wraps each set in a MagicStarsExercise, and CreateStructure and
' RefreshStructure build and format those exercises. ValueSets and the base class's Items are kept
' in matching order, and Shuffle relies on that.
Namespace Puzzles
''' <summary>
''' Holds the per-exercise numbers in ValueSets and the drawable exercises in the inherited Items,
''' and overrides the base class's generate, refresh, shuffle, clone and XML hooks.
''' </summary>
Public Class MagicStars
    Inherits DocData.ExerciseSet

#Region "  Class Declarations "


#End Region

#Region "  Class Variables "

    ''' <summary>
    ''' Holds one value set per exercise and is filled by GenerateNewData or ReadElement.
    ''' CreateExercises builds Items from it in the same order.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of MagicStarsValueSet)

#End Region

#Region "  Properties "

    ''' <summary>
    ''' Returns the field itself, so a caller that clears or adds to it changes this set's data
    ''' directly.
    ''' </summary>
    ReadOnly Property ValueSets As MyCollections.TCollection(Of MagicStarsValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

    ''' <summary>
    ''' Sets the upper bound for the random base added to every ring value. The default is 6 and the
    ''' grid validator allows -99 to 99.
    ''' </summary>
    Private _baseRangeHigh As Integer = 6
    <ComponentModel.Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -99, 99)>
    Public Property BaseRangeHigh As Integer
        Get
            Return Me._baseRangeHigh
        End Get
        Set(value As Integer)
            Me._baseRangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the lower bound of the base range, default 1. GenerateNewData passes it with
    ''' BaseRangeHigh through CheckMinValue and uses the returned value as the low end.
    ''' </summary>
    Private _baseRangeLow As Integer = 1
    <ComponentModel.Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -99, 99)>
    Public Property BaseRangeLow As Integer
        Get
            Return Me._baseRangeLow
        End Get
        Set(value As Integer)
            Me._baseRangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the upper bound for the multiplier applied after the base. The grid validator keeps it
    ''' between 1 and 99.
    ''' </summary>
    Private _incrementRangeHigh As Integer = 2
    <ComponentModel.Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
    Public Property IncrementRangeHigh As Integer
        Get
            Return Me._incrementRangeHigh
        End Get
        Set(value As Integer)
            Me._incrementRangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the lower bound of the multiplier range, default 1. It is checked against
    ''' IncrementRangeHigh through CheckMinValue before each draw.
    ''' </summary>
    Private _incrementRangeLow As Integer = 1
    <ComponentModel.Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
    Public Property IncrementRangeLow As Integer
        Get
            Return Me._incrementRangeLow
        End Get
        Set(value As Integer)
            Me._incrementRangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to every exercise's RefreshStructureFormat along with MagicNumberLabelText.
    ''' </summary>
    Private _showMagicNumber As Boolean
    <ComponentModel.Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute({"", ""})>
    Public Property ShowMagicNumber() As Boolean
        Get
            Return Me._showMagicNumber
        End Get
        Set(ByVal value As Boolean)
            Me._showMagicNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the clue count given to each value set's SetHints. The default is 5 and the validator
    ''' allows 1 to 8.
    ''' </summary>
    Private _hints As Integer = 5
    <ComponentModel.Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 8)>
    Public Property Hints() As Integer
        Get
            Return Me._hints
        End Get
        Set(ByVal value As Integer)
            Me._hints = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to RefreshStructureFormat before CalculateDimensions measures each exercise.
    ''' </summary>
    Private _starSize As Integer = 200
    <ComponentModel.Browsable(True),
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 100, 500)>
    Public Property StarSize() As Integer
        Get
            Return Me._starSize
        End Get
        Set(ByVal value As Integer)
            Me._starSize = value
        End Set
    End Property

    Private _magicNumberLabelText As String = "Magic Number:"
    <ComponentModel.Browsable(True)>
    Public Property MagicNumberLabelText() As String
        Get
            Return Me._magicNumberLabelText
        End Get
        Set(ByVal value As String)
            Me._magicNumberLabelText = value
        End Set
    End Property

#End Region

#Region "  Base Class Property Overrides and Overloads "


#End Region

#Region "  Property Page Methods "

    ''' <summary>
    ''' Adds this puzzle's settings as rows under the parent node returned by GetInitialProperties,
    ''' then calls GetFinalProperties. Each row's Tag names how much must be rebuilt when it
    ''' changes: ExerciseSetGenerate for the ranges, ExerciseSetUpdate for clues, Refresh for
    ''' layout.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        ' Check to see that the shared property grid passed as a parameter is set, throw an error if not
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Create variables do display content groups in the property grid
        Dim parent As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim child As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        parent = Me.GetInitialProperties(propGrid)


        ' Puzzle Properties
        child = propGrid.AppendProperty(parent, 1, "Base Range High", Me, "BaseRangeHigh", "")
        child.Property.Comment = "Sets the high end of the base range which provides the base values for the magic star. Valid values: -99 to 99"
        ' Range changes are tagged ExerciseSetGenerate because they alter the numbers themselves,
        ' so new value sets are needed.
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        child = propGrid.AppendProperty(parent, 1, "Base Range Low", Me, "BaseRangeLow", "")
        child.Property.Comment = "Sets the low end of the base range which provides the base values for the magic star. Valid values: -99 to 99"
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        child = propGrid.AppendProperty(parent, 1, "Increment Range High", Me, "IncrementRangeHigh", "")
        child.Property.Comment = "Sets the high end of the increment range which controls the size and spread of the magic star numbers. Valid values: 1 to 99"
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        child = propGrid.AppendProperty(parent, 1, "Increment Range Low", Me, "IncrementRangeLow", "")
        child.Property.Comment = "Sets the low end of the increment range which controls the size and spread of the magic star numbers. Valid values: 1 to 99"
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' Puzzle Layout Properties
        child = propGrid.AppendProperty(parent, 2, "Show Magic Number", Me, "ShowMagicNumber", "")
        ' The checkbox feel and the checkbox look are set together so the Boolean shows and edits
        ' as a tick box.
        child.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        child.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        child.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        child.Property.Comment = "Provide the magic number to make completing the puzzle a little easier."

        ' Labelled "Clues" but bound to Hints. It is tagged ExerciseSetUpdate because SetSolutions
        ' can reapply the clue count without new numbers.
        child = propGrid.AppendProperty(parent, 4, "Clues", Me, "Hints", "")
        child.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        child.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        child.Property.Comment = "Sets the number of clues. Valid values: 1 to 8"

        child = propGrid.AppendProperty(parent, 5, "Star Size", Me, "StarSize", "")
        child.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        child.Property.Comment = "Sets the star size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 to 500."
        child.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

        child = propGrid.AppendProperty(parent, 1, "Magic Number Label Text", Me, "MagicNumberLabelText", "")
        child.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        child.Property.Comment = "Sets the text for the magic number label."

        Me.GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "  Constructors "

    ''' <summary>
    ''' Starts a new set with three exercises and a title copied from Name, and with no answer bank,
    ''' answer lines or background grid. ElementName is the tag that WriteElement writes.
    ''' </summary>
    Public Sub New()
        With Me
            .ElementName = "Puzzles.MagicStars"
            .Name = "Magic Stars"
            .NumberOfExercises = 3
            Instructions.Text = "Supply the missing numbers in the star and find the magic number. All star lines must add to the same magic number and no number can be used more than once."
            .Title.Text = .Name
            .HasAnswerBank = False
            .Appearance.HasAnswerLines = False
            .Appearance.HasBackgroundGrid = False
        End With
    End Sub

#End Region

#Region "  Arrangers "
    ''' <summary>
    ''' Runs the steps in order: numbers first, then solutions and clues from those numbers, then
    ''' exercise objects from the value sets, then their structure. A step that runs early would see
    ''' stale or empty value sets.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets already comes from ReadElement, so generating and solving are
    ''' skipped. Only exercises and structure are rebuilt, and RefreshStructure applies the loaded
    ''' formatting.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base class refreshes first, then every exercise's format and size are updated from the
    ''' current settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Re-solves the existing value sets and reapplies the clue count without drawing new numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region "  Public Methods "

    ''' <summary>
    ''' Clears ValueSets and adds exactly NumberOfExercises new sets. For example, base 1, increment
    ''' 2 and rotation 0 turn the inner ring 3, 7, 0, 1, 4, 5 into 8, 16, 2, 4, 10, 12 and the outer
    ''' ring 2, 6, 10, 9, 11, 8 into 6, 14, 22, 20, 24, 18.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As MagicStarsValueSet
        Dim baseRangeLowValue As Integer = BaseRangeLow
        Dim baseRangeHighValue As Integer = BaseRangeHigh
        Dim baseValue As Integer
        Dim incrementRangeLowValue As Integer = IncrementRangeLow
        Dim incrementRangeHighValue As Integer = IncrementRangeHigh
        Dim incrementValue As Integer
        Dim innerRingValues As MyCollections.TCollection(Of MagicStarNumber)
        Dim outerRingValues As MyCollections.TCollection(Of MagicStarNumber)
        Dim isDuplicate As Boolean

        ' Check ranges
        baseRangeLowValue = MyMath.Utilities.CheckMinValue(baseRangeLowValue, baseRangeHighValue)
        incrementRangeLowValue = MyMath.Utilities.CheckMinValue(incrementRangeLowValue, incrementRangeHighValue)

        ' Clear existing value sets
        Me.ValueSets.Clear()
        ' DuplicateCount restarts at zero here. It rises only when a repeated set is forced in,
        ' and at the end it decides whether ShowDuplicates is turned on.
        Me.DuplicateCount = 0

        ' Generate value sets
        Dim count As Integer
        ' Each pass adds one set, either a unique one through Exit Do or a forced duplicate on the
        ' last attempt.
        For i As Integer = 0 To Me.NumberOfExercises - 1

            count = 0
            ' Allows up to 1001 attempts per exercise: count runs from 0 to 1000, the forced add
            ' happens at 1000, and the increment to 1001 ends the loop.
            Do
                ' Get new base and increment values
                baseValue = FormWorkspace.MyRandom.Next(baseRangeLowValue, baseRangeHighValue + 1)
                incrementValue = FormWorkspace.MyRandom.Next(incrementRangeLowValue, incrementRangeHighValue + 1)

                ' Get base rings
                innerRingValues = GetInnerRingBaseValues()
                ' Fresh rings are built on every attempt. Together the two rings hold each of 0 to
                ' 11 exactly once, so with a nonzero increment the twelve final values stay
                ' distinct.
                outerRingValues = GetOuterRingBaseValues()

                ' Randomly shift the inner and outer rings 
                Dim rotation As Integer = FormWorkspace.MyRandom.Next(6)
                ' One rotation is used for both rings so inner and outer positions stay paired.
                ' RotateValues returns clones, so the later in-place changes act on the rotated
                ' copies.
                innerRingValues = RotateValues(innerRingValues, rotation)
                outerRingValues = RotateValues(outerRingValues, rotation)

                ' Expand the rings by base number
                ExpandValues(innerRingValues, baseValue)
                ExpandValues(outerRingValues, baseValue)

                ' Increment each value in each ring by increment value
                IncrementValues(innerRingValues, incrementValue)
                ' Because the base is added before the multiply, each value ends as (ring value +
                ' base) × increment. For example, inner 3 with base 1 and increment 2 becomes 8.
                IncrementValues(outerRingValues, incrementValue)

                ' Check for duplicates
                For currentIndex As Integer = 0 To i - 1
                    ' For the first exercise this loop never runs, so isDuplicate keeps its
                    ' initial False. Later passes reset it on each comparison until a match exits.
                    If Me.ValueSets(currentIndex).IsEqual(innerRingValues, outerRingValues) Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next


                ' Add data to value set collection if it is not a duplicate
                If Not isDuplicate Then
                    valueSet = New MagicStarsValueSet()
                    valueSet.InnerRingValues = innerRingValues
                    valueSet.OuterRingValues = outerRingValues
                    Me.ValueSets.Add(valueSet)
                    Exit Do
                End If

                ' Assume that if 1000 consecutive duplciates are found, that is the maximum unique values
                ' possible with the current range settings and allow a duplicate set to be created
                If count = 1000 Then
                    ' Reached only after 1000 duplicate attempts in a row. The last generated
                    ' rings are kept anyway and counted as a duplicate.
                    valueSet = New MagicStarsValueSet()
                    valueSet.InnerRingValues = innerRingValues
                    valueSet.OuterRingValues = outerRingValues
                    Me.ValueSets.Add(valueSet)
                    Me.DuplicateCount += 1
                End If

                count += 1
            Loop While count <= 1000

        Next

        ' Show duplicates if enabled
        If Me.DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Returns six new objects, valued 3, 7, 0, 1, 4, 5 at indices 0 to 5, as the inner ring's
    ''' starting values.
    ''' </summary>
    Private Function GetInnerRingBaseValues() As MyCollections.TCollection(Of MagicStarNumber)
        Dim values As New MyCollections.TCollection(Of MagicStarNumber)
        Dim value As MagicStarNumber
        For i As Integer = 0 To 5
            value = New MagicStarNumber()
            Select Case i
                Case 0
                    value.Value = 3
                Case 1
                    value.Value = 7
                Case 2
                    value.Value = 0
                Case 3
                    value.Value = 1
                Case 4
                    value.Value = 4
                Case 5
                    value.Value = 5
            End Select
            values.Add(value)
        Next

        Return values
    End Function

    ''' <summary>
    ''' Returns the outer ring's six starting values, 2, 6, 10, 9, 11, 8 at indices 0 to 5, as new
    ''' objects.
    ''' </summary>
    Private Function GetOuterRingBaseValues() As MyCollections.TCollection(Of MagicStarNumber)
        Dim values As New MyCollections.TCollection(Of MagicStarNumber)
        Dim value As MagicStarNumber
        For i As Integer = 0 To 5
            value = New MagicStarNumber()
            Select Case i
                Case 0
                    value.Value = 2
                Case 1
                    value.Value = 6
                Case 2
                    value.Value = 10
                Case 3
                    value.Value = 9
                Case 4
                    value.Value = 11
                Case 5
                    value.Value = 8
            End Select
            values.Add(value)
        Next

        Return values
    End Function

    ''' <summary>
    ''' Adds the base to each item's Value in place. A negative base, which the grid allows down to
    ''' -99, can make values zero or negative.
    ''' </summary>
    Private Sub ExpandValues(values As MyCollections.TCollection(Of MagicStarNumber), base As Integer)
        Dim value As MagicStarNumber
        For i As Integer = 0 To values.Count - 1
            value = values(i)
            value.Value += base
        Next
    End Sub

    ''' <summary>
    ''' Multiplies each Value in place. For example, 4 with increment 2 gives 8, and a zero stays
    ''' zero.
    ''' </summary>
    Private Sub IncrementValues(values As MyCollections.TCollection(Of MagicStarNumber), increment As Integer)
        Dim value As MagicStarNumber
        For i As Integer = 0 To values.Count - 1
            value = values(i)
            value.Value *= increment
        Next
    End Sub

    ''' <summary>
    ''' Returns a new six-slot ring where the item at index i moves to rotatedValues(i). With
    ''' rotation 1, index 0 moves to 1 and index 5 moves to 0, so 3, 7, 0, 1, 4, 5 becomes 5, 3, 7,
    ''' 0, 1, 4.
    ''' </summary>
    Private Function RotateValues(values As MyCollections.TCollection(Of MagicStarNumber), rotation As Integer) As MyCollections.TCollection(Of MagicStarNumber)
        Dim newValues As New MyCollections.TCollection(Of MagicStarNumber)
        Dim value As MagicStarNumber

        ' Add new collection to keep contents unchanged
        For i As Integer = 0 To 5
            ' Six placeholder slots are created so the indexed assignment below has a target for
            ' every position.
            value = New MagicStarNumber()
            newValues.Add(value)
        Next

        ' Get rotated collection
        Dim rotatedValues As New List(Of Integer)
        Select Case rotation
            Case 0
                rotatedValues.AddRange({0, 1, 2, 3, 4, 5})
            Case 1
                rotatedValues.AddRange({1, 2, 3, 4, 5, 0})
            Case 2
                rotatedValues.AddRange({2, 3, 4, 5, 0, 1})
            Case 3
                rotatedValues.AddRange({3, 4, 5, 0, 1, 2})
            Case 4
                rotatedValues.AddRange({4, 5, 0, 1, 2, 3})
            Case 5
                rotatedValues.AddRange({5, 0, 1, 2, 3, 4})
            Case Else
                rotatedValues.AddRange({0, 1, 2, 3, 4, 5})
        End Select

        ' Add values to new collection in rotated order
        For i As Integer = 0 To values.Count - 1
            value = values(i)
            ' Each moved value is a clone, so changes to the returned ring do not reach the input
            ' ring.
            newValues(rotatedValues(i)) = CType(value.Clone(), MagicStarNumber)
        Next

        Return newValues
    End Function

    ''' <summary>
    ''' Works out each set's solution before applying the current Hints count to it.
    ''' </summary>
    Private Sub SetSolutions()
        For Each val As MagicStarsValueSet In Me.ValueSets
            val.CalculateSolution()
            val.SetHints(Me.Hints)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, one MagicStarsExercise per value set in the same order. The
    ''' loop index becomes ExerciseIndex, which EditItem uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim ex As MagicStarsExercise

        ' Clear exercise list
        Me.Items.Clear()

        ' Create new exercises
        For i = 0 To Me.ValueSets.Count - 1
            ex = New MagicStarsExercise(Me.ValueSets(i))
            ex.ExerciseIndex = i ' defaults to 0 for all
            Me.Items.Add(ex)
        Next
    End Sub

    ''' <summary>
    ''' Builds each exercise's structure. CreateExercises must run first to fill Items.
    ''' </summary>
    Public Sub CreateStructure()
        ' Creates exercise structure
        Dim ex As Items.Exercise

        ' Loop thru exercises and set up format structure
        For Each ex In Me.Items
            ex.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies the set's font, colours, star size and magic-number options to every exercise, plus
    ''' the numbering font and colour.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim ex As MagicStarsExercise
        For Each ex In Me.Items
            ex.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.StarSize, Me.MagicNumberLabelText, Me.ShowMagicNumber)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

        Next

        ' Calculate the bounding rectangle for each exercise
        For Each ex In Me.Items
            ' Dimensions are calculated in a second pass, after every exercise has its new format
            ' and number.
            ex.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Reorders ValueSets and Items with the same scrambled index list, so each exercise stays
    ''' paired with its value set. Items must have as many entries as ValueSets, as CreateExercises
    ''' ensures, or the indexing fails.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValues As New MyCollections.TCollection(Of MagicStarsValueSet)
        Dim tempExs As New Items.ItemCollection
        Dim iScrambledIntegers As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        ' Save the questions and answers
        Dim i As Integer
        For i = 0 To Me.ValueSets.Count - 1
            tempValues.Add(Me.ValueSets(iScrambledIntegers(i)))
            tempExs.Add(Me.Items.Item(iScrambledIntegers(i)))
        Next

        'Clear all exercises
        Me.ValueSets.Clear()
        Me.Items.Clear()

        ' Re-add exercises
        For Each vs As MagicStarsValueSet In tempValues
            Me.ValueSets.Add(vs)
        Next

        For Each ex As Items.Exercise In tempExs
            Me.Items.Add(ex)
        Next
    End Sub

    ''' <summary>
    ''' Writes this set's element with its General properties, then the base class's content, then a
    ''' ValueSets wrapper holding each set's own XML. ReadElement reads back that same layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.worksheetmaker.example")

        ' Write properties contained within General content group to file
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write base class properties to file
        writer = MyBase.WriteElement(writer)

        ' Write Value Sets
        writer.WriteStartElement("ValueSets", "http://www.worksheetmaker.example")

        ' Each value set writes itself in collection order, which is the order ReadElement
        ' restores.
        For Each valSet As MagicStarsValueSet In Me.ValueSets
            writer = valSet.WriteXml(writer)
        Next

        writer.WriteEndElement() ' Close Value Sets 

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the settings, General and base-class properties, with no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Write properties contained within General content group to file
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write base class properties to file
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads the settings, then adds one MagicStarsValueSet for each child element of the first
    ''' ValueSets element found. Sets are appended to whatever ValueSets already holds.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        ' Read properties contained within General content group from file
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        ' Read base class properties from file
        MyBase.ReadElement(iterator)

        ' Read valueSets
        Dim valSetIter As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheetmaker.example", True)
        valSetIter.MoveNext()
        ' The iterator moves from the ValueSets element to its element children, and each child is
        ' one serialized value set.
        valSetIter = valSetIter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If valSetIter.Count > 0 Then
            Dim valSet As MagicStarsValueSet
            Do While valSetIter.MoveNext()
                valSet = New MagicStarsValueSet()
                ' Each set reads its own child elements, the content its WriteXml produced.
                valSet.ReadXml(valSetIter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element))
                Me.ValueSets.Add(valSet)
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Reads back only what WriteOptions writes.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        ' Read properties contained within General content group from file
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        ' Read base class properties from file
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only for a MagicStarsExercise whose Edit reports a change. It then pushes that
    ''' exercise's string solution into the answer bank at its ExerciseIndex. Every other case
    ''' returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then Return False

        Dim ex As MagicStarsExercise

        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then

            ex = TryCast(item, MagicStarsExercise)

            If Not ex Is Nothing Then
                If ex.Edit() Then
                    Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the fields, including the _valueSets reference. That reference is
    ''' replaced with the result of ValueSets.Clone(), and the copy is then passed to Clone(Object),
    ''' whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedSet As MagicStars = CType(Me.MemberwiseClone(), MagicStars)
        clonedSet._valueSets = CType(Me.ValueSets.Clone(), Global.ZallaLor.MathResourceStudio7.MyCollections.TCollection(Of MagicStarsValueSet))
        clonedSet = CType(Clone(clonedSet), MagicStars)

        Return clonedSet
    End Function

#End Region

End Class
End Namespace
