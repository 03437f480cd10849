Imports System.Xml
Imports System.Xml.XPath

Namespace Numeration
''' <summary>
''' Represents an item.
''' </summary>
''' 
Public Class CountUpDown
    Inherits DocData.ExerciseSet

#Region "Instance Variables"

    Private _valueSets As New MyCollections.TCollection(Of CountUpDownValueSet)
    Private _numberOfCounts As Integer = 10
    Private _countBy As Integer = 5
    Private _ascending As Boolean = True
    ''' <summary>
    ''' The defaults give count-up starts of 1 to 50 and count-down starts of 50 to 100.
    ''' </summary>
    Private _ascendingStartAtLow As Integer = 1
    Private _ascendingStartAtHigh As Integer = 50
    Private _descending As Boolean = True
    Private _descendingStartAtLow As Integer = 50
    Private _descendingStartAtHigh As Integer = 100
    Private _hints As Enumerations.CountingHintsEnumeration = Enumerations.CountingHintsEnumeration.Consecutive3
    Private _cellSize As Integer = 40

#End Region

#Region "Properties"

    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of CountUpDownValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The grid limits this to 5 to 20, and the default of 10 falls inside that range.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 5, 20)>
    Public Property NumberOfCounts() As Integer
        Get
            Return _numberOfCounts
        End Get
        Set(ByVal value As Integer)
            _numberOfCounts = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property CountBy() As Integer
        Get
            Return _countBy
        End Get
        Set(ByVal value As Integer)
            ' Zero is stored as 1 because GenerateNewData takes Mod CountBy, and Integer Mod 0
            ' throws DivideByZeroException. The grid validator still allows 0, so this setter is
            ' what keeps it out.
            If value = 0 Then
                _countBy = 1
            Else
                _countBy = value
            End If
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property Ascending() As Boolean
        Get
            Return _ascending
        End Get
        Set(ByVal value As Boolean)
            _ascending = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property AscendingStartAtLow() As Integer
        Get
            Return _ascendingStartAtLow
        End Get
        Set(ByVal value As Integer)
            _ascendingStartAtLow = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property AscendingStartAtHigh() As Integer
        Get
            Return _ascendingStartAtHigh
        End Get
        Set(ByVal value As Integer)
            _ascendingStartAtHigh = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property Descending() As Boolean
        Get
            Return _descending
        End Get
        Set(ByVal value As Boolean)
            _descending = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property DescendingStartAtLow() As Integer
        Get
            Return _descendingStartAtLow
        End Get
        Set(ByVal value As Integer)
            _descendingStartAtLow = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property DescendingStartAtHigh() As Integer
        Get
            Return _descendingStartAtHigh
        End Get
        Set(ByVal value As Integer)
            _descendingStartAtHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Consecutive 2", "Consecutive 3", "Consecutive 4",
                                                           "Random 2", "Random 3", "Random 4")>
    Public Property Hints() As Enumerations.CountingHintsEnumeration
        Get
            Return _hints
        End Get
        Set(ByVal value As Enumerations.CountingHintsEnumeration)
            _hints = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 25, 200)>
    Public Property CellSize() As Integer
        Get
            Return _cellSize
        End Get
        Set(ByVal value As Integer)
            _cellSize = value
        End Set
    End Property

#End Region

#Region "Subs and Functions"

    ''' <summary>
    ''' Fills the smart propertygrid with properties.
    ''' </summary>
    ''' <param name="propGrid">Smart propertygrid.</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim catSubGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'Get general and exerciseset properties
        catGeneral = GetInitialProperties(propGrid)

        'Number of counts
        propEnum = propGrid.AppendProperty(catGeneral, 4, "Number of Counts", Me, "NumberOfCounts", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of counts for the set. Range 5 to 20."

        ' The range is formatted with the current culture's N0 format, so 999 may show with a
        ' group separator in other ranges. The same string is reused at 193 for the ±9,999 start
        ' ranges.
        Dim valueRangeString As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'Count by
        propEnum = propGrid.AppendProperty(catGeneral, 1, "Count By", Me, "CountBy", "")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the count-by value. Valid values (except 0): " & valueRangeString

        'Hints
        propEnum = propGrid.AppendProperty(catGeneral, 3, "Hints", Me, "Hints", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' The row is made as tall as the number of displayed values, which is six, so every radio
        ' button is visible.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the pecentage of solution hints."

        'Cell size
        propEnum = propGrid.AppendProperty(catGeneral, 5, "Cell Size", Me, "CellSize", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 200"
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

        valueRangeString = (-9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'CountUp category
        catSubGeneral = propGrid.AppendSubCategory(catGeneral, 1, "Count Up")
        propEnum = propGrid.AppendProperty(catSubGeneral, 2, "Count Up Is Active", Me, "Ascending", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets whether count up is active."

        'Ascending start at high
        propEnum = propGrid.AppendProperty(catSubGeneral, 1, "Count From Range High", Me, "AscendingStartAtHigh", "")
        propEnum.Property.Comment = "Sets the high end of the start-at value range. Valid values: " & valueRangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Ascending start at low
        propEnum = propGrid.AppendProperty(catSubGeneral, 1, "Count From Range Low", Me, "AscendingStartAtLow", "")
        propEnum.Property.Comment = "Sets the low end of the start-at value range. Valid values: " & valueRangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'CountDown category
        catSubGeneral = propGrid.AppendSubCategory(catGeneral, 1, "Count Down")
        propEnum = propGrid.AppendProperty(catSubGeneral, 2, "Count Down Is Active", Me, "Descending", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets whether count down is active."

        'Descending start at high
        propEnum = propGrid.AppendProperty(catSubGeneral, 1, "Count From Range High", Me, "DescendingStartAtHigh", "")
        propEnum.Property.Comment = "Sets the high end of the start-at value range. Valid values: " & valueRangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Descending start at low
        propEnum = propGrid.AppendProperty(catSubGeneral, 1, "Count From Range Low", Me, "DescendingStartAtLow", "")
        propEnum.Property.Comment = "Sets the low end of the start-at value range. Valid values: " & valueRangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Get general and exerciseset properties
        GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' Initialize a new CountUpDown exerciseset.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' ElementName is the XML element that WriteElement writes, so changing it changes the
        ' saved element name.
        ElementName = "Numeration.CountUpDown"
        Name = "Counting Up and Down"
        Instructions.Text = "Fill in the missing numbers."
        ' This is set after Name so the title picks up the display name.
        Title.Text = Name
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False

    End Sub

    ''' <summary>
    ''' Regenerates and sets up this exerciseset in preparation for the first rendering in the main window.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters here. New starts come first, then hints, then solutions, and only then are
        ' the exercises built from the finished value sets.
        GenerateNewData()
        SetHints()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Sets up this exerciseset after the workspace is opened.
    ''' </summary>
    ''' <param name="width">Width of the rendering area.</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        'The page has not calculated its size yet, and the GetCurrentWidth is not enabled until after the
        'initial calculation is made (some exercises change their width from 0 to a row width when they
        'are read in, instead of being created by a generator).
        '
        'SetupAfterOpen creates exercise structures, etc. when exercises are read, instead of being
        'generated by a generator.  Its parameter passes the calculated page width to this function, but
        'the page has not yet calculated that width, so the width (0) won't work.  Instead, this function should
        'perform the tasks that SetupAfterOpen performs, at this point instead.
        SetSolutions()
        ' SetHints is not called, so hint choices stored on the value sets are not redrawn when a
        ' file is opened.
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Refresh custom for this exerciseset.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Refresh()
        ' The base refresh runs before the structures are re-formatted and re-measured.
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Updates the exerciseset after editing.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ExerciseSetUpdate()
        ' The value sets are kept, so CountFrom and CountBy do not change on this path. Only the
        ' count length, the hints and everything built from them are rebuilt.
        SetHints()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Generates new data sets.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub GenerateNewData()
        Dim mvs As CountUpDownValueSet
        Dim countFrom As Integer
        Dim direction As Integer

        Dim ascLo As Integer = AscendingStartAtLow
        Dim ascHi As Integer = AscendingStartAtHigh
        Dim descLo As Integer = DescendingStartAtLow
        Dim descHi As Integer = DescendingStartAtHigh
        ascLo = MyMath.Utilities.CheckMinValue(ascLo, ascHi)
        descLo = MyMath.Utilities.CheckMinValue(descLo, descHi)

        'Clear old data
        Me.ValueSets.Clear()
        ' The counter is reset for each generation, so it reflects only the sets made in this
        ' pass.
        DuplicateCount = 0 'Duplicate counter

        Dim i As Integer
        Dim k As Integer
        For i = 0 To NumberOfExercises - 1

            'This loop should generate a distinct problem.  We do attempts up to 1,000 times.  If we still
            'cannot generate a unique problem within 1,000 tries, we skip the uniqueness test and don't 
            'generate further problems in the loop for this exercise.  This allows us to avoid getting caught
            'in an infinite loop this way.  Ordinarily we find a unique problem before 100 iterations.
            For k = 0 To 1000

                Try
                    'Create a Count Up/ Count Down
                    mvs = New CountUpDownValueSet
                    'Set countBy so we can generate count ups/downs appropriately
                    mvs.CountBy = CountBy()

                    'User can set it to decide if it's up or down count
                    If Ascending AndAlso Descending Then
                        ' Next(2) returns 0 or 1. When both directions are off, the Else branch
                        ' picks 0, so the set counts up.
                        direction = FormWorkspace.MyRandom.Next(2)
                    Else
                        If Descending Then
                            direction = CountDirectionEnumeration.Down
                        Else
                            direction = CountDirectionEnumeration.Up
                        End If
                    End If

                    'Ascending
                    If direction = CountDirectionEnumeration.Up Then
                        ' Random.Next excludes its upper bound, so the +1 makes ascHi a possible
                        ' start.
                        countFrom = FormWorkspace.MyRandom.Next(ascLo, ascHi + 1)
                        ' Rounds the start up to the next multiple of CountBy, e.g. CountBy 5 and
                        ' draw 23 gives 25. The result can pass ascHi: with range 1 to 52, a draw
                        ' of 51 gives 55. VB Mod takes the sign of the dividend, so negative
                        ' starts and a negative CountBy still stop at a multiple, e.g. -7 gives -6
                        ' and then -5.
                        While countFrom Mod CountBy <> 0
                            countFrom += 1
                        End While
                        mvs.Direction = CountDirectionEnumeration.Up
                    End If

                    'Descending
                    If direction = CountDirectionEnumeration.Down Then
                        countFrom = FormWorkspace.MyRandom.Next(descLo, descHi + 1)
                        ' Rounds down instead, e.g. CountBy 5 and draw 73 gives 70. The result can
                        ' drop below descLo.
                        While countFrom Mod CountBy <> 0 'Countdown should be divisible by countBy for this range
                            countFrom -= 1
                        End While
                        mvs.Direction = CountDirectionEnumeration.Down
                    End If

                    mvs.CountFrom = countFrom

                    If Not IsDuplicate(mvs) Then
                        Me.ValueSets.Add(mvs)
                        Exit For
                    Else
                        If k = 1000 Then
                            'If duplicate problems or answer, we can still use this problem, 
                            'but we must add to the duplicate counter.
                            Me.ValueSets.Add(mvs)
                            DuplicateCount += 1
                        End If
                    End If
                Catch ex As System.DivideByZeroException
                    'Do nothing, the loop counter will increment

                End Try
            Next
        Next

        ' This only ever sets the flag. It is never cleared here when a later pass has no
        ' duplicates.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Function IsDuplicate(ByVal valueSet As CountUpDownValueSet) As Boolean
        Dim j As Integer
        For j = 0 To Me.ValueSets.Count - 1
            ' Direction is not compared, so an ascending and a descending set with the same start
            ' count as duplicates. CountBy is the same for every set made in one pass, so in
            ' practice only CountFrom decides.
            If Me.ValueSets(j).CountBy = valueSet.CountBy And
               Me.ValueSets(j).CountFrom = valueSet.CountFrom Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub SetHints()

        Dim vs As CountUpDownValueSet
        For Each vs In ValueSets
            ' NumberOfCounts is copied onto each value set before SetHints, so the set already has
            ' its length when hints are chosen.
            vs.NumberOfCounts = NumberOfCounts
            vs.SetHints(Hints)
        Next

    End Sub

    Private Sub SetSolutions()
        Dim vs As CountUpDownValueSet
        For Each vs In ValueSets
            vs.CalculateSolution()
        Next
    End Sub

    Public Sub CreateExercises()
        Items.Clear()

        Dim i As Integer
        Dim exercise As CountUpDownExercise
        For i = 0 To ValueSets.Count - 1
            exercise = New CountUpDownExercise(ValueSets(i))
            ' EditItem uses ExerciseIndex to find the matching answer bank entry, so the index
            ' must equal the position in Items.
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next

    End Sub

    Public Sub CreateStructure()
        Dim item As Items.Exercise
        For Each item In Items
            item.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        'Need to format structures before calculating dimensions
        Dim exercise As CountUpDownExercise
        ' Every entry in Items must be a CountUpDownExercise. Any other type makes this For Each
        ' throw InvalidCastException.
        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        'Dimensions
        For Each exercise In Items
            ' This is a separate pass so that every exercise is formatted before any dimensions
            ' are calculated.
            exercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Shuffles exercises into a random order.
    ''' </summary>
    ''' <remarks>Shuffle duplicates and updates the ValuesSets and Items
    ''' collections with the same random order.</remarks>
    Overrides Sub Shuffle()
        Dim tValueSets As New MyCollections.TCollection(Of CountUpDownValueSet)
        Dim iExercises As New Items.ItemCollection
        ' These values are used as indexes into both ValueSets and Items, so the list must hold
        ' each of 0 to Count-1 exactly once.
        Dim scrambledIntegers As MyCollections.TCollection(Of Integer) =
            MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        'Valuesets
        Dim i As Integer
        For i = 0 To ValueSets.Count - 1

            ' The same permutation is applied to both collections, so ValueSets(i) and Items(i)
            ' still describe the same exercise afterwards.
            tValueSets.Add(ValueSets(scrambledIntegers(i)))
            iExercises.Add(Items(scrambledIntegers(i)))

        Next

        'Assign Values
        Me.ValueSets.Clear()
        Me.Items.Clear()
        Dim iVS As CountUpDownValueSet
        For Each iVS In tValueSets
            Me.ValueSets.Add(iVS)
        Next
        Dim iEx As Items.Exercise
        For Each iEx In iExercises
            Me.Items.Add(iEx)
        Next

    End Sub

