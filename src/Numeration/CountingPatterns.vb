' Builds a counting-patterns exercise set. It draws random count-by and start-at pairs, turns each
' pair into a value set and wraps each value set in a CountingPatternsExercise that is laid out
' and drawn. ValueSets and Items stay index-aligned: CreateExercises builds Items(i) from
' ValueSets(i), and Shuffle reorders both with one permutation. Generation runs GenerateNewData,
' then SetHints, SetSolutions and SetPatternInstructions on every value set, then CreateExercises
' and CreateStructure. Updating repeats those steps but keeps the drawn pairs, and opening a file
' starts at SetSolutions. Settings are written and read through XmlUtilities under the "General"
' group, next to a ValueSets element.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items

Namespace Numeration

    Public Class CountingPatterns
        Inherits DocData.ExerciseSet

#Region " Fields & Properties "
        ''' <summary>
        ''' Holds the drawn pairs. GenerateNewData clears and refills it, and Clone gives the copy
        ''' its own collection instead of sharing this one.
        ''' </summary>
        Private _valueSets As New TCollection(Of CountingPatternsValueSet)

        ReadOnly Property ValueSets() As TCollection(Of CountingPatternsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Sets the cell count per table. SetHints copies it onto every value set, and the grid
        ''' validator holds it to 5 through 20.
        ''' </summary>
        Private _numberOfCounts As Integer = 10

        <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 5, 20)>
        Property NumberOfCounts() As Integer
            Get
                Return _numberOfCounts
            End Get
            Set(ByVal value As Integer)
                _numberOfCounts = value

            End Set
        End Property

        ''' <summary>
        ''' SetSolutions copies this onto each value set before computing that set's solution, so a
        ''' direction change needs only an update, not new pairs.
        ''' </summary>
        Private _direction As CountingPatternsDirectionEnumeration = CountingPatternsDirectionEnumeration.Ascend

        <Browsable(True), SmartPropertyGrid.PropertyValueDisplayedAs({"Ascending", "Descending"})>
        Public Property Direction() As CountingPatternsDirectionEnumeration
            Get
                Return _direction
            End Get
            Set(ByVal value As CountingPatternsDirectionEnumeration)
                _direction = value

            End Set
        End Property

        ''' <summary>
        ''' Upper bound of the count-by draw. GenerateNewData passes this value + 1 to Random.Next,
        ''' so this value itself can be drawn.
        ''' </summary>
        Private _countByHigh As Integer = 9

        <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
        Property CountByHigh() As Integer
            Get
                Return _countByHigh
            End Get
            Set(ByVal value As Integer)
                _countByHigh = value

            End Set
        End Property

        ''' <summary>
        ''' Lower bound of the count-by draw. GenerateNewData runs it through CheckMinValue against
        ''' CountByHigh before drawing.
        ''' </summary>
        Private _countByLow As Integer = 1

        <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
        Property CountByLow() As Integer
            Get
                Return _countByLow
            End Get
            Set(ByVal value As Integer)
                _countByLow = value

            End Set
        End Property

        ''' <summary>
        ''' Lower bound of the start-at draw. GenerateNewData runs it through CheckMinValue against
        ''' StartAtHigh before drawing.
        ''' </summary>
        Private _startAtLow As Integer = 1

        <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
        Property StartAtLow() As Integer
            Get
                Return _startAtLow
            End Get
            Set(ByVal value As Integer)
                _startAtLow = value

            End Set
        End Property

        ''' <summary>
        ''' Upper bound of the start-at draw. GenerateNewData draws with this value + 1 as the
        ''' exclusive limit, so this value is included.
        ''' </summary>
        Private _startAtHigh As Integer = 9

        <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
        Property StartAtHigh() As Integer
            Get
                Return _startAtHigh
            End Get
            Set(ByVal value As Integer)
                _startAtHigh = value

            End Set
        End Property

        ''' <summary>
        ''' SetHints hands this to every value set, and each exercise then applies the value set's
        ''' hints to its table.
        ''' </summary>
        Private _hints As HintsEnumeration = HintsEnumeration.None

        <Browsable(True), SmartPropertyGrid.PropertyValueDisplayedAs({"None", "10%", "20%", "25%", "33%", "50%", "100%"})>
        Public Property Hints() As HintsEnumeration
            Get
                Return _hints
            End Get
            Set(ByVal value As HintsEnumeration)
                _hints = value

            End Set
        End Property

        Private _cellSize As Integer = 40

        <Browsable(True), SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 25, 100)>
        Property CellSize() As Integer
            Get
                Return _cellSize
            End Get
            Set(ByVal value As Integer)
                _cellSize = value

            End Set
        End Property

        Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

        <Browsable(True), SmartPropertyGrid.PropertyValueDisplayedAs({"Normal", "Balanced"})>
        Public Property Distribution() As DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As DistributionEnumeration)
                _distribution = value

            End Set
        End Property
