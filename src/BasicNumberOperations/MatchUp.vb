' Generates and maintains a set of match-up arithmetic exercises, each holding a fixed number of
' random operand pairs for the operations chosen in the property grid. GenerateNewData fills
' ValueSets with one MatchUpValueSet per exercise. Each set then gets its matching indexes and
' solutions, is wrapped in a MatchUpExercise in Items, and is laid out by CreateStructure and
' RefreshStructure. ValueSets and Items are kept parallel by position, and Shuffle reorders both
' with the same permutation. Settings are saved and read under the "General" group, and the value
' sets go in a separate ValueSets XML element so an opened document can be rebuilt without drawing
' new numbers.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.XML

Namespace BasicNumberOperations
    ''' <summary>
    ''' Exercise set whose exercises each ask the student to match questions with answers, built
    ''' from the operand pairs stored in ValueSets.
    ''' </summary>
    Public Class MatchUp
        Inherits ExerciseSet

        ''' <summary>
        ''' Holds one value set per exercise. After CreateExercises, entry i backs Items(i). Clone
        ''' swaps this reference for a cloned collection so the copy does not share the list.
        ''' </summary>
        Private _valueSets As New TCollection(Of MatchUpValueSet)

        Public ReadOnly Property ValueSets As TCollection(Of MatchUpValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Count of operand pairs in each exercise. The 1 to 30 limit is applied only by the grid
        ''' validator; the setter accepts any value.
        ''' </summary>
        Private _numberOfMatchUps As Integer = 10

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 30)>
        Public Property NumberOfMatchUps() As Integer
            Get
                Return _numberOfMatchUps
            End Get

            Set(ByVal Value As Integer)
                _numberOfMatchUps = Value
            End Set
        End Property

        ''' <summary>
        ''' Read as a set of bits by GetSelectedOperationArray rather than as a single choice.
        ''' Because the grid shows it with checkboxes, several operations can be selected at once.
        ''' </summary>
        Private _operation As OperationEnumerations = OperationEnumerations.Addition

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Addition", "Subtraction", "Multiplication", "Division")>
        Public Property Operation() As OperationEnumerations
            Get
                Return _operation
            End Get

            Set(ByVal Value As OperationEnumerations)
                _operation = Value
            End Set
        End Property

        ''' <summary>
        ''' The first-operand limits bound the first drawn value. For division they bound the
        ''' quotient instead, because the dividend is built as a product.
        ''' </summary>
        Private _firstValueRangeHigh As Integer = 20

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)>
        Public Property FirstValueRangeHigh() As Integer
            Get
                Return _firstValueRangeHigh
            End Get

            Set(ByVal Value As Integer)
                _firstValueRangeHigh = Value
            End Set
        End Property

        ''' <summary>
        ''' Before use, this low value is passed to Utilities.CheckMinValue together with
        ''' FirstValueRangeHigh. The setter itself does not compare it with the high value.
        ''' </summary>
        Private _firstValueRangeLow As Integer = 1

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)>
        Public Property FirstValueRangeLow() As Integer
            Get
                Return _firstValueRangeLow
            End Get

            Set(ByVal Value As Integer)
                _firstValueRangeLow = Value
            End Set
        End Property

        Private _secondValueRangeHigh As Integer = 20

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)>
        Public Property SecondValueRangeHigh() As Integer
            Get
                Return _secondValueRangeHigh
            End Get

            Set(ByVal Value As Integer)
                _secondValueRangeHigh = Value
            End Set
        End Property

        ''' <summary>
        ''' Before use, this value is passed to Utilities.CheckMinValue together with
        ''' SecondValueRangeHigh. For division, the second range supplies the divisor.
        ''' </summary>
        Private _secondValueRangeLow As Integer = 1

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)>
        Public Property SecondValueRangeLow() As Integer
            Get
                Return _secondValueRangeLow
            End Get

            Set(ByVal Value As Integer)
                _secondValueRangeLow = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed to each exercise in RefreshStructure. Its grid tag is ExerciseSetUpdate, unlike
        ''' the generate-tagged operand settings.
        ''' </summary>
        Private _matchingOptions As MatchingEnumeration = MatchingEnumeration.LettersAndLines

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Letters", "Lines", "Letters and Lines")>
        Public Property MatchingOptions() As MatchingEnumeration
            Get
                Return _matchingOptions
            End Get

            Set(ByVal Value As MatchingEnumeration)
                _matchingOptions = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed unchanged to each exercise's RefreshStructureFormat. It is a layout value only
        ''' and does not affect the generated numbers.
        ''' </summary>
        Private _matchUpWidth As Integer = 700

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 100, 1400)>
        Public Property MatchUpWidth() As Integer
            Get
                Return _matchUpWidth
            End Get

            Set(ByVal Value As Integer)
                _matchUpWidth = Value
            End Set
        End Property

        Private _matchItemSpacing As Integer = 8

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 40)>
        Public Property MatchItemSpacing() As Integer
            Get
                Return _matchItemSpacing
            End Get

            Set(ByVal Value As Integer)
                _matchItemSpacing = Value
            End Set
        End Property

        ''' <summary>
        ''' Adds this class's settings to the grid between the shared GetInitialProperties and
        ''' GetFinalProperties calls. Each tag records what a change should trigger: count,
        ''' operation and ranges are tagged ExerciseSetGenerate, matching options ExerciseSetUpdate,
        ''' and width and spacing Refresh.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim catEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            propEnum = GetInitialProperties(propGrid)

            catEnum = propGrid.AppendProperty(propEnum, 5, "Number of Match-Ups", Me, "NumberOfMatchUps", "")
            catEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            catEnum.Property.Comment = "Sets the number of match-up operations in each exercise. Range 1 to 30."

            catEnum = propGrid.AppendProperty(propEnum, 4, "Match Item Spacing", Me, "MatchItemSpacing", "")
            catEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            catEnum.Property.Comment = "Sets the vertical spacing between match items in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 40."

            catEnum = propGrid.AppendProperty(propEnum, 2, "Operation", Me, "Operation", "")
            catEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            catEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            ' Sets the row height to the number of displayed values so every checkbox shows at
            ' once: four operations give four rows.
            catEnum.Property.HeightMultiplier = catEnum.Property.Value.GetDisplayedValues().Length
            catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            catEnum.Property.Comment = "Sets the operations. NOTE: If no operations are selected, the activity will default to the addition operation."

            Dim propEnum2 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            ' Each subcategory groups one operand's high and low limits, and both limits carry the
            ' ExerciseSetGenerate tag.
            catEnum = propGrid.AppendSubCategory(propEnum, 1, "First Value")
            propEnum2 = propGrid.AppendProperty(catEnum, 1, "Range High", Me, "FirstValueRangeHigh", "")
            propEnum2.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 999."
            propEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propEnum2 = propGrid.AppendProperty(catEnum, 1, "Range Low", Me, "FirstValueRangeLow", "")
            propEnum2.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 999."
            propEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            catEnum = propGrid.AppendSubCategory(propEnum, 1, "Second Value")
            propEnum2 = propGrid.AppendProperty(catEnum, 1, "Range High", Me, "SecondValueRangeHigh", "")
            propEnum2.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 999."
            propEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propEnum2 = propGrid.AppendProperty(catEnum, 1, "Range Low", Me, "SecondValueRangeLow", "")
            propEnum2.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 999."
            propEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            catEnum = propGrid.AppendProperty(propEnum, 3, "Matching Options", Me, "MatchingOptions", "")
            catEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            catEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' With three matching choices displayed, the radio group gets three rows.
            catEnum.Property.HeightMultiplier = catEnum.Property.Value.GetDisplayedValues().Length
            catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            catEnum.Property.Comment = "Sets how the matches are indicated."

            catEnum = propGrid.AppendProperty(propEnum, 5, "Width", Me, "MatchUpWidth", "")
            catEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            catEnum.Property.Comment = "Sets the width of each match-up exercise in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 1400"
            catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

            Call GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' A new set starts with a single exercise and no answer bank. ElementName is the XML
        ''' element name that WriteElement writes.
        ''' </summary>
        Public Sub New()

            ElementName = "BasicNumberOperations.MatchUp"
            Me.Name = "Match-Ups"
            Me.Instructions.Text = "Match the answer with the question."
            Me.Title.Text = Me.Name
            Me.HasAnswerBank = False
            Me.NumberOfExercises = 1

        End Sub

        ''' <summary>
        ''' The order matters. Matching indexes and solutions need the freshly drawn values,
        ''' exercises are created from the value sets, and structure is built on those exercises.
        ''' Only then does the base generation run.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()

            Call GenerateNewData()
            Call SetMatchingIndexes()
            Call SetSolutions()
            Call CreateExercises()
            Call CreateStructure()
            Call MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' Skips GenerateNewData and SetMatchingIndexes so the value sets loaded by ReadElement are
        ''' used as read. Only solutions and exercises are rebuilt, and the layout is refreshed
        ''' before the base setup runs.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

            Call SetSolutions()
            Call CreateExercises()
            Call CreateStructure()
            Call RefreshStructure()
            Call MyBase.SetupAfterOpen(width)

        End Sub

        ''' <summary>
        ''' The base refresh runs first, then each match-up exercise is reformatted with the current
        ''' appearance, width, matching option and spacing.
        ''' </summary>
        Public Overrides Sub Refresh()

            Call MyBase.Refresh()
            Call RefreshStructure()

        End Sub

        ''' <summary>
        ''' Keeps the existing operands and recomputes only the matching indexes and solutions, then
        ''' calls the base update. Items are not recreated here.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()

            Call SetMatchingIndexes()
            Call SetSolutions()
            Call MyBase.ExerciseSetUpdate()

        End Sub

        ''' <summary>
        ''' Replaces all value sets. Each of NumberOfExercises sets receives NumberOfMatchUps
        ''' operand pairs. DuplicateCount is reset, and then counts pairs that had to be accepted as
        ''' repeats.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim opValSet As MatchUpValueSet
            Dim selectedOperations As New ArrayList

            ' GetSelectedOperationArray falls back to Addition, so the list it returns has at
            ' least one entry.
            selectedOperations = GetSelectedOperationArray()

            If selectedOperations.Count = 0 Then Exit Sub

            ValueSets.Clear()
            DuplicateCount = 0

            For i As Integer = 0 To NumberOfExercises - 1

                opValSet = New MatchUpValueSet
                opValSet.AddOperationValuesCollection(GetOperationValuesCollection(selectedOperations))
                ValueSets.Add(opValSet)

            Next

            ' ShowDuplicates is only turned on here, never turned off.
            If DuplicateCount > 0 Then ShowDuplicates = True

        End Sub

        ''' <summary>
        ''' Builds one exercise's operand pairs. Each pair picks a random selected operation, draws
        ''' values for it and is retried while it repeats a pair already in this collection.
        ''' </summary>
        Private Function GetOperationValuesCollection(ByVal selectedOperations As ArrayList) As TCollection(Of OperationValues)

            Dim opValCollection As New TCollection(Of OperationValues)
            Dim opValues As OperationValues
            Dim rangeLow1 As Integer = FirstValueRangeLow
            Dim rangeHigh1 As Integer = FirstValueRangeHigh
            Dim rangeLow2 As Integer = SecondValueRangeLow
            Dim rangeHigh2 As Integer = SecondValueRangeHigh

            ' Both low limits go through CheckMinValue with their matching high limits before any
            ' value is drawn.
            rangeLow1 = Utilities.CheckMinValue(rangeLow1, rangeHigh1)
            rangeLow2 = Utilities.CheckMinValue(rangeLow2, rangeHigh2)

            Dim maxValue1 As Integer
            Dim maxValue2 As Integer
            Dim tryCount As Integer
            Dim currentOperation As OperationEnumeration
            Dim opListIndex As Integer

            For index As Integer = 0 To NumberOfMatchUps - 1

                ' Retry trace: attempts run with tryCount 0 through 1000, so there are at most
                ' 1001 draws. A non-repeating pair is added and ends the loop at once. On the
                ' attempt with tryCount 1000 a repeat is added anyway and counted. The increment
                ' to 1001 then stops the loop, so every index adds exactly one pair.
                tryCount = 0

                Do

                    ' The upper bound of Random.Next is exclusive, so this picks an index from 0
                    ' to Count - 1.
                    opListIndex = My.Forms.FormWorkspace.MyRandom.Next(0, selectedOperations.Count)
                    currentOperation = CType(selectedOperations(opListIndex), OperationEnumeration)
                    opValues = New OperationValues

                    Select Case currentOperation

                        Case OperationEnumeration.Addition

                            ' Adding 1 makes the high limit reachable. For a range of 1 to 20 the
                            ' call is Next(1, 21).
                            maxValue1 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                            maxValue2 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow2, rangeHigh2 + 1)

                        Case OperationEnumeration.Subtraction

                            ' Redraws, up to 101 × 101 times, until the first value is at least
                            ' the second, so the difference is not negative. If no such pair is
                            ' drawn in that many tries, the last drawn pair is kept.
                            For maxIndex1 As Integer = 0 To 100
                                maxValue1 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                                For maxIndex2 As Integer = 0 To 100
                                    maxValue2 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow2, rangeHigh2 + 1)
                                    If maxValue1 >= maxValue2 Then Exit For
                                Next
                                If maxValue1 >= maxValue2 Then Exit For
                            Next

                        Case OperationEnumeration.Multiplication

                            maxValue1 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                            maxValue2 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow2, rangeHigh2 + 1)

                        Case OperationEnumeration.Division

                            maxValue1 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                            maxValue2 = My.Forms.FormWorkspace.MyRandom.Next(rangeLow2, rangeHigh2 + 1)
                            ' The dividend is built as quotient times divisor so every division
                            ' comes out whole. For example, draws of 6 and 4 give 24 ÷ 4 = 6. The
                            ' dividend can therefore be larger than the first range's high limit.
                            maxValue1 = maxValue1 * maxValue2

                    End Select

                    opValues.Value1 = maxValue1
                    opValues.Value2 = maxValue2
                    opValues.Operation = currentOperation

                    ' Repeats are checked only against the pairs already chosen for this exercise,
                    ' not against other exercises.
                    If Not IsDuplicate(opValues, opValCollection) Then

                        opValCollection.Add(opValues)
                        Exit Do

                    ElseIf tryCount = 1000 Then
                        opValCollection.Add(opValues)
                        DuplicateCount += 1
                    End If

                    tryCount += 1

                Loop While tryCount <= 1000

            Next

            Return opValCollection

        End Function

        ''' <summary>
        ''' A pair counts as a repeat only when both operands and the operation all match. Order
        ''' matters, so 3 + 5 and 5 + 3 are different pairs.
        ''' </summary>
        Private Shared Function IsDuplicate(ByVal opValues As OperationValues, ByVal opValuesCollection As TCollection(Of OperationValues)) As Boolean

            For index As Integer = 0 To opValuesCollection.Count - 1
                If opValuesCollection(index).Value1 = opValues.Value1 And opValuesCollection(index).Value2 = opValues.Value2 And opValuesCollection(index).Operation = opValues.Operation Then
                    Return True
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Decodes the Operation value as bits: 1 adds Addition, 2 Subtraction, 4 Multiplication
        ''' and 8 Division. For example, 5 yields Addition and Multiplication. The list always keeps
        ''' that order.
        ''' </summary>
        Private Function GetSelectedOperationArray() As ArrayList

            Dim opArray As New ArrayList

            Select Case CType(Me.Operation, Integer)

                Case 1, 3, 5, 7, 9, 11, 13, 15

                    opArray.Add(OperationEnumeration.Addition)

            End Select

            Select Case CType(Me.Operation, Integer)

                Case 2, 3, 6, 7, 10, 11, 14, 15

                    opArray.Add(OperationEnumeration.Subtraction)

            End Select

            Select Case CType(Me.Operation, Integer)

                Case 4, 5, 6, 7, 12, 13, 14, 15

                    opArray.Add(OperationEnumeration.Multiplication)

            End Select

            Select Case CType(Me.Operation, Integer)

                Case 8, 9, 10, 11, 12, 13, 14, 15

                    opArray.Add(OperationEnumeration.Division)

            End Select

            ' Values with none of the four bits, such as 0, leave the list empty. Addition is then
            ' used, as the grid comment promises.
            If opArray.Count = 0 Then

                opArray.Add(OperationEnumeration.Addition)

            End If

            Return opArray

        End Function

        ''' <summary>
        ''' Each value set derives its own matching indexes. This runs on generate and update, but
        ''' not after opening a document.
        ''' </summary>
        Private Sub SetMatchingIndexes()

            For Each valueSet As MatchUpValueSet In Me.ValueSets

                valueSet.SetMatchingIndexes()

            Next

        End Sub

        ''' <summary>
        ''' Each value set recalculates its solutions from its stored operands. It is called on
        ''' every generate, open and update.
        ''' </summary>
        Private Sub SetSolutions()

            For Each valueSet As MatchUpValueSet In Me.ValueSets

                valueSet.CalculateSolution()

            Next

        End Sub

        ''' <summary>
        ''' Rebuilds Items from scratch, one exercise per value set. ExerciseIndex records the
        ''' position and is later used by EditItem to address the answer bank.
        ''' </summary>
        Public Sub CreateExercises()

            Me.Items.Clear()
            Dim exercise As MatchUpExercise

            For index As Integer = 0 To Me.ValueSets.Count - 1

                exercise = New MatchUpExercise(Me.ValueSets(index))
                exercise.ExerciseIndex = index
                Me.Items.Add(exercise)

            Next

        End Sub

        Public Sub CreateStructure()

            For Each currentExercise As Exercise In Me.Items

                currentExercise.CreateStructure()

            Next

        End Sub

        ''' <summary>
        ''' Formats every exercise first, then sets the shared answer-line width, and only then
        ''' computes each exercise's dimensions. Each item is cast to MatchUpExercise, which
        ''' CreateExercises guarantees.
        ''' </summary>
        Public Sub RefreshStructure()

            For Each exercise As MatchUpExercise In Me.Items

                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Me.MatchUpWidth, Me.MatchingOptions, Me.MatchItemSpacing)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

            Next

            Call SetAnswerLines()

            For Each exercise As MatchUpExercise In Me.Items

                exercise.CalculateDimensions()

            Next

        End Sub

        ''' <summary>
        ''' Uses two passes so that all answer lines get the same width. The first pass finds the
        ''' widest answer label, and the second applies it to every exercise. For example, widths
        ''' 40, 55 and 30 give 55 for all. With no items nothing is set.
        ''' </summary>
        Public Sub SetAnswerLines()

            Dim currentExercise As Exercise
            Dim maxWidth As Integer
            Dim width As Integer

            For Each currentExercise In Me.Items

                width = currentExercise.AcquireAnswerLabelWidth()

                If width > maxWidth Then maxWidth = width

            Next

            For Each currentExercise In Me.Items

                currentExercise.AnswerLineWidth = maxWidth
                currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)

            Next

        End Sub

        ''' <summary>
        ''' Applies one scrambled index list to both ValueSets and Items, so after the shuffle
        ''' ValueSets(i) still backs Items(i). This relies on both lists having the same count.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim valSets As New TCollection(Of MatchUpValueSet)
            Dim exercises As New ItemCollection
            Dim intList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)

            For index As Integer = 0 To Me.ValueSets.Count - 1

                ' The entries are taken into separate lists before the originals are cleared, because
                ' clearing would remove the source being read from.
                valSets.Add(Me.ValueSets(intList(index)))
                exercises.Add(CType(Me.Items(intList(index)), Exercise))

            Next

            ' Both lists are cleared and refilled in the new order. The existing collection
            ' objects are kept rather than replaced.
            Me.ValueSets.Clear()
            Me.Items.Clear()

            For Each valSet As MatchUpValueSet In valSets

                Me.ValueSets.Add(valSet)

            Next

            For Each currentExercise As Exercise In exercises

                Me.Items.Add(currentExercise)

            Next

        End Sub

        ''' <summary>
        ''' Writes this set's element with its General properties and then the base content. The
        ''' value sets follow inside a ValueSets child, which is the layout ReadElement expects. The
        ''' two WriteEndElement calls close ValueSets and then this element.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            'Write matchup ValueSets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As MatchUpValueSet In Me.ValueSets
                ' write valueSet under ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            ' Closes the ValueSets wrapper element.
            writer.WriteEndElement()

            ' Closes this set's own element.
            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Writes only the settings and the base options. No value sets are written, so reading
        ''' these options back gives no numbers.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer

        End Function

        ''' <summary>
        ''' Reads the settings and base data, then rebuilds ValueSets from the first ValueSets
        ''' element found at or below the current node. Each child element becomes one
        ''' MatchUpValueSet and is read from its own child elements. Sets are appended without
        ''' clearing the collection first.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPath.XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            'read ValueSets
            Dim valueSetIterator As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()
            ' Moves from the ValueSets wrapper to its child elements, one per stored value set.
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

            If valueSetIterator.Count > 0 Then

                Do While valueSetIterator.MoveNext()

                    Dim valueSet As New MatchUpValueSet
                    Dim valueSetChildrenIterator As XPath.XPathNodeIterator = valueSetIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                    valueSet.ReadXml(valueSetChildrenIterator)
                    Me.ValueSets.Add(valueSet)

                Loop

            End If

        End Sub

        ''' <summary>
        ''' Mirrors WriteOptions by reading only the General settings and the base options.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As XPath.XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)

        End Sub

        ''' <summary>
        ''' Returns True only when the item is a MatchUpExercise whose Edit returns True. In that
        ''' case the answer-bank entry at its ExerciseIndex is updated with its string solution
        ''' first. A Nothing item, a non-exercise item or any other exercise type returns False.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean

            If item Is Nothing Then

            ElseIf item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then

                'Are we editing a MatchUp?
                Dim editedExercise As MatchUpExercise = TryCast(item, MatchUpExercise)

                If editedExercise IsNot Nothing Then

                    If editedExercise.Edit = True Then
                        AnswerBank.ChangeAnswerBank(editedExercise.ExerciseIndex, editedExercise.AcquireStringSolution)
                        Return True
                    Else
                        Return False
                    End If

                End If

            End If

            Return False

        End Function

        ''' <summary>
        ''' MemberwiseClone copies field references, so _valueSets is replaced with a cloned
        ''' collection before the copy is passed to the Clone overload that takes an object.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim copy As MatchUp = CType(Me.MemberwiseClone(), MatchUp)
            copy._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of MatchUpValueSet))
            copy = CType(Clone(copy), MatchUp)

            Return copy

        End Function

    End Class

End Namespace