#Region "File Handling"

    ''' <summary>
    ''' Write the element.
    ''' </summary>
    ''' <param name="writer">The XmlWriter to which the element is written.</param>
    ''' <returns>The XmlWriter to which the element is written.</returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Superclass element start
        writer.WriteStartElement(ElementName, "http://www.publisher.example")
        'General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")


        'ExerciseSet element
        writer = MyBase.WriteElement(writer)

        'ValueSets element
        writer.WriteStartElement("ValueSets", "http://www.publisher.example")
        Dim tValueSet As CountUpDownValueSet
        For Each tValueSet In Me.ValueSets
            writer = tValueSet.WriteXml(writer)
        Next
        'ValueSets element end
        writer.WriteEndElement()

        'End
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Write options element.
    ''' </summary>
    ''' <param name="writer">The XmlWriter to which the element is written.</param>
    ''' <returns>The XmlWriter to which the element is written.</returns>
    ''' <remarks></remarks>
    Overloads Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Exerciseset
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the node.
    ''' </summary>
    ''' <param name="iterator">XmlIterator located at the CountUpDown node.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A missing iterator returns quietly and leaves the set unchanged.
        If iterator Is Nothing Then Exit Sub

        'General
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        'Exerciseset
        MyBase.ReadElement(iterator)

        'Valuesets
        Dim itValuesets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.publisher.example", True)
        itValuesets.MoveNext()
        itValuesets = itValuesets.Current.SelectChildren(XPathNodeType.Element)
        If itValuesets.Count > 0 Then

            'CountUpDownValueSet
            Dim itValueset As XPathNodeIterator
            Dim valueSet As CountUpDownValueSet
            While itValuesets.MoveNext
                valueSet = New CountUpDownValueSet
                itValueset = itValuesets.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(itValueset)
                ' Value sets are appended. Existing entries are not cleared before reading.
                ValueSets.Add(valueSet)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Reads the options from disk.
    ''' </summary>
    ''' <param name="iterator">XmlIterator located at the ExerciseSet node.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'General
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        'Exerciseset
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Edits the Item in place within the exercise set data model.
    ''' </summary>
    ''' <param name="item">Item to edit.</param>
    ''' <returns>True if edited, otherwise false.</returns>
    ''' <remarks>The edit occurs within the main data model for the exercise set, not a copy.</remarks>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False

        'Edit an exercise
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As CountUpDownExercise = TryCast(item, CountUpDownExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit Then
                    ' The answer bank entry is updated only when the edit is accepted, using the
                    ' exercise's index and its new solution string.
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim exerciseset As New CountUpDown
        'Duplicate referenced objects
        exerciseset = CType(MemberwiseClone(), CountUpDown)
        exerciseset._valueSets = CType(ValueSets.Clone, MyCollections.TCollection(Of CountUpDownValueSet))
        'Calls down inheritance chain and back up to the final Clone function in object
        exerciseset = CType(Clone(exerciseset), CountUpDown)

        Return exerciseset
    End Function

#End Region

#End Region

End Class
End Namespace