#End Region

#Region " Exercise Set Properties "
        ''' <summary>
        ''' Appends this set's entries under the category returned by GetInitialProperties, then
        ''' calls GetFinalProperties to add the remaining entries.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim mainPropEnum As SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim propEnum As SmartPropertyGrid.PropertyEnumerator = Nothing

            mainPropEnum = GetInitialProperties(propGrid)

            'Exercise Set
            propEnum = propGrid.AppendProperty(mainPropEnum, 5, "Number of Counts", Me, NameOf(NumberOfCounts), "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "Sets the number of counts for the set. Range 5 to 20."

            propEnum = propGrid.AppendProperty(mainPropEnum, 3, "Direction", Me, NameOf(Direction), "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnum.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
            ' HeightMultiplier equals the number of displayed values, so each radio button gets
            ' its own row: two for Direction and seven for Hints below.
            propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
            propEnum.Property.Comment = "Sets whether the count will be ascending or descending."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            propEnum = propGrid.AppendProperty(mainPropEnum, 3, "Hints", Me, NameOf(Hints), "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnum.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
            propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propEnum.Property.Comment = "Sets the pecentage of solution hints."

            propEnum = propGrid.AppendProperty(mainPropEnum, 5, "Cell Size", Me, NameOf(CellSize), "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
            ' Cell size is read only in RefreshStructure, so this entry is tagged Refresh rather
            ' than Update or Generate.
            propEnum.Property.Tag = PropertyTagEnumeration.Refresh

            'Regeneration Properties
            propEnum = propGrid.AppendSubCategory(mainPropEnum, 1, "Count By")
            ' The range text uses N0 in the current culture so it matches the validator limits
            ' with the culture's group separator. Under en-US, for example, the Start At text
            ' below reads "-9,999 to 9,999".
            Dim range As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            Dim rangeEnum As SmartPropertyGrid.PropertyEnumerator = Nothing

            rangeEnum = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "CountByHigh", "")
            rangeEnum.Property.Comment = "Sets the high end of the count-by value range. Valid values: " & range
            rangeEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            rangeEnum = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "CountByLow", "")
            rangeEnum.Property.Comment = "Sets the low end of the count-by value range. Valid values: " & range
            rangeEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propEnum = propGrid.AppendSubCategory(mainPropEnum, 1, "Start At")
            range = (-9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            rangeEnum = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "StartAtHigh", "")
            rangeEnum.Property.Comment = "Sets the high end of the start-at value range. Valid values: " & range
            rangeEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            rangeEnum = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "StartAtLow", "")
            rangeEnum.Property.Comment = "Sets the low end of the start-at value range. Valid values: " & range
            rangeEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)
        End Sub
#End Region

#Region " Creation "
        ''' <summary>
        ''' Sets the defaults for a new set: the XML element name, the title and the instructions.
        ''' It also turns off the answer bank, answer lines and background grid.
        ''' </summary>
        Public Sub New()
            ElementName = "Numeration.CountingPatterns"
            Name = "Counting Patterns"
            Instructions.Text = "Complete the counting tables."
            Title.Text = Name
            HasAnswerBank = False
            Appearance.HasAnswerLines = False
            Appearance.HasBackgroundGrid = False
        End Sub
#End Region

#Region " Class Functions "
        ''' <summary>
        ''' New pairs come first because every later step loops over ValueSets. Then hints,
        ''' solutions and instructions are set on each value set, then the exercises that wrap them
        ''' are built with their table structures, and the base call runs last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetHints()
            SetSolutions()
            SetPatternInstructions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After loading, ReadElement has already filled ValueSets, so no pairs are drawn. SetHints
        ''' and SetPatternInstructions are not called, so the value sets' hints and instructions are
        ''' used as read, while solutions, exercises and formatting are rebuilt.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Runs the base refresh first, then pushes fonts, colours and cell size into each exercise
        ''' and recomputes its size.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Follows the same chain as ExerciseSetGenerate but skips GenerateNewData, so the drawn
        ''' CountBy and CountFrom pairs are kept while exercises are recreated and reformatted.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetHints()
            SetSolutions()
            SetPatternInstructions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Draws NumberOfExercises pairs. A duplicate pair is retried, and if the last try is still
        ''' a duplicate it is accepted anyway and counted in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim valueSet As CountingPatternsValueSet
            Dim test As Integer

            Dim currentCountByLow As Integer = CountByLow
            Dim currentCountByHigh As Integer = CountByHigh
            Dim currentStartAtLow As Integer = StartAtLow
            Dim currentStartAtHigh As Integer = StartAtHigh

            ' Random.Next throws when its lower bound exceeds its upper bound, so the low bounds
            ' are checked against the highs before any draw. The highs get + 1 because Next
            ' excludes its upper bound.
            currentCountByLow = MyMath.Utilities.CheckMinValue(currentCountByLow, currentCountByHigh)
            currentStartAtLow = MyMath.Utilities.CheckMinValue(currentStartAtLow, currentStartAtHigh)

            ValueSets.Clear()
            DuplicateCount = 0

            For i = 0 To NumberOfExercises - 1
                'Create new value set.
                test = 0
                ' Because test starts at 0, the loop makes at most 1001 draws; on the last one a
                ' duplicate is added, and the loop ends when test passes 1000. Example: CountBy 1
                ' to 9 and StartAt 1 to 9 allow 81 distinct pairs, so 90 exercises force at least
                ' 9 duplicates, each costing 1001 draws.
                While test <= 1000
                    valueSet = New CountingPatternsValueSet
                    valueSet.CountBy = My.Forms.FormWorkspace.MyRandom.Next(currentCountByLow, currentCountByHigh + 1)
                    valueSet.CountFrom = My.Forms.FormWorkspace.MyRandom.Next(currentStartAtLow, currentStartAtHigh + 1)

                    'Test for duplicates.
                    If Not IsDuplicate(valueSet) Then
                        ValueSets.Add(valueSet)
                        Exit While
                    Else
                        If test = 1000 Then
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                    test += 1
                End While
            Next

            ' Flags the set when any pair had to be repeated.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Scans the collection in order. A pair counts as a duplicate only when both CountBy and
        ''' CountFrom match an existing set, so the same step from a different start is allowed.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As CountingPatternsValueSet) As Boolean
            For i = 0 To ValueSets.Count - 1
                If ValueSets(i).CountBy = valueSet.CountBy And ValueSets(i).CountFrom = valueSet.CountFrom Then
                    Return True
                End If
            Next
            Return False
        End Function

        Private Sub SetPatternInstructions()
            For Each valueSet As CountingPatternsValueSet In ValueSets
                valueSet.SetPatternInstructions()
            Next
        End Sub

        ''' <summary>
        ''' Copies the cell count onto each value set before that value set's hints are set.
        ''' </summary>
        Private Sub SetHints()
            For Each valueSet As CountingPatternsValueSet In ValueSets
                valueSet.NumberOfCounts = NumberOfCounts
                valueSet.SetHints(Hints)
            Next
        End Sub

        ''' <summary>
        ''' Stores Direction on each value set before CalculateSolution runs. SetupAfterOpen and
        ''' ExerciseSetUpdate go through this too, so their solutions follow the current direction.
        ''' </summary>
        Private Sub SetSolutions()
            For Each valueSet As CountingPatternsValueSet In ValueSets
                valueSet.Direction = Direction
                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Discards the existing exercises and wraps each value set by reference. The exercise
        ''' records its position as ExerciseIndex, which EditItem later uses to address the answer
        ''' bank.
        ''' </summary>
        Sub CreateExercises()
            Dim countingPatternsExercises As CountingPatternsExercise

            Items.Clear()

            For index As Integer = 0 To ValueSets.Count - 1
                countingPatternsExercises = New CountingPatternsExercise(ValueSets(index))
                countingPatternsExercises.ExerciseIndex = index
                Items.Add(countingPatternsExercises)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each ptr As Exercise In Items
                ptr.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Works in two passes: it formats every exercise first, then runs CalculateDimensions,
        ''' which reads the table and label sizes that RefreshStructureFormat has just set.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each ptr As CountingPatternsExercise In Items
                ptr.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
                ptr.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each ptr As CountingPatternsExercise In Items
                ptr.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Applies one scrambled index list to both collections so each exercise stays beside the
        ''' value set it wraps. Entries are copied to temporary collections first because clearing
        ''' the originals would lose the references.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim values As New TCollection(Of CountingPatternsValueSet)
            Dim exercises As New ItemCollection
            Dim scrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            For i = 0 To ValueSets.Count - 1
                values.Add(ValueSets(scrambledIntegers(i)))
                exercises.Add(Items(scrambledIntegers(i)))
            Next

            ValueSets.Clear()
            Items.Clear()

            For Each valueSet In values
                ValueSets.Add(valueSet)
            Next
            For Each exercise In exercises
                Items.Add(exercise)
            Next
        End Sub
