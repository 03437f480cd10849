' Defines an exercise set of subtraction circle drills, where each exercise pairs one target
' number with ten ring numbers drawn from their own range, distribution and decimal settings. The
' property-grid settings feed GenerateNewData, which rebuilds ValueSets. SetSolutions marks each
' value set as subtraction and computes its answers, CreateExercises wraps each value set in an
' exercise, and CreateStructure and RefreshStructure lay the exercises out. ExerciseSetGenerate
' runs this chain from fresh data, while SetupAfterOpen runs it on value sets appended by
' ReadElement. ValueSets and Items stay index-aligned, and Shuffle keeps them that way by
' reordering both with one permutation.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.Properties.Editors

Namespace CircleDrills
    Public Class CircleDrillSubtraction
        Inherits DocData.ExerciseSet

        ''' <summary>
        ''' One value set per exercise, in exercise order. It is read-only to callers, but Clone
        ''' replaces the backing field _ValueSets directly.
        ''' </summary>
        Public ReadOnly Property ValueSets As TCollection(Of CircleDrillValueSet) = New TCollection(Of CircleDrillValueSet)

        ''' <summary>
        ''' When True, GenerateNewData keeps the existing targets and only draws targets for
        ''' exercises beyond the current count. Ring numbers are regenerated either way.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property LockEdit As Boolean

        ''' <summary>
        ''' The validator limits both target bounds to -9999..9999. Before any ranges are built,
        ''' GenerateNewData passes the low bound through Utilities.CheckMinValue together with the
        ''' high bound.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
        Public Property TargetRangeHigh As Integer = 10
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
        Public Property TargetRangeLow As Integer = 1

        <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")>
        Public Property TargetDistribution As DistributionEnumeration = DistributionEnumeration.Balanced

        ''' <summary>
        ''' Kept as a string. GenerateNewData turns it into a multiplier array with
        ''' Utilities.AcquireDecimalMultipliers and scales each drawn integer by one entry, picked
        ''' with Utilities.GetRandomCounter100.
        ''' </summary>
        <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property TargetDecimals As String = CStr(0)

        ''' <summary>
        ''' Stored on each value set as an integer through CInt, so SubtractFromTarget is 0 and
        ''' SubtractTarget is 1. Reordering the members would change what existing value sets mean.
        ''' </summary>
        Public Enum SubtractionDirectionEnumeration
            SubtractFromTarget
            SubtractTarget
        End Enum
        <Browsable(True), PropertyValueDisplayedAs("Subtract from Target", "Subtract Target")>
        Public Property SubtractionDirection As SubtractionDirectionEnumeration = SubtractionDirectionEnumeration.SubtractFromTarget

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
        Public Property RangeHigh As Integer = 10
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
        Public Property RangeLow As Integer = 1

        <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")>
        Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Balanced

        <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property Decimals As String = CStr(0)

        ''' <summary>
        ''' Passed to RefreshStructureFormat as the drill size. The grid comment gives the unit as
        ''' hundredths of an inch.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)>
        Public Property CircleDrillDisplaySize As Integer = 300

        ''' <summary>
        ''' GetInitialProperties supplies the parent entry under which the diameter and direction
        ''' go. Two subcategories, for the target and for the ring numbers, are added under the same
        ''' parent, and GetFinalProperties runs last. Each Tag marks the follow-up a change needs:
        ''' the diameter is tagged Refresh, the data settings ExerciseSetGenerate, and LockEdit has
        ''' no tag.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
            Dim propEnumI As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing
            Dim childPropEnumI As PropertyEnumerator = Nothing
            propEnumI = GetInitialProperties(propGrid)

            ' CircleDrillDisplaySize property
            propEnum = propGrid.AppendProperty(propEnumI, 5, "Drill Diameter", Me, NameOf(CircleDrillDisplaySize), "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Tag = PropertyTagEnumeration.Refresh
            propEnum.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

            ' SubtractionDirection
            propEnum = propGrid.AppendProperty(propEnumI, 3, "Subtraction Direction", Me, NameOf(SubtractionDirection), "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' Makes the row as tall as the number of options, so with two direction values each
            ' radio button gets its own line.
            propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
            propEnum.Property.Comment = "Determines whether numbers are subtracted from the target number or the target number is susbtracted from the numbers."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Matches the validator bounds, formatted for the user's culture, giving "-9,999 to
            ' 9,999" under en-US.
            Dim rangeString As String =
                    (-9999).ToString("N0", CultureInfo.CurrentCulture) & " to " &
                    (9999).ToString("N0", CultureInfo.CurrentCulture)

            ' ------------------
            ' Target Number
            ' ------------------
            propEnum = propGrid.AppendSubCategory(propEnumI, 1, "Target Number")

            ' LockEdit property
            childPropEnumI = propGrid.AppendProperty(propEnum, 2, "Locked", Me, NameOf(LockEdit), "")
            childPropEnumI.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            childPropEnumI.Property.Value.Look = New PropertyCheckboxLook
            childPropEnumI.Property.Comment =
            "Lock the target numbers at their current values. If locked, generating new values or making changes to range or distribution will have no effect on the target numbers."

            ' Target Range High
            childPropEnumI = propGrid.AppendProperty(propEnum, 1, "Range High", Me, NameOf(TargetRangeHigh), "")
            childPropEnumI.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " & rangeString
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Target Range Low
            childPropEnumI = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, NameOf(TargetRangeLow), "")
            childPropEnumI.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " & rangeString
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Target Distribution
            childPropEnumI = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, NameOf(TargetDistribution), "")
            childPropEnumI.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            childPropEnumI.Property.Value.Look = New PropertyRadioButtonLook
            childPropEnumI.Property.HeightMultiplier = childPropEnumI.Property.Value.GetDisplayedValues.Length
            childPropEnumI.Property.Comment = "Determines whether the target number has a normal or balanced distribution of values across the selected range."
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' TargetDecimals
            childPropEnumI = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, NameOf(TargetDecimals), "")
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            childPropEnumI.Property.Comment = "Sets the number of decimal places in the target number."

            '-------------------------------------
            ' Ring Numbers
            '-------------------------------------

            ' Ring Numbers section
            propEnum = propGrid.AppendSubCategory(propEnumI, 1, "Ring Numbers")

            ' RangeHigh
            childPropEnumI = propGrid.AppendProperty(propEnum, 1, "Range High", Me, NameOf(RangeHigh), "")
            childPropEnumI.Property.Comment = "Sets the high end of the value range for the ring numbers. Valid range: " & rangeString
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' RangeLow
            childPropEnumI = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, NameOf(RangeLow), "")
            childPropEnumI.Property.Comment = "Sets the low end of the value range for the ring numbers. Valid range: " & rangeString
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Distribution
            childPropEnumI = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, NameOf(Distribution), "")
            childPropEnumI.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            childPropEnumI.Property.Value.Look = New PropertyRadioButtonLook
            childPropEnumI.Property.HeightMultiplier = childPropEnumI.Property.Value.GetDisplayedValues.Length
            childPropEnumI.Property.Comment = "Determines whether the ring numbers have a normal or balanced distribution of values across the selected range."
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Decimals
            childPropEnumI = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, NameOf(Decimals), "")
            childPropEnumI.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            childPropEnumI.Property.Comment = "Sets the number of decimal places in each ring number."

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' ElementName also serves as the XML element name in WriteElement. The defaults are two
        ''' exercises with no answer lines, background grid, answer bank or duplicate warning.
        ''' </summary>
        Public Sub New()
            ElementName = "CircleDrills.CircleDrillSubtraction"
            Name = "Circle Drills Subtraction"
            NumberOfExercises = 2
            Instructions.Text = "Subtract."
            Title.Text = Name
            Appearance.HasAnswerLines = False
            Appearance.HasBackgroundGrid = False
            HasAnswerBank = False
            HasDuplicateWarning = False
        End Sub

        ''' <summary>
        ''' The order matters: solutions need the new values, exercises wrap value sets that already
        ''' have their solutions, and the structure needs the exercises. The base call comes last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Skips GenerateNewData so the loaded value sets survive. RefreshStructure then applies
        ''' the loaded fonts, colours and drill size.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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
        ''' Recomputes the solutions on the existing value sets without rebuilding the exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Targets are collected in valuesT first. When unlocked, NumberOfExercises fresh targets
        ''' are drawn. When locked, the existing targets are copied and only the shortfall is drawn:
        ''' with 3 value sets and NumberOfExercises 5, nCount is 2 and valuesT ends with 3 old plus
        ''' 2 new. ValueSets is then rebuilt, and the ring numbers are always regenerated.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim newValueSet As CircleDrillValueSet
            Dim rangeLowT As Integer = TargetRangeLow
            Dim rangeHighT As Integer = TargetRangeHigh
            Dim t As Decimal
            Dim valuesT As New List(Of Decimal)
            rangeLowT = Utilities.CheckMinValue(rangeLowT, rangeHighT)
            Dim rangeContainerT As TCollection(Of DigitRange) = Utilities.SetRanges(rangeLowT, rangeHighT)
            Dim multipliersT() As Decimal = Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)

            ' Ring Numbers
            Dim ringRangeLow As Integer = RangeLow
            Dim ringRangeHigh As Integer = RangeHigh
            Dim v As Decimal
            Dim values As New List(Of Decimal)
            ringRangeLow = Utilities.CheckMinValue(ringRangeLow, ringRangeHigh)
            Dim rangeContainer As TCollection(Of DigitRange) = Utilities.SetRanges(ringRangeLow, ringRangeHigh)
            Dim multipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)
            Dim nCount As Integer
            Dim keptIndex As Integer

            ' Target Number
            If LockEdit = False Then
                nCount = NumberOfExercises
            Else
                nCount = NumberOfExercises - ValueSets.Count
                ' If NumberOfExercises shrank below the kept count, nothing new is drawn and the
                ' loop below uses only the first NumberOfExercises kept targets.
                If nCount < 0 Then nCount = 0
                For keptIndex = 0 To ValueSets.Count - 1
                    valuesT.Add(ValueSets.Item(keptIndex).Target)
                Next
            End If

            Dim k As Integer
            ' Redraws while the value matches one already chosen. After the first draw plus 100
            ' repeats (k passes 100), the last draw is kept anyway, so repeats appear when the
            ' range offers fewer distinct values than needed.
            For j = 0 To nCount - 1
                k = 0
                Do
                    t = CDec(Utilities.GetDistributedRandomInteger(rangeLowT, rangeHighT, TargetDistribution, rangeContainerT))
                    t *= multipliersT(Utilities.GetRandomCounter100())
                    If Not IsDuplicate(t, valuesT) Then Exit Do
                    k += 1
                    If k > 100 Then Exit Do
                Loop
                valuesT.Add(t)
            Next

            ' Must follow the copy of kept targets into valuesT, because clearing first would lose
            ' the locked targets.
            ValueSets.Clear()
            DuplicateCount = 0
            For i = 0 To NumberOfExercises - 1
                newValueSet = New CircleDrillValueSet
                newValueSet.Target = valuesT.Item(i)
                ' Every value set takes the current set-level direction, so changing it affects
                ' every exercise on the next generate.
                newValueSet.SubtractionDirection = CInt(SubtractionDirection)

                ' The list is reused for each exercise, so clearing it limits the duplicate check
                ' to the ten numbers of one ring.
                values.Clear()
                ' Always ten ring numbers per drill, indices 0 through 9.
                For j = 0 To 9
                    k = 0
                    Do
                        v = CDec(Utilities.GetDistributedRandomInteger(ringRangeLow, ringRangeHigh, Distribution, rangeContainer))
                        v *= multipliers(Utilities.GetRandomCounter100())
                        If Not IsDuplicate(v, values) Then Exit Do
                        k += 1
                        If k > 100 Then Exit Do
                    Loop
                    values.Add(v)
                Next
                newValueSet.AddValues(values)
                ValueSets.Add(newValueSet)
            Next
        End Sub

        ''' <summary>
        ''' A linear scan with exact Decimal equality, which compares numeric value, so 1.0 equals
        ''' 1.00. A Nothing list counts as no duplicate.
        ''' </summary>
        Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values As List(Of Decimal)) As Boolean
            If values IsNot Nothing Then
                For i = 0 To values.Count - 1
                    If newValue = values.Item(i) Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' The operation is set before CalculateSolution so the solution is computed as a
        ''' subtraction.
        ''' </summary>
        Private Sub SetSolutions()
            Dim d As CircleDrillValueSet
            For Each d In ValueSets
                d.Operation = OperationType.Subtract
                d.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' ExerciseIndex records each exercise's position at creation, matching the index of its
        ''' value set.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear() ' clear out previous items

            Dim newExer As CircleDrillExercise ' exercise type
            Dim [eNum] As Integer
            For [eNum] = 0 To ValueSets.Count - 1
                newExer = New CircleDrillExercise(ValueSets.Item([eNum]), OperationType.Subtract)
                newExer.ExerciseIndex = [eNum]
                Items.Add(newExer) ' add new exercise
            Next
        End Sub

        Public Sub CreateStructure()
            For Each exerciseX As Exercise In Items
                exerciseX.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' The loop variable is typed CircleDrillExercise, so every entry in Items must be one; any
        ''' other item type raises an invalid cast.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim exerciseX As CircleDrillExercise
            For Each exerciseX In Items
                exerciseX.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
                exerciseX.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                exerciseX.CalculateDimensions()
            Next
        End Sub

        ' Context menu
        Public Overrides Sub Shuffle()

            ' A single scrambled index list drives both collections so each exercise stays paired
            ' with its value set. For example, indices {2, 0, 1} put old item 2 first, then 0,
            ' then 1. The new order is built in temporary collections before the originals are
            ' cleared and refilled.
            Dim newValueSets As New TCollection(Of CircleDrillValueSet)
            Dim newItems As New ItemCollection
            Dim indices As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim vi As Integer
            For vi = 0 To ValueSets.Count - 1
                newValueSets.Add(ValueSets.Item(indices.Item(vi)))
                newItems.Add(Items.Item(indices.Item(vi)))
            Next
            ValueSets.Clear()
            Items.Clear()
            For Each value As CircleDrillValueSet In newValueSets
                ValueSets.Add(value)
            Next
            For Each value As Exercise In newItems
                Items.Add(value)
            Next
        End Sub

        ' WriteXml method to convert data to xml file
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            ' Writes the settings first, then the base content, then one wrapper element holding
            ' each value set. ReadElement reads back in that same order.
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General") ' Properties

            writer = MyBase.WriteElement(writer)

            'Ring Numbers
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each d As CircleDrillValueSet In ValueSets
                writer = d.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement() ' EndElement
            Return writer
        End Function

        ''' <summary>
        ''' Saves only the settings and base options; no value sets are written.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ' Called by DocumentOpen.
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A missing iterator leaves the set unchanged without raising an error.
            If iterator Is Nothing Then Return

            ' Must come before the value sets are read, because each loaded set takes the
            ' SubtractionDirection read here.
            XmlUtilities.ReadProperties(iterator, Me, "General", False) ' Properties

            MyBase.ReadElement(iterator)

            'Ring Numbers
            Dim iter1 As XPathNodeIterator =
                    iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iter1.MoveNext()
            iter1 = iter1.Current.SelectChildren(XPathNodeType.Element)
            ' Each child element is one value set, and its own child elements are handed to
            ' ReadXml. Loaded sets are appended without clearing ValueSets first.
            If iter1.Count > 0 Then
                Dim iter2 As XPathNodeIterator
                Dim value As CircleDrillValueSet
                Do While iter1.MoveNext()
                    value = New CircleDrillValueSet
                    iter2 = iter1.Current.SelectChildren(XPathNodeType.Element)
                    value.ReadXml(iter2)
                    ' Operation and direction are set from the set level rather than from each
                    ' value set's XML.
                    value.Operation = OperationType.Subtract
                    value.SubtractionDirection = CInt(SubtractionDirection)
                    ValueSets.Add(value)
                Loop
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End Sub

        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            ' Returns False for Nothing, for non-exercise items and for exercises of other types.
            ' Otherwise it returns the result of the exercise's Edit.
            If item Is Nothing Then Return False
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim doc As CircleDrillExercise = TryCast(item, CircleDrillExercise)
                If doc IsNot Nothing Then Return doc.Edit()
            End If
            Return False
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone would leave the copy sharing this ValueSets collection, so its
            ' backing field is given ValueSets.Clone instead. The copy is then passed to the
            ' one-argument Clone overload, and that result is returned.
            Dim b As CircleDrillSubtraction = CType(MemberwiseClone(), CircleDrillSubtraction)
            b._ValueSets = CType(ValueSets.Clone, TCollection(Of CircleDrillValueSet))
            b = CType(Clone(b), CircleDrillSubtraction)
            Return b
        End Function
    End Class
End Namespace
