' Builds a multiplication circle-drill worksheet in which each exercise pairs one target number
' with ten ring numbers, all drawn at random from separate ranges, distributions and decimal
' settings for targets and rings. ExerciseSetGenerate runs GenerateNewData, SetSolutions,
' CreateExercises and CreateStructure in turn. SetupAfterOpen repeats the last three on value sets
' filled by ReadElement, so a reopened sheet keeps its numbers. ValueSets and the inherited Items
' list stay matched by index, since exercise N is built from value set N and Shuffle reorders both
' with one permutation. GetProperties exposes the settings in the property grid, and WriteElement
' and WriteOptions save them under "General".
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint

Namespace CircleDrills
    Public Class CircleDrillMultiplication
        Inherits DocData.ExerciseSet

        ''' <summary>
        ''' Holds one value set per exercise, with a target and its ring values. GenerateNewData
        ''' refills it, ReadElement appends to it, and CreateExercises builds Items from it in the
        ''' same order.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of CircleDrillValueSet)
        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of CircleDrillValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' When True, GenerateNewData reuses the targets already in ValueSets and draws new targets
        ''' only for exercises beyond them. Ring numbers are drawn again either way.
        ''' </summary>
        Private _lockEdit As Boolean
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property LockEdit() As Boolean
            Get
                Return _lockEdit
            End Get
            Set(ByVal value As Boolean)
                _lockEdit = value
            End Set
        End Property

        ''' <summary>
        ''' Upper end of the integer range for targets. GenerateNewData passes it with
        ''' TargetRangeLow to Utilities.CheckMinValue before drawing, so the grid validator's -9999
        ''' to 9999 is the only range check here.
        ''' </summary>
        Private _targetRangeHigh As Integer = 10
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
        Public Property TargetRangeHigh() As Integer
            Get
                Return _targetRangeHigh
            End Get
            Set(ByVal value As Integer)
                _targetRangeHigh = value
            End Set
        End Property

        Private _targetRangeLow As Integer = 1
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
        Public Property TargetRangeLow() As Integer
            Get
                Return _targetRangeLow
            End Get
            Set(ByVal value As Integer)
                _targetRangeLow = value
            End Set
        End Property

        Private _targetDistribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
        Public Property TargetDistribution() As Enumerations.DistributionEnumeration
            Get
                Return _targetDistribution
            End Get
            Set(ByVal value As Enumerations.DistributionEnumeration)
                _targetDistribution = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal setting for targets, kept as a string and edited through EditorDecimalPlaces.
        ''' GenerateNewData turns it into a multiplier array with
        ''' Utilities.AcquireDecimalMultipliers.
        ''' </summary>
        Private _targetDecimals As String = CStr(0)
        <System.ComponentModel.Browsable(True),
         System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
         System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property TargetDecimals() As String
            Get
                Return _targetDecimals
            End Get
            Set(ByVal value As String)
                _targetDecimals = value
            End Set
        End Property

        ''' <summary>
        ''' Ring settings mirror the target settings above and are read the same way in
        ''' GenerateNewData, but they apply to each of the ten ring values per exercise.
        ''' </summary>
        Private _rangeHigh As Integer = 10
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        Private _rangeLow As Integer = 1
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
        Public Property Distribution() As Enumerations.DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As Enumerations.DistributionEnumeration)
                _distribution = value
            End Set
        End Property

        Private _decimals As String = CStr(0)
        <System.ComponentModel.Browsable(True),
         System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
         System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property Decimals() As String
            Get
                Return _decimals
            End Get
            Set(ByVal value As String)
                _decimals = value
            End Set
        End Property

        ''' <summary>
        ''' Diameter of each drawn circle. RefreshStructure passes it to every exercise, so changing
        ''' it needs only a refresh, not new data.
        ''' </summary>
        Private _circleDrillDisplaySize As Integer = 300
        <System.ComponentModel.Browsable(True),
         SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 100, 700)>
        Public Property CircleDrillDisplaySize() As Integer
            Get
                Return _circleDrillDisplaySize
            End Get
            Set(ByVal value As Integer)
                _circleDrillDisplaySize = value
            End Set
        End Property