#End Region

#Region " Xml Functions "
        ''' <summary>
        ''' Writes one element named by ElementName. It holds the General properties, the base
        ''' content and a ValueSets element with one child per value set, which is the shape
        ''' ReadElement reads back.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As CountingPatternsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next

            writer.WriteEndElement() 'ValueSets
            writer.WriteEndElement() ' ExerciseSet_ElementName

            Return writer
        End Function

        ''' <summary>
        ''' Writes only the settings and base options, without any value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Reads settings and base content, then finds the first ValueSets descendant. For each of
        ''' its child elements, it passes that child's own child elements to a new value set's
        ''' ReadXml and appends the result to ValueSets.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            Dim iterator2 As XPathNodeIterator
            iterator2 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iterator2.MoveNext()
            iterator2 = iterator2.Current.SelectChildren(XPathNodeType.Element)
            If iterator2.Count > 0 Then
                Dim valueSet As CountingPatternsValueSet
                Dim iterator3 As XPathNodeIterator
                Do While iterator2.MoveNext
                    valueSet = New CountingPatternsValueSet
                    iterator3 = iterator2.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(iterator3)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End Sub
#End Region

#Region " Item Editing "
        ''' <summary>
        ''' Only exercises of this set's type are edited. After a confirmed edit, the answer bank
        ''' entry at the exercise's index is replaced with its recalculated solution text and True
        ''' is returned; every other path returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing Then
                Return False
            End If

            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As CountingPatternsExercise

                exercise = TryCast(item, CountingPatternsExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If

            Return False
        End Function
#End Region

#Region " Cloning "
        ''' <summary>
        ''' MemberwiseClone copies references, so ValueSets is cloned separately to keep the copy
        ''' from sharing the original's list. The base Clone then finishes the inherited members.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'Creates new memory locations for all members.
            Dim local As CountingPatterns = New CountingPatterns
            local = DirectCast(MemberwiseClone(), CountingPatterns)

            local._valueSets = DirectCast(ValueSets.Clone, TCollection(Of CountingPatternsValueSet))

            local = DirectCast(MyBase.Clone(local), CountingPatterns)

            Return local
        End Function
#End Region

    End Class
End Namespace
