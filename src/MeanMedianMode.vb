''' <summary>
''' Builds a worksheet exercise set in which each exercise is a generated set of numbers, with
''' options for which operations to ask (mean, median, mode, range), how many values per set, the
''' value range, the distribution and the decimal places. GetProperties exposes these options in the
''' property grid. ExerciseSetGenerate runs GenerateNewData to fill ValueSets, then CreateExercises
''' to build one exercise per value set in Items, then CreateStructure. ValueSets and Items stay
''' parallel by index, and Shuffle reorders both with one permutation. ValueSets is what
''' WriteElement saves and ReadElement restores, so SetupAfterOpen rebuilds exercises from the saved
''' numbers instead of generating new ones.
''' </summary>
Public Class MeanMedianMode
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' One value set per exercise, in the same order as Items; it is also the data written to and
    ''' read from XML.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of MeanMedianModeValueSet)
    ''' <summary>
    ''' Treated as bit flags by GetSelectedOperationArray, so several operations can be combined in
    ''' one value.
    ''' </summary>
    Private _operationType As MeanMedianModeEnumerations = MeanMedianModeEnumerations.Mean
    ''' <summary>
    ''' Holds '|'-separated counts; AcquireNumbers picks one per exercise, so the default "6" gives
    ''' every set six values.
    ''' </summary>
    Private _numbers As String = "6"
    Private _rangeHigh As Integer = 99
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    ''' <summary>
    ''' Passed as text to AcquireDecimalMultipliers when numbers are generated.
    ''' </summary>
    Private _decimals As String = "0"

    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MeanMedianModeValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Mean", "Median", "Mode", "Range"})>
    Public Property OperationType() As MeanMedianModeEnumerations
        Get
            Return _operationType
        End Get

        Set(ByVal value As MeanMedianModeEnumerations)
            _operationType = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorNumbers), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Numbers() As String
        Get
            Return _numbers
        End Get

        Set(ByVal value As String)
            _numbers = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 99})>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get

        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 99})>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get

        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"})>
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get

        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get

        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pce As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pre As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        pce = GetInitialProperties(propGrid)

        ' The operation options are shown as checkboxes, one row per displayed value (four here),
        ' because HeightMultiplier is set to the number of displayed values.
        pre = propGrid.AppendProperty(pce, 2, "Operation", Me, "OperationType", "")
        pre.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pre.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        pre.Property.HeightMultiplier = pre.Property.Value.GetDisplayedValues().Length
        pre.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pre.Property.Comment = "Sets the activity types. NOTE: If no activity types are selected, the activity will default to the Mean activity type."

        pre = propGrid.AppendProperty(pce, 1, "Numbers", Me, "Numbers", "")
        pre.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pre.Property.Comment = "Sets the number of values in each set of numbers."

        ' Built from the same 1 and 99 bounds used by the validator attributes on RangeHigh and
        ' RangeLow, formatted in the current culture.
        Dim description As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        pre = propGrid.AppendProperty(pce, 1, "Range High", Me, "RangeHigh", "")
        pre.Property.Comment = "Sets the high end of the value range. Valid values: " & description
        pre.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pre = propGrid.AppendProperty(pce, 1, "Range Low", Me, "RangeLow", "")
        pre.Property.Comment = "Sets the low end of the value range. Valid values: " & description
        pre.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pre = propGrid.AppendProperty(pce, 3, "Distribution", Me, "Distribution", "")
        pre.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pre.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        pre.Property.HeightMultiplier = pre.Property.Value.GetDisplayedValues().Length
        pre.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pre.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pre = propGrid.AppendProperty(pce, 8001, "Decimals", Me, "Decimals", "")
        pre.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pre.Property.Comment = "Sets the number of decimal places in the numbers."

        ' Runs after this class has appended its own options, so they sit between the base class's
        ' initial and final properties.
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "MeanMedianMode"
        Name = "Mean Median Mode Range"
        Instructions.Text = "Solve."
        Title.Text = Name
        ' With an answer bank, EditItem must keep each entry in step with its edited exercise.
        HasAnswerBank = True

        Appearance.HasBackgroundGrid = False
    End Sub

    ''' <summary>
    ''' The order matters: numbers must exist before exercises are built from them, and exercises
    ''' must exist before their structure is created.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' ReadElement has already restored ValueSets, so no new data is generated here; exercises are
    ''' rebuilt from the saved numbers and formatted before base setup.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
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
    ''' Adds nothing beyond the base behaviour.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' For each exercise, draws valueCounts(i) integers in [low, high] using the chosen
    ''' distribution, scales each by a multiplier picked from a 100-entry table derived from
    ''' Decimals, and rejects sets equal to an earlier one. Duplicates are accepted only after
    ''' retries run out, and each one accepted is counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As MeanMedianModeValueSet
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh

        Dim counter As Integer
        Dim duplicateFound As Boolean
        Dim decimalPlaces As Integer
        Dim factor As Decimal
        Dim multipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)

        Dim operationArray As ArrayList = GetSelectedOperationArray()
        Dim valueCounts() As Integer = AcquireNumbers(Me.Numbers)

        ' The digit ranges used for distributed drawing are built from the low value as adjusted
        ' here.
        low = MyMath.Utilities.CheckMinValue(low, high)
        Dim ranges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(low, high)
        Dim numberSet As New MyCollections.TCollection(Of Decimal)

        ' Cleared first so that index k in the duplicate check refers only to sets produced in
        ' this run.
        ValueSets.Clear()

        DuplicateCount = 0
        Dim value As Decimal

        For i As Integer = 0 To NumberOfExercises - 1
            counter = 0

            Do
                numberSet.Clear()

                ' A fresh candidate is built on every attempt, because numberSet is cleared at the
                ' top of the Do loop.
                For k As Integer = 0 To valueCounts(i) - 1
                    value = MyMath.Utilities.GetDistributedRandomInteger(low, high, Distribution, ranges)
                    factor = multipliers(MyMath.Utilities.GetRandomCounter100)
                    decimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(factor)
                    value *= factor
                    numberSet.Add(value)
                Next

                ' Compares only against sets 0 to i-1. For i = 0 the loop does not run and
                ' duplicateFound keeps its initial False, so the first set is always accepted.
                For k As Integer = 0 To i - 1
                    If ValueSets(k).IsEqual(numberSet) Then
                        duplicateFound = True
                        Exit For
                    Else
                        duplicateFound = False
                    End If
                Next

                If Not duplicateFound Then
                    valueSet = New MeanMedianModeValueSet
                    ' The selected operation codes are loaded into every value set, so all
                    ' exercises share the same operations.
                    valueSet.LoadValues(numberSet, operationArray)

                    ValueSets.Add(valueSet)

                    Exit Do
                Else
                    ' Because counter goes from 0 to 1000, up to 1001 attempts are made. If the
                    ' last attempt is still a duplicate, it is kept anyway and counted.
                    If counter = 1000 Then ' give up after 1000 tries
                        valueSet = New MeanMedianModeValueSet
                        valueSet.LoadValues(numberSet, operationArray)

                        ValueSets.Add(valueSet)

                        DuplicateCount += 1

                        Exit Do
                    End If
                End If

                counter += 1
            Loop Until counter > 1000
        Next

        ' Only ever switched on here; a run with no duplicates leaves ShowDuplicates as it was.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Splits the string on '|' and picks one entry uniformly for each exercise. For example, "5|7"
    ''' gives each exercise either 5 or 7 values. Random.Next excludes its upper bound, so the index
    ''' stays within the array. CInt throws on entries that are not numeric.
    ''' </summary>
    Private Function AcquireNumbers(ByVal range As String) As Integer()
        Dim delimiter As Char = "|"c
        Dim values() As String = range.Split(delimiter)

        Dim count As Integer = values.Length
        Dim randomValue As Integer
        Dim retArray(NumberOfExercises - 1) As Integer

        For i As Integer = 0 To retArray.Length - 1
            randomValue = FormWorkspace.MyRandom.Next(0, count)
            retArray(i) = CInt(values(randomValue))
        Next

        Return retArray
    End Function

    ''' <summary>
    ''' Maps the flags to codes 1 to 4 in the order Mean, Median, Mode, Range. For example, Median
    ''' plus Range gives [2, 4]. An empty selection falls back to [1], as the property grid comment
    ''' promises.
    ''' </summary>
    Private Function GetSelectedOperationArray() As ArrayList
        Dim arr As New ArrayList

        If (Me.OperationType And MeanMedianModeEnumerations.Mean) = MeanMedianModeEnumerations.Mean Then arr.Add(1)
        If (Me.OperationType And MeanMedianModeEnumerations.Median) = MeanMedianModeEnumerations.Median Then arr.Add(2)
        If (Me.OperationType And MeanMedianModeEnumerations.Mode) = MeanMedianModeEnumerations.Mode Then arr.Add(3)
        If (Me.OperationType And MeanMedianModeEnumerations.Range) = MeanMedianModeEnumerations.Range Then arr.Add(4)

        If arr.Count = 0 Then arr.Add(1)

        Return arr
    End Function

    ''' <summary>
    ''' Rebuilds every exercise from ValueSets. ExerciseIndex records each exercise's position,
    ''' which EditItem uses as its answer-bank slot.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        Dim ex As MeanMedianModeExercise

        For i As Integer = 0 To ValueSets.Count - 1
            ex = New MeanMedianModeExercise(ValueSets(i))
            ex.ExerciseIndex = i
            Items.Add(ex)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each ex As ZallaLor.MathResourceStudio7.Items.Exercise In Items
            ex.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Fonts and colours are applied first and answer line widths are set next, so
    ''' CalculateDimensions runs last with the final widths.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each ex As MeanMedianModeExercise In Items
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each ex As MeanMedianModeExercise In Items
            ex.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Uses two passes: first it finds the widest answer label across all exercises, then it gives
    ''' every exercise that width. For example, label widths of 40, 55 and 48 give every exercise a
    ''' line width of 55.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim maxWidth As Integer
        Dim width As Integer
        Dim mmmEx As MeanMedianModeExercise

        For Each ex As MeanMedianModeExercise In Items
            width = ex.AcquireAnswerLabelWidth
            If width > maxWidth Then
                maxWidth = width
            End If
        Next

        For Each mmmEx In Items
            mmmEx.AnswerLineWidth = maxWidth
            mmmEx.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Applies the same scrambled index list to ValueSets and Items so they stay parallel. Both are
    ''' copied first, and the existing collections are then cleared and refilled rather than
    ''' replaced.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New MyCollections.TCollection(Of MeanMedianModeValueSet)
        Dim exercises As New ZallaLor.MathResourceStudio7.Items.ItemCollection
        Dim scrambledIntegers As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(ValueSets(scrambledIntegers(i)))
            exercises.Add(Me.Items(scrambledIntegers(i)))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As MeanMedianModeValueSet In shuffledValueSets
            ValueSets.Add(valueSet)
        Next

        For Each ex As ZallaLor.MathResourceStudio7.Items.Exercise In exercises
            Items.Add(ex)
        Next
    End Sub

    ''' <summary>
    ''' Writes the element, its general properties and the base content, then a ValueSets wrapper
    ''' with each set's XML. The two end calls close ValueSets and then the outer element.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As MeanMedianModeValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Saves only the option properties and base options, with no generated value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Restores properties and base data, then treats each child element of the first ValueSets
    ''' descendant as one value set. The child elements are appended to ValueSets without clearing
    ''' it first.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            Dim descendant As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            Dim valueSet As MeanMedianModeValueSet
            descendant.MoveNext()
            descendant = descendant.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If descendant.Count > 0 Then
                Do While descendant.MoveNext()
                    valueSet = New MeanMedianModeValueSet
                    ' ReadXml receives the element children of the value set node, not the node
                    ' itself.
                    Dim inner As Xml.XPath.XPathNodeIterator = descendant.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(inner)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Acts only on MeanMedianModeExercise items. After a successful edit, the answer-bank entry at
    ''' the exercise's index is replaced with its new solution string, and True is returned only in
    ''' that case.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio7.Items.Item) As Boolean
        If item Is Nothing = False AndAlso item.ItemType = MathResourceStudio7.Enumerations.ItemTypeEnumeration.Exercise Then
            Dim mmmEx As MeanMedianModeExercise = TryCast(item, MeanMedianModeExercise)

            If mmmEx Is Nothing = False Then
                If mmmEx.Edit() Then
                    AnswerBank.ChangeAnswerBank(mmmEx.ExerciseIndex, mmmEx.AcquireStringSolution())

                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies fields shallowly, so the value set collection is replaced with
        ' its own clone before the base class finishes the copy.
        Dim es As MeanMedianMode = DirectCast(Me.MemberwiseClone(), MeanMedianMode)
        es._valueSets = DirectCast(Me.ValueSets.Clone(), MyCollections.TCollection(Of MeanMedianModeValueSet))
        es = DirectCast(MyBase.Clone(es), MeanMedianMode)

        Return es
    End Function

End Class
