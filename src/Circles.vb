' Builds a set of circle exercises. It draws random radii into CirclesValueSet objects and gives
' each one a displayed value, a unit, a task, a pi value and a solution. It then wraps each value
' set in a CirclesExercise item that the base exercise set lays out. ExerciseSetGenerate runs the
' full chain GenerateNewData, SetSolutions, CreateExercises, CreateStructure, while
' ExerciseSetUpdate only reruns SetSolutions, and Refresh and SetupAfterOpen reformat the existing
' items. ValueSets and Items stay in matching order, which Shuffle keeps by applying one
' permutation to both, and the settings and value sets are saved as XML.
Imports System.ComponentModel

Public Class Circles
    Inherits DocData.ExerciseSet

#Region "Properties"
    ''' <summary>
    ''' Holds one value set per exercise; GenerateNewData clears and refills it, ReadElement adds
    ''' loaded sets to it, and CreateExercises builds one item per entry in the same order.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of CirclesValueSet)
    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of CirclesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Copied to every value set in SetSolutions before that set's solution is calculated; the grid
    ''' shows it as three labelled radio buttons.
    ''' </summary>
    Private _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    <Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Circumference", "Area", "Circumference and Area")>
    Public Property Task As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set
            _task = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, one of the four choices offered in the grid, and handed unchanged to each
    ''' value set in SetSolutions.
    ''' </summary>
    Private _piValue As String = "3.14"
    <Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("3.14", "3.142", "3.1416", "3.14159")>
    Public Property PiValue As String
        Get
            Return _piValue
        End Get
        Set
            _piValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for generated radii, validated in the grid to 1 through 999; GenerateNewData
    ''' reads it together with RangeLow.
    ''' </summary>
    Private _rangeHigh As Integer = 20
    <Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), {1, 999})>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set
            _rangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound for generated radii; GenerateNewData passes it through CheckMinValue with
    ''' RangeHigh before building the digit ranges.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), {1, 999})>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses how GetDistributedRandomInteger spreads radii across the range; the default is
    ''' Balanced.
    ''' </summary>
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    <Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimal-place setting as text from its custom editor; GenerateNewData turns it into the
    ''' multipliers that scale each random integer radius.
    ''' </summary>
    Private _decimals As String = 0
    <Browsable(True),
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set
            _decimals = Value
        End Set
    End Property

    ''' <summary>
    ''' Size of the drawing space in hundredths of an inch, limited to 50 through 500;
    ''' RefreshStructure passes it to every exercise when formatting.
    ''' </summary>
    Private _circleDisplaySize As Integer = 160
    <Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), {50, 500})>
    Public Property CircleDisplaySize As Integer
        Get
            Return _circleDisplaySize
        End Get
        Set
            _circleDisplaySize = Value
        End Set
    End Property

    ''' <summary>
    ''' When RadiusAndDiameter is chosen, SetSolutions picks radius or diameter separately for each
    ''' circle; otherwise every circle shows this value.
    ''' </summary>
    Private _displayedValues As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Radius
    <Browsable(True),
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Radius", "Diameter", "Radius and Diameter")>
    Public Property DisplayedValues As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValues
        End Get
        Set
            _displayedValues = Value
        End Set
    End Property

    ''' <summary>
    ''' May hold several units separated by '|'; AcquireRandomMeasurementUnits assigns one at random
    ''' to each value set, so "cm|m" gives each circle either cm or m.
    ''' </summary>
    Private _measurementUnits As String = "cm"
    <Browsable(True),
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorMeasurementUnits), GetType(Drawing.Design.UITypeEditor))>
    Public Property MeasurementUnits As String
        Get
            Return _measurementUnits
        End Get
        Set
            _measurementUnits = Value
        End Set
    End Property