#Region "Properties"
        ''' <summary>
        ''' Builds the grid page between GetInitialProperties and GetFinalProperties. The diameter
        ''' sits in the main category, and the target and ring settings go in two subcategories
        ''' bound by property name to this object, so the name strings must match the property names
        ''' above.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As SmartPropertyGrid.PropertyGrid)

            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim mainCat As SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim subCat As SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim prop As SmartPropertyGrid.PropertyEnumerator = Nothing

            mainCat = GetInitialProperties(propGrid)

            subCat = propGrid.AppendProperty(mainCat, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", String.Empty)
            subCat.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' The diameter is tagged Refresh, while the range, distribution and decimal entries
            ' below are tagged ExerciseSetGenerate; Locked gets no tag.
            subCat.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            subCat.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

            ' Formats the validator limits with thousands separators for the current culture, e.g.
            ' "-9,999 to 9,999" under an English-US culture, for the comments below.
            Dim valueRange As String = (-9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            subCat = propGrid.AppendSubCategory(mainCat, 1, "Target Number")
            prop = propGrid.AppendProperty(subCat, 2, "Locked", Me, "LockEdit", String.Empty)
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New SmartPropertyGrid.PropertyCheckboxLook()
            prop.Property.Comment = "Lock the target numbers at their current values. If locked, generating new values or changes to range or distribution will have no effect on the target numbers."
            prop = propGrid.AppendProperty(subCat, 1, "Range High", Me, "TargetRangeHigh", String.Empty)
            prop.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " & valueRange
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop = propGrid.AppendProperty(subCat, 1, "Range Low", Me, "TargetRangeLow", String.Empty)
            prop.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " & valueRange
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop = propGrid.AppendProperty(subCat, 3, "Distribution", Me, "TargetDistribution", String.Empty)
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook()
            ' Makes the row as tall as the number of displayed values, so each radio button gets
            ' its own line; the PropertyValueDisplayedAs attribute lists two.
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
            prop.Property.Comment = "Determines whether the target number has a normal or balanced distribution of values across the selected range."
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop = propGrid.AppendProperty(subCat, 8001, "Decimals", Me, "TargetDecimals", String.Empty)
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the number of decimal places in the target number."

            subCat = propGrid.AppendSubCategory(mainCat, 1, "Ring Numbers")
            prop = propGrid.AppendProperty(subCat, 1, "Range High", Me, "RangeHigh", String.Empty)
            prop.Property.Comment = "Sets the high end of the value range for the ring numbers. Valid range: " & valueRange
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop = propGrid.AppendProperty(subCat, 1, "Range Low", Me, "RangeLow", String.Empty)
            prop.Property.Comment = "Sets the low end of the value range for the ring numbers. Valid range: " & valueRange
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop = propGrid.AppendProperty(subCat, 3, "Distribution", Me, "Distribution", String.Empty)
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook()
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
            prop.Property.Comment = "Determines whether the ring numbers have a normal or balanced distribution of values across the selected range."
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop = propGrid.AppendProperty(subCat, 8001, "Decimals", Me, "Decimals", String.Empty)
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the number of decimal places in each ring number."

            GetFinalProperties(propGrid)

        End Sub
#End Region

        Public Sub New()
            ElementName = "CircleDrills.CircleDrillMultiplication"
            Name = "Circle Drills Multiplication"
            NumberOfExercises = 2
            Instructions.Text = "Multiply."

            Title.Text = Name
            Appearance.HasAnswerLines = False
            Appearance.HasBackgroundGrid = False
            HasAnswerBank = False
            HasDuplicateWarning = False
        End Sub

        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure() 'Must be called after CreateStructure and before MyBase.SetupAfterOpen
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Draws all target values first, then ten ring values for each exercise, and replaces
        ''' ValueSets with new value sets. Every draw takes an integer from
        ''' Utilities.GetDistributedRandomInteger and scales it by a multiplier picked at random
        ''' from the decimal multiplier array.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim vs As CircleDrillValueSet
            Dim targetLowValue As Integer = TargetRangeLow
            Dim targetHighValue As Integer = TargetRangeHigh
            Dim targetRandom As Decimal
            Dim targetValues As New List(Of Decimal)
            ' The low bound is replaced by Utilities.CheckMinValue's result before the ranges are
            ' built, so both the range list and every draw below use the adjusted value.
            targetLowValue = Utilities.CheckMinValue(targetLowValue, targetHighValue)
            Dim targetRanges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(targetLowValue, targetHighValue)
            Dim targetMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)

            Dim arrayList As New ArrayList
            Dim ringLowValue As Integer = RangeLow
            Dim ringHighValue As Integer = RangeHigh
            Dim ringRandom As Decimal
            Dim ringValues As New List(Of Decimal)
            ringLowValue = Utilities.CheckMinValue(ringLowValue, ringHighValue)
            Dim ringRanges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(ringLowValue, ringHighValue)
            Dim ringMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

            Dim numValues As Integer

            ' Unlocked, every target is drawn fresh. Locked, existing targets are kept in order
            ' and only the shortfall is drawn; e.g. 5 exercises with 3 stored sets gives numValues
            ' 2, so targetValues ends with 3 kept and 2 new.
            If Not LockEdit Then
                numValues = NumberOfExercises
            Else
                numValues = NumberOfExercises - ValueSets.Count
                ' With more stored sets than exercises, e.g. 6 sets for 5 exercises, the shortfall
                ' is negative. It is clamped to 0, and the targeting loop below uses only the
                ' first 5 kept targets.
                If numValues < 0 Then numValues = 0
                Dim counter As Integer
                For counter = 0 To ValueSets.Count - 1
                    ' The kept targets are added before any draw, so IsDuplicate also stops new
                    ' targets from matching them.
                    targetValues.Add(ValueSets(counter).Target)
                Next counter
            End If

            Dim eCounter As Integer
            Dim dCounter As Integer
            For eCounter = 0 To numValues - 1
                ' Allows up to 101 draws to find a target not already in targetValues. If all of
                ' them repeat, the last draw is still added, so duplicates appear when the range
                ' and decimals allow fewer distinct values than exercises.
                For dCounter = 0 To 100
                    targetRandom = Utilities.GetDistributedRandomInteger(targetLowValue, targetHighValue, TargetDistribution, targetRanges)
                    targetRandom = Decimal.Multiply(targetRandom, targetMultipliers(Utilities.GetRandomCounter100()))
                    If Not IsDuplicate(targetRandom, targetValues) Then
                        Exit For
                    End If
                Next dCounter
                targetValues.Add(targetRandom)
            Next eCounter

            ' ValueSets is cleared only after the kept targets have been copied out. In both
            ' branches targetValues then holds at least NumberOfExercises entries, which the
            ' indexing below relies on.
            ValueSets.Clear()
            DuplicateCount = 0
            Dim exerciseIndex As Integer

            'Targets
            For exerciseIndex = 0 To NumberOfExercises - 1
                vs = New CircleDrillValueSet
                vs.Target = targetValues(exerciseIndex)
                ' Ring values are only kept unique within one exercise, so the same ring number
                ' may appear in different circles.
                ringValues.Clear()

                Dim ringIndex As Integer
                For ringIndex = 0 To 9

                    'Rings
                    Dim attempt As Integer
                    ' Same retry rule as for targets: up to 101 draws, after which a repeated
                    ' value is accepted. A ring range with fewer than ten possible values
                    ' therefore always yields repeats.
                    For attempt = 0 To 100
                        ringRandom = Utilities.GetDistributedRandomInteger(ringLowValue, ringHighValue, Distribution, ringRanges)
                        ringRandom = Decimal.Multiply(ringRandom, ringMultipliers(Utilities.GetRandomCounter100()))
                        If Not IsDuplicate(ringRandom, ringValues) Then
                            Exit For
                        End If
                    Next attempt
                    ringValues.Add(ringRandom)
                Next ringIndex

                vs.AddValues(ringValues)
                ValueSets.Add(vs)

            Next exerciseIndex

        End Sub

        ''' <summary>
        ''' Tests by numeric value with Decimal.Compare, so 2.5 and 2.50 count as equal. A Nothing
        ''' list counts as containing nothing.
        ''' </summary>
        Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values As List(Of Decimal)) As Boolean
            If values IsNot Nothing Then
                Dim counter As Integer
                For counter = 0 To values.Count - 1
                    If Decimal.Compare(newValue, values(counter)) = 0 Then
                        Return True
                    End If
                Next counter
            End If
            Return False
        End Function

        ''' <summary>
        ''' Stamps every value set as a multiplication before asking it for its solution.
        ''' ExerciseSetUpdate calls this alone to recompute answers without drawing new numbers.
        ''' </summary>
        Private Sub SetSolutions()
            For Each vs As CircleDrillValueSet In ValueSets
                vs.Operation = OperationType.Multiply
                vs.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from scratch as one CircleDrillExercise per value set. ExerciseIndex
        ''' records each exercise's position in ValueSets at build time.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim eCounter As Integer
            Dim exercise As CircleDrillExercise
            For eCounter = 0 To ValueSets.Count - 1
                exercise = New CircleDrillExercise(ValueSets(eCounter), OperationType.Multiply)
                exercise.ExerciseIndex = eCounter
                Items.Add(exercise)
            Next eCounter
        End Sub

        Public Sub CreateStructure()
            ' Works on the base Exercise type, so it does not depend on the concrete exercise
            ' class.
            For Each exercise As Items.Exercise In Items
                exercise.CreateStructure()
            Next exercise
        End Sub

        Public Sub RefreshStructure()
            ' The For Each casts every item to CircleDrillExercise, so any other item type in
            ' Items would throw an InvalidCastException. Items built by CreateExercises meet this.
            For Each exercise As CircleDrillExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                ' Dimensions are computed last, after the format, size and number font have been
                ' applied.
                exercise.CalculateDimensions()
            Next exercise
        End Sub

        ''' <summary>
        ''' Applies one scrambled index list to both ValueSets and Items, e.g. indexes {2, 0, 1} put
        ''' old entry 2 first in both lists, so they stay paired. This assumes Items has at least as
        ''' many entries as ValueSets.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim vsl As New MyCollections.TCollection(Of CircleDrillValueSet)
            Dim il As New Items.ItemCollection
            Dim integerList As MyCollections.TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim counter As Integer
            For counter = 0 To ValueSets.Count - 1
                vsl.Add(ValueSets(integerList(counter)))
                il.Add(Items(integerList(counter)))
            Next counter

            ' The new order is gathered into temporary lists first because the source lists are
            ' read by index while the new order is being built.
            ValueSets.Clear()
            Items.Clear()

            For Each vs As CircleDrillValueSet In vsl
                ValueSets.Add(vs)
            Next vs

            For Each exercise As Items.Exercise In il
                Items.Add(exercise)
            Next exercise

        End Sub

        ''' <summary>
        ''' Writes this set's element in order: General properties, base content, then a ValueSets
        ''' wrapper with one child per value set. ReadElement reads the same layout back.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.worksheetmaker.example")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Each call returns the writer to use next, so the returned value is kept rather than
            ' the original reference.
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.worksheetmaker.example")
            For Each cdValueSet As CircleDrillValueSet In ValueSets
                writer = cdValueSet.WriteXml(writer)
            Next cdValueSet
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Saves only settings, not generated numbers, unlike WriteElement.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Restores properties and base state, then appends one value set per child element of the
        ''' first ValueSets descendant found. Each restored set is marked as multiplication, because
        ''' SetupAfterOpen later recomputes solutions and rebuilds exercises from these sets.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadElement(iterator)

                Dim temp As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheetmaker.example", True)
                ' The result of MoveNext is not checked, so this relies on the ValueSets element
                ' that WriteElement always writes.
                temp.MoveNext()
                temp = temp.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                If temp.Count > 0 Then
                    Dim vsIterator As System.Xml.XPath.XPathNodeIterator
                    Dim vs As CircleDrillValueSet
                    While temp.MoveNext()
                        vs = New CircleDrillValueSet()
                        vsIterator = temp.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        vs.ReadXml(vsIterator)
                        vs.Operation = OperationType.Multiply
                        ValueSets.Add(vs)
                    End While
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Passes the edit to the exercise itself. Returns False for Nothing, for items that are
        ''' not exercises, and for exercises of another class.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item IsNot Nothing Then
                If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                    Dim exercise As CircleDrillExercise = TryCast(item, CircleDrillExercise)
                    If exercise IsNot Nothing Then
                        Return exercise.Edit()
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing this instance's _valueSets reference,
        ''' so the copy's field is replaced with the result of ValueSets.Clone. The copy is then
        ''' passed to the Clone overload taking it as an argument, and that result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim cd As CircleDrillMultiplication = DirectCast(MemberwiseClone(), CircleDrillMultiplication)
            cd._valueSets = DirectCast(ValueSets.Clone(), MyCollections.TCollection(Of CircleDrillValueSet))

            cd = DirectCast(Clone(cd), CircleDrillMultiplication)
            Return cd
        End Function

    End Class
End Namespace