#End Region 'Properties

    ''' <summary>
    ''' Adds this set's rows to the grid between the base class's initial and final rows, in the
    ''' order appended here. Each row's Tag marks what an edit requires: ExerciseSetGenerate for Pi,
    ''' range, distribution and decimals, ExerciseSetUpdate for task, displayed values and units,
    ''' and Refresh for the circle size.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim currentCat As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propertyEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' The base rows come first and return the parent enumerator that every row below is
        ' appended under.
        currentCat = MyBase.GetInitialProperties(propGrid)

        'Task
        propertyEnumerator = propGrid.AppendProperty(currentCat, 3, "Task", Me, "Task", "")
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' One row of height per radio option, so the three task choices make the row three times
        ' the normal height.
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnumerator.Property.Comment = "Sets the specific task for this activity."

        'PiValue
        propertyEnumerator = propGrid.AppendProperty(currentCat, 3, "Value of Pi", Me, "PiValue", "")
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = "Sets the value of Pi."

        'RangeHigh
        Dim validMessage As String = 1.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        propertyEnumerator = propGrid.AppendProperty(currentCat, 1, "Radius Range High", Me, "RangeHigh", "")
        propertyEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & validMessage
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'RangeLow
        propertyEnumerator = propGrid.AppendProperty(currentCat, 1, "Radius Range Low", Me, "RangeLow", "")
        propertyEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & validMessage
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        propertyEnumerator = propGrid.AppendProperty(currentCat, 3, "Distribution", Me, "Distribution", "")
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length
        propertyEnumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Decimals
        propertyEnumerator = propGrid.AppendProperty(currentCat, 8001, "Decimals", Me, "Decimals", "")
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = "Sets the number of decimal places in each number."

        'CircleDisplaySize
        propertyEnumerator = propGrid.AppendProperty(currentCat, 5, "Circle Display Size", Me, "CircleDisplaySize", "")
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        propertyEnumerator.Property.Comment = "Sets the size of the space in which the circle is drawn in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        'DisplayedValues
        propertyEnumerator = propGrid.AppendProperty(currentCat, 3, "Displayed Values", Me, "DisplayedValues", "")
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnumerator.Property.Comment = "Sets the displayed values."

        'MeasurementUnits
        propertyEnumerator = propGrid.AppendProperty(currentCat, 1, "Measurement Units", Me, "MeasurementUnits", "")
        propertyEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnumerator.Property.Comment = "Sets the unit of measurement."

        ' Base rows are appended last, after this set's own settings.
        GetFinalProperties(propGrid)
    End Sub 'GetProperties

#Region "New and Overrides"
    ''' <summary>
    ''' Default naming and layout: the title takes the set name, an answer bank is enabled, and no
    ''' background grid is drawn.
    ''' </summary>
    Public Sub New()
        ElementName = "Circles"
        [Name] = "Circles"
        Instructions.Text = "Calculate the circumference and area of each circle."
        Title.Text = [Name]
        HasAnswerBank = True
        Appearance.HasBackgroundGrid = False
    End Sub
#End Region 'New and Overrides

#Region "New Methods"
    ''' <summary>
    ''' Order matters: radii must exist before solutions are set, solutions before exercises wrap
    ''' the value sets, and exercises before their structure is built; the base generate step runs
    ''' last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub 'ExerciseSetGenerate

    ''' <summary>
    ''' The value sets already hold their loaded data, so only the items are rebuilt and formatted,
    ''' and no new random values are drawn.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub 'SetupAfterOpen

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub 'Refresh

    ''' <summary>
    ''' Recomputes display values, units and solutions on the existing radii without drawing new
    ''' radii or rebuilding the items.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises radii and retries each draw to avoid repeating an earlier radius. If
    ''' the draw made when usedCounter is 1000, the 1001st, still repeats one, that radius is kept
    ''' anyway and DuplicateCount is raised. Each pass of the outer loop therefore adds exactly one
    ''' entry.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As CirclesValueSet
        Dim number As Decimal
        Dim rangeLow As Integer = Me.RangeLow
        Dim rangeHigh As Integer = Me.RangeHigh
        rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)
        Dim usedCounter As Integer
        Dim duplicated As Boolean
        Dim digitRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(rangeLow, rangeHigh)
        Dim factor As Integer = 100
        ' The multiplier array is indexed by GetRandomCounter100 below, so each integer radius is
        ' scaled by a randomly picked multiplier.
        Dim mults() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Me.Decimals, factor)
        Me.ValueSets.Clear()
        ' DuplicateCount restarts at zero, and ShowDuplicates is set to True at the end only when
        ' a repeated radius was kept.
        Me.DuplicateCount = 0
        For i = 0 To Me.NumberOfExercises - 1
            usedCounter = 0
            Do
                number = MyMath.Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, Me.Distribution, digitRanges)
                number *= mults(MyMath.Utilities.GetRandomCounter100)
                ' Compares the candidate with every radius already accepted; for the first
                ' exercise this loop is empty and duplicated keeps its initial False.
                For j = 0 To i - 1
                    If number = ValueSets(j).Radius Then
                        duplicated = True
                        Exit For
                    Else
                        duplicated = False
                    End If
                Next
                If Not duplicated Then
                    valueSet = New CirclesValueSet
                    valueSet.Radius = number
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' Last permitted attempt: the repeated radius is accepted so the exercise
                    ' count is still met.
                    If usedCounter = 1000 Then
                        valueSet = New CirclesValueSet
                        valueSet.Radius = number
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                usedCounter += 1
            Loop While usedCounter <= 1000
        Next i
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub 'GenerateNewData

    ''' <summary>
    ''' Units are assigned first. Then, for each value set, the displayed value is fixed before
    ''' SetDisplayValue, and Task and PiValue are copied before CalculateSolution uses them.
    ''' </summary>
    Private Sub SetSolutions()
        AcquireRandomMeasurementUnits()
        Dim rndValueIndex As Integer
        For Each curValueSet As CirclesValueSet In ValueSets
            'set display value
            If Me.DisplayedValues = CirclesDisplayedValuesEnumeration.RadiusAndDiameter Then
                ' Next(2) returns 0 or 1, so each circle has an even chance of showing a diameter
                ' or a radius.
                rndValueIndex = FormWorkspace.MyRandom.Next(2)
                If rndValueIndex = 0 Then
                    curValueSet.DisplayedValue = CirclesDisplayedValuesEnumeration.Diameter
                Else
                    curValueSet.DisplayedValue = CirclesDisplayedValuesEnumeration.Radius
                End If
            Else
                curValueSet.DisplayedValue = Me.DisplayedValues
            End If
            curValueSet.SetDisplayValue()
            curValueSet.Task = Me.Task
            curValueSet.PiValue = Me.PiValue
            curValueSet.CalculateSolution()
        Next
    End Sub 'SetSolutions

    Private Sub AcquireRandomMeasurementUnits()
        Dim delim As Char = "|"c
        ' With no '|' in the text the split yields one entry, so every circle gets the same unit.
        Dim ss() As String = MeasurementUnits.Split(New Char() {delim})
        Dim cnt As Integer = ss.Length
        Dim idx As Integer
        Dim valueSet As CirclesValueSet
        For Each valueSet In ValueSets
            idx = FormWorkspace.MyRandom.Next(cnt)
            valueSet.MeasurementUnit = ss(idx)
        Next
    End Sub

    ''' <summary>
    ''' Replaces all items with one CirclesExercise per value set; ExerciseIndex records the
    ''' position at creation time and is later used by EditItem to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim exercise As CirclesExercise
        Me.Items.Clear()
        For i = 0 To Me.ValueSets.Count - 1
            exercise = New CirclesExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next i
    End Sub 'CreateExercises

    Public Sub CreateStructure()
        Dim curExercise As Items.Exercise
        For Each curExercise In Me.Items
            curExercise.CreateStructure()
        Next
    End Sub 'CreateStructure

    ''' <summary>
    ''' Applies fonts, colours and CircleDisplaySize to every item and measures it, and only then
    ''' runs SetAnswerLines over the formatted items.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As CirclesExercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.CircleDisplaySize)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
        SetAnswerLines()
    End Sub 'RefreshStructure

    ''' <summary>
    ''' Two passes: the first finds the widest answer label, and the second gives every item that
    ''' width so answer lines align. For example, widths 40, 65 and 52 all become 65, and with no
    ''' items nothing changes.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim curExercise As Items.Exercise
        Dim maxWidth As Integer
        For Each curExercise In Me.Items
            Dim curWidth As Integer = curExercise.AcquireAnswerLabelWidth
            If curWidth > maxWidth Then maxWidth = curWidth
        Next
        For Each curExercise In Me.Items
            curExercise.AnswerLineWidth = maxWidth
            curExercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub 'SetAnswerLines

    ''' <summary>
    ''' Reorders value sets and items with the same scrambled index list, so each item stays beside
    ''' its value set; for example, indices 2, 0, 1 make the old third entry first. Temporary
    ''' collections are needed because the live ones are cleared before being refilled.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tmpValueSets As New MyCollections.TCollection(Of CirclesValueSet)
        Dim tmpItems As New Items.ItemCollection
        Dim rndIntegers As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim i As Integer
        For i = 0 To ValueSets.Count - 1
            tmpValueSets.Add(Me.ValueSets(rndIntegers(i)))
            tmpItems.Add(Me.Items(rndIntegers(i)))
        Next
        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As CirclesValueSet In tmpValueSets
            ValueSets.Add(valueSet)
        Next
        For Each item As Items.Exercise In tmpItems
            Items.Add(item)
        Next
    End Sub 'Shuffle

    ''' <summary>
    ''' Writes one element named by ElementName that holds the General properties, the base content,
    ''' and then a ValueSets element with one child per value set; ReadElement reads back this
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        'Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each item As CirclesValueSet In ValueSets
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement()
        Return writer
    End Function 'WriteElement

    ''' <summary>
    ''' Saves the settings and base options only; no value sets are written.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        'Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function 'WriteOptions

    ''' <summary>
    ''' Restores the settings, then the base content, then finds the first ValueSets descendant and
    ''' builds a CirclesValueSet from the element children of each of its child elements. Loaded
    ''' sets are added to ValueSets, and no items are built here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)
        Dim iterSelect As Xml.XPath.XPathNodeIterator
        Dim iterChildren As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterChildren.MoveNext()
        iterChildren = iterChildren.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If iterChildren.Count > 0 Then
            Dim item As CirclesValueSet
            Do While iterChildren.MoveNext
                item = New CirclesValueSet
                iterSelect = iterChildren.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                item.ReadXml(iterSelect)
                ValueSets.Add(item)
            Loop
        End If
    End Sub 'ReadElement

    Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return
        'Properties
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub 'ReadOptions

    ''' <summary>
    ''' Returns True only when the item is a CirclesExercise of exercise type and its Edit call
    ''' returns True. In that case the answer bank entry at that exercise's ExerciseIndex is
    ''' replaced with its new solution text.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If TypeOf item Is Items.Item Then
            Dim exercise As CirclesExercise
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                exercise = TryCast(item, CirclesExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the reference to the value set list, so the copy's field is replaced
    ''' with the result of the collection's Clone before the copy is handed to the Clone(Object)
    ''' overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim dsc As Circles = DirectCast(Me.MemberwiseClone, Circles)
        dsc._valueSets = DirectCast(Me.ValueSets.Clone, MyCollections.TCollection(Of CirclesValueSet))
        dsc = DirectCast(Clone(dsc), Circles)
        Return dsc
    End Function
#End Region 'New Methods

End Class 'Circles
