' Defines a worksheet exercise set of line graphs: it keeps a list of x-axis data labels, a range
' for y-values and graph format settings, builds one random value series per exercise, and turns
' each series into a LineGraphsExercise item. Labels come from an XML file named in the
' application settings, or from built-in defaults, when the set is constructed. Data generation
' must come before exercise creation, because CreateExercises reads one value set per exercise
' index, and exercise creation must come before structure building and formatting.
' ExerciseSetGenerate and SetupAfterOpen both keep that order. Settings and value sets are saved
' to and restored from XML, and GetProperties lists the editable settings in the property grid.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations, ZallaLor.MathResourceStudio7.Items
Imports VisualHint.SmartPropertyGrid

Namespace MakeALineGraph
    ''' <summary>
    ''' Owns the label list and the generated value sets. NumberOfExercises, set to 1 by the
    ''' constructor, decides how many value sets and exercises are built.
    ''' </summary>
    Public Class LineGraphs
        Inherits DocData.ExerciseSet

#Region " Variables "
        ''' <summary>
        ''' One value set per exercise. GenerateNewData rebuilds it and ReadElement appends to it,
        ''' and CreateExercises reads it by exercise index.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of LineGraphsValueSet)
        ''' <summary>
        ''' X-axis labels. Each generated series gets exactly one point per label, in label order.
        ''' </summary>
        Private _dataLabels As New MyCollections.TCollection(Of DataLabel)
        Private _rangeHigh As Integer = 100
        ''' <summary>
        ''' Lower end of generated values. GenerateNewData passes it through
        ''' MyMath.Utilities.CheckMinValue against RangeHigh before using it.
        ''' </summary>
        Private _rangeLow As Integer = 10
        ''' <summary>
        ''' Flags for the curve shapes that may be picked. AcquireProgressionList turns them into
        ''' shape codes.
        ''' </summary>
        Private _graphProgressions As New GraphProgressions()
        ''' <summary>
        ''' Top of the y-axis scale, copied into ScaleEnd of each value set. The scale start is
        ''' always set to 0.
        ''' </summary>
        Private _scaleTopValue As Integer = 100
        ''' <summary>
        ''' Defaults to 11 horizontal grid lines. GenerateNewData raises any value below 3 to 3.
        ''' </summary>
        Private _gridLines As Integer = 11
        ''' <summary>
        ''' Sizes are in hundredths of an inch, as the grid comments state. RefreshStructure passes
        ''' them to each exercise.
        ''' </summary>
        Private _graphWidth As Integer = 300
        Private _graphHeight As Integer = 300
        ''' <summary>
        ''' Backs the Edit Data Labels button entry and never holds data.
        ''' </summary>
        Private _editDataItems As String = String.Empty

        ''' <summary>
        ''' These default titles and colors are handed to every exercise by RefreshStructure.
        ''' </summary>
        Private _graphTitle As String = "Graph Title"
        Private _yAxisTitle As String = "Y-Axis Title"
        Private _xAxisTitle As String = "X-Axis Title"
        Private _graphBackgroundColor As Color = Color.White
        Private _graphLineColor As Color = Color.Black
#End Region

#Region " Public Properties "
        ''' <summary>
        ''' Returns the live collection itself, so changes made by callers affect generation and
        ''' saving directly.
        ''' </summary>
        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of LineGraphsValueSet)
            Get
                Return _valueSets
            End Get
        End Property
        Public ReadOnly Property DataLabels() As MyCollections.TCollection(Of DataLabel)
            Get
                Return _dataLabels
            End Get
        End Property
        ''' <summary>
        ''' The validator attribute declares 0 to 1000 for the grid only. The setter stores any
        ''' value it is given.
        ''' </summary>
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 1000)>
        <Browsable(True)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 1000)>
        <Browsable(True)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property
        Public Property GraphProgressions() As GraphProgressions
            Get
                Return _graphProgressions
            End Get
            Set(ByVal value As GraphProgressions)
                _graphProgressions = value
            End Set
        End Property
        ''' <summary>
        ''' Declared range is 10 to 1000. The value becomes the ScaleEnd of every generated value
        ''' set.
        ''' </summary>
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 10, 1000)>
        <Browsable(True)> _
        Public Property ScaleTopValue() As Integer
            Get
                Return _scaleTopValue
            End Get
            Set(ByVal value As Integer)
                _scaleTopValue = value
            End Set
        End Property
        ''' <summary>
        ''' Declared range is 3 to 21. GetProperties shows it with an up-down editor.
        ''' </summary>
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 3, 21)>
        <Browsable(True)> _
        Public Property GridLines() As Integer
            Get
                Return _gridLines
            End Get
            Set(ByVal value As Integer)
                _gridLines = value
            End Set
        End Property
        ''' <summary>
        ''' Declared range is 200 to 800 for both width and height. The setters themselves do not
        ''' enforce it.
        ''' </summary>
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 200, 800)>
        <Browsable(True)> _
        Public Property GraphWidth() As Integer
            Get
                Return _graphWidth
            End Get
            Set(ByVal value As Integer)
                _graphWidth = value
            End Set
        End Property
        <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 200, 800)>
        <Browsable(True)> _
        Public Property GraphHeight() As Integer
            Get
                Return _graphHeight
            End Get
            Set(ByVal value As Integer)
                _graphHeight = value
            End Set
        End Property
        ''' <summary>
        ''' The setter always replaces the incoming value with an empty string, so this property
        ''' only anchors the edit-button entry added in GetProperties.
        ''' </summary>
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        Public Property EditDataItems() As String
            Get
                Return _editDataItems
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _editDataItems = value
            End Set
        End Property
        <Browsable(True)>
        Public Property GraphTitle() As String
            Get
                Return _graphTitle
            End Get
            Set(ByVal value As String)
                _graphTitle = value
            End Set
        End Property
        <Browsable(True)>
        Public Property YAxisTitle() As String
            Get
                Return _yAxisTitle
            End Get
            Set(ByVal value As String)
                _yAxisTitle = value
            End Set
        End Property
        <Browsable(True)>
        Public Property XAxisTitle() As String
            Get
                Return _xAxisTitle
            End Get
            Set(ByVal value As String)
                _xAxisTitle = value
            End Set
        End Property
        <Browsable(True), _
        Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
        ForceEditor()> _
        Public Property GraphBackgroundColor() As Color
            Get
                Return _graphBackgroundColor
            End Get
            Set(ByVal value As Color)
                _graphBackgroundColor = value
            End Set
        End Property
        ''' <summary>
        ''' Besides the grid, ApplyColorChange also sets this color when the graph-lines color
        ''' change is applied.
        ''' </summary>
        <Browsable(True), _
        Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
        ForceEditor()> _
        Public Property GraphLineColor() As Color
            Get
                Return _graphLineColor
            End Get
            Set(ByVal value As Color)
                _graphLineColor = value
            End Set
        End Property

#End Region

#Region " Public Methods "
        ''' <summary>
        ''' Sets the identity, titles and appearance defaults, fixes the set at one exercise and
        ''' loads the labels. No value sets are made here, so ExerciseSetGenerate or ReadElement
        ''' must fill ValueSets before CreateExercises runs.
        ''' </summary>
        Public Sub New()
            ElementName = "MakeALineGraph.LineGraphs"
            Name = "Line Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            Title.Text = Name
            HasAnswerBank = False
            Appearance.HasAnswerLines = False
            Appearance.HasBackgroundGrid = False
            NumberOfExercises = 1
            LoadDataItems()
        End Sub

        ''' <summary>
        ''' Adds grid entries between GetInitialProperties and GetFinalProperties, in three
        ''' subcategories: Graph Data, Titles and Graph Size. Range, scale, grid-line and size
        ''' entries carry the ExerciseSetGenerate tag. Titles, colors and the label button carry
        ''' Refresh.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

            'Call base class property method first
            Dim subCatD As PropertyEnumerator = Nothing
            Dim prpD As PropertyEnumerator = Nothing

            Dim curEnumerator As PropertyEnumerator = GetInitialProperties(propGrid)

            subCatD = propGrid.AppendSubCategory(curEnumerator, 1, "Graph Data")
            ' The button feel turns this entry into a launcher for the label editor. The bound
            ' EditDataItems value itself is never used.
            prpD = propGrid.AppendProperty(subCatD, PropertyIdEnumeration.ButtonEditElement1, "Edit Data Labels", Me, "EditDataItems", String.Empty)
            prpD.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prpD.Property.ImageIndex = 0
            prpD.Property.Tag = PropertyTagEnumeration.Refresh
            prpD.Property.Comment = "Opens the data label editor to add or edit data labels."

            prpD = propGrid.AppendProperty(subCatD, 1, "Data High", Me, "RangeHigh", String.Empty)
            prpD.Property.Comment = "Sets the high end of the data values range for the y axis. Valid values: 0 to 1000"
            prpD.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prpD = propGrid.AppendProperty(subCatD, 1, "Data Low", Me, "RangeLow", String.Empty)
            prpD.Property.Comment = "Sets the low end of the data values range for the y axis. Valid values: 0 to 1000"
            prpD.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prpD = propGrid.AppendProperty(subCatD, 1, "Scale Top Value", Me, "ScaleTopValue", String.Empty)
            prpD.Property.Comment = "Sets the top end of the scale for the y axis. Valid values: 10 to 1000"
            prpD.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prpD = propGrid.AppendProperty(subCatD, 4, "Graph Lines", Me, "GridLines", String.Empty)
            prpD.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prpD.Property.Comment = "Determines the number of horizontal grid lines in the graph. Range 3 to 21."
            prpD.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prpD = propGrid.AppendProperty(subCatD, 1, "Graph Background Color", Me, "GraphBackgroundColor", String.Empty)
            prpD.Property.Tag = PropertyTagEnumeration.Refresh
            prpD.Property.Comment = "The color used to display the background of the graph. Press the ellipsis button to display the color selection dialog."

            prpD = propGrid.AppendProperty(subCatD, 1, "Graph Line Color", Me, "GraphLineColor", String.Empty)
            prpD.Property.Tag = PropertyTagEnumeration.Refresh
            prpD.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

            ' GraphProgressions appends its own entries to the same Graph Data subcategory.
            GraphProgressions.GetProperties(propGrid, subCatD)

            subCatD = propGrid.AppendSubCategory(curEnumerator, 1, "Titles")

            prpD = propGrid.AppendProperty(subCatD, 1, "Graph Title", Me, "GraphTitle", String.Empty)
            prpD.Property.Comment = "Sets the title of the graph."
            prpD.Property.Tag = PropertyTagEnumeration.Refresh

            prpD = propGrid.AppendProperty(subCatD, 1, "Y-Axis Title", Me, "YAxisTitle", String.Empty)
            prpD.Property.Comment = "Sets the title of the y-axis."
            prpD.Property.Tag = PropertyTagEnumeration.Refresh

            prpD = propGrid.AppendProperty(subCatD, 1, "X-Axis Title", Me, "XAxisTitle", String.Empty)
            prpD.Property.Comment = "Sets the title of the x-axis."
            prpD.Property.Tag = PropertyTagEnumeration.Refresh

            subCatD = propGrid.AppendSubCategory(curEnumerator, 1, "Graph Size")

            prpD = propGrid.AppendProperty(subCatD, 5, "Width", Me, "GraphWidth", String.Empty)
            prpD.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prpD.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prpD.Property.Comment = "Sets the width of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."

            prpD = propGrid.AppendProperty(subCatD, 5, "Height", Me, "GraphHeight", String.Empty)
            prpD.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prpD.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prpD.Property.Comment = "Sets the height of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            GetFinalProperties(propGrid)
        End Sub
        ''' <summary>
        ''' Regenerates the values, rebuilds the exercises from them and builds each exercise's
        ''' structure, then lets the base class finish. Each step reads what the step before it
        ''' produced.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub
        ''' <summary>
        ''' After loading, ValueSets already holds the saved series, so no new data is generated.
        ''' The structure is built and formatted with the loaded settings before the base class
        ''' runs.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub
        ''' <summary>
        ''' The base refresh runs first. Then every exercise is reformatted and remeasured with the
        ''' current settings.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Fills _dataLabels from the configured label file. It falls back to
        ''' MakeLineGraphUtilities.GetDefaultItems when the path check returns empty, the document
        ''' cannot be read, its file type is not LineGraphDataLabels, or no labels are read from it.
        ''' </summary>
        Private Sub LoadDataItems()
            '*** Check to see if the file settings has an entry for the LineGraphDataLabelsFilePath
            Dim strPath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.MyFilePaths.LineGraphDataLabelsFilePath)
            If strPath = String.Empty Then
                _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
            Else
                'Validate the file
                Dim doc As XmlDocument = New XmlDocument()
                doc = XmlUtilities.GetNewXmlDocumentForRead(strPath)
                If doc Is Nothing Then
                    _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                Else
                    Dim labelItem As DataLabel
                    Dim navigator As XPathNavigator = doc.CreateNavigator()
                    If Not XmlUtilities.DataFileTypeIsMatch(navigator, "LineGraphDataLabels") Then
                        _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                    Else
                        Dim iterator As XPathNodeIterator
                        ' Finds the DataLabels element in the document's namespace, then reads one
                        ' DataLabel from each of its child elements.
                        iterator = navigator.SelectDescendants("DataLabels", "http://www.zallalor.com", True)
                        iterator.MoveNext()

                        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                        If iterator.Count > 0 Then
                            While iterator.MoveNext
                                labelItem = New DataLabel
                                labelItem.ReadXml(iterator)
                                ' Labels are appended to the collection created by the field
                                ' initializer.
                                Me.DataLabels.Add(labelItem)
                                iterator.Current.MoveToParent()
                            End While
                        End If

                        ' A file that has a DataLabels element but no readable children still ends
                        ' up with the defaults.
                        If Me.DataLabels.Count = 0 Then
                            _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                        End If
                    End If
                End If
            End If
        End Sub
        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub
        ''' <summary>
        ''' Builds NumberOfExercises value sets, each with one y-value per data label, following one
        ''' randomly chosen shape. Example: RangeLow 10 and RangeHigh 100 give divisor 30, a start
        ''' value from 10 to 39 and an end value from 70 to 100, because Random.Next excludes its
        ''' upper bound.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim valueSet As LineGraphsValueSet
            Dim dataItemValue As LineGraphValue
            Dim rangeLowValue As Integer = RangeLow
            Dim rangeHighValue As Integer = RangeHigh
            Dim valueCurrent As Integer
            Dim increment As Integer

            ' Writes back through the property, so the stored setting changes too, not just this
            ' run.
            If GridLines < 3 Then GridLines = 3
            rangeLowValue = MyMath.Utilities.CheckMinValue(rangeLowValue, rangeHighValue)
            Dim progressions As List(Of Integer)

            ' Guarantees at least one label, so the per-label loop produces at least one point.
            If Me.DataLabels.Count = 0 Then
                Dim defaultLabel As DataLabel = New DataLabel()
                defaultLabel.Name = "My Data Label"
                Me.DataLabels.Add(defaultLabel)
            End If
            progressions = AcquireProgressionList()

            Dim progressionNumber As Integer
            Dim divisor As Integer = (rangeHighValue - rangeLowValue) \ 3
            ' When the range is narrower than 3, divisor is 0. Random.Next(low, low) then returns
            ' low, so valueFirst becomes the low end and valueLastNum the high end.
            Dim valueFirst As Integer = FormWorkspace.MyRandom.Next(rangeLowValue, rangeLowValue + divisor)
            Dim valueLastNum As Integer = FormWorkspace.MyRandom.Next(rangeHighValue - divisor, rangeHighValue + 1)
            ' Index at which the arc shapes turn, derived from half the label count.
            Dim ArcBreakItem As Integer = Convert.ToInt32(MyMath.Utilities.RoundToNextWholeNumber(CDec(DataLabels.Count / 2)))

            ' Old series are discarded, so exactly NumberOfExercises sets remain after the loop.
            ValueSets.Clear()
            For seriesIndex As Integer = 0 To NumberOfExercises - 1
                valueSet = New LineGraphsValueSet()
                valueSet.ScaleStart = 0
                valueSet.ScaleEnd = Me.ScaleTopValue
                valueSet.GridLines = Me.GridLines

                ' One shape code is chosen per series, with equal chance among the enabled codes.
                progressionNumber = progressions(FormWorkspace.MyRandom.Next(progressions.Count))
                For valueIndex As Integer = 0 To Me.DataLabels.Count - 1
                    dataItemValue = New LineGraphValue()
                    Select Case progressionNumber
                        ' Arc starts at valueFirst and climbs. Each step cap spreads the distance
                        ' from start to end over the labels left before the break, the two points
                        ' around the break use halved steps, and after that the values fall.
                        ' Rising draws can reach valueCurrent + increment, falling draws exclude
                        ' valueCurrent, and every result is clamped to the range.
                        Case 0 'Arc
                            If valueIndex = 0 Then
                                valueCurrent = valueFirst
                            ElseIf valueIndex = ArcBreakItem - 1 Then
                                ' The divisor is 1 here, and the step is halved, giving a smaller
                                ' rise into the turn.
                                increment = (valueLastNum - valueFirst) \ (ArcBreakItem - valueIndex)
                                increment = increment \ 2
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent, valueCurrent + increment + 1)
                                If valueCurrent > rangeHighValue Then valueCurrent = rangeHighValue
                            ElseIf valueIndex = ArcBreakItem Then
                                ' From the break onward, the divisor counts the labels left to the
                                ' end. It is at least 1 because valueIndex stays below
                                ' DataLabels.Count.
                                increment = (valueLastNum - valueFirst) \ (DataLabels.Count - valueIndex)
                                increment = increment \ 2
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent, valueCurrent + increment + 1)
                                If valueCurrent > rangeHighValue Then valueCurrent = rangeHighValue
                            ElseIf valueIndex = ArcBreakItem + 1 Then
                                increment = (valueLastNum - valueFirst) \ (DataLabels.Count - valueIndex)
                                increment = increment \ 2
                                If increment < 1 Then increment = 1
                                ' First falling point. It is drawn from valueCurrent - increment
                                ' up to valueCurrent - 1.
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent - increment, valueCurrent)
                                If valueCurrent < rangeLowValue Then valueCurrent = rangeLowValue
                            ElseIf valueIndex > ArcBreakItem Then
                                increment = (valueLastNum - valueFirst) \ (DataLabels.Count - valueIndex)
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent - increment, valueCurrent)
                                If valueCurrent < rangeLowValue Then valueCurrent = rangeLowValue
                            Else
                                ' Reached only for indices from 1 to ArcBreakItem - 2, so the
                                ' divisor is at least 2. Example: start 20, end 80, break 4 and
                                ' index 1 give (80-20)\3 = 20, so the value rises by at most 20.
                                increment = (valueLastNum - valueFirst) \ (ArcBreakItem - valueIndex)
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent, valueCurrent + increment + 1)
                                If valueCurrent > rangeHighValue Then valueCurrent = rangeHighValue
                            End If

                        ' Reverse Arc mirrors Arc. It starts at valueLastNum, falls toward the
                        ' break with the same step sizes, then rises and is clamped at
                        ' rangeHighValue.
                        Case 1 'Reverse Arc
                            If valueIndex = 0 Then
                                valueCurrent = valueLastNum
                            ElseIf valueIndex = ArcBreakItem - 1 Then
                                increment = (valueLastNum - valueFirst) \ (ArcBreakItem - valueIndex)
                                increment = increment \ 2
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent - increment, valueCurrent)
                                If valueCurrent < rangeLowValue Then valueCurrent = rangeLowValue
                            ElseIf valueIndex = ArcBreakItem Then
                                increment = (valueLastNum - valueFirst) \ (DataLabels.Count - valueIndex)
                                increment = increment \ 2
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent - increment, valueCurrent)
                                If valueCurrent < rangeLowValue Then valueCurrent = rangeLowValue
                            ElseIf valueIndex = ArcBreakItem + 1 Then
                                increment = (valueLastNum - valueFirst) \ (DataLabels.Count - valueIndex)
                                increment = increment \ 2
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent, valueCurrent + increment + 1)
                                If valueCurrent > rangeHighValue Then valueCurrent = rangeHighValue
                            ElseIf valueIndex > ArcBreakItem Then
                                increment = (valueLastNum - valueFirst) \ (DataLabels.Count - valueIndex)
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent, valueCurrent + increment + 1)
                                If valueCurrent > rangeHighValue Then valueCurrent = rangeHighValue
                            Else
                                increment = (valueLastNum - valueFirst) \ (ArcBreakItem - valueIndex)
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent - increment, valueCurrent)
                                If valueCurrent < rangeLowValue Then valueCurrent = rangeLowValue
                            End If

                        Case 2 'Rising Increase
                            ' Computed before the index-0 branch, where valueCurrent still holds
                            ' the previous series' last value or 0. The result is only used from
                            ' index 1 onward. Example: with 5 labels, start 20 and end 80, the cap
                            ' at index 1 is (80-20)\4 = 15, so the value lands from 20 to 35.
                            increment = (valueLastNum - valueCurrent) \ (DataLabels.Count - valueIndex)
                            If increment < 1 Then increment = 1
                            If valueIndex = 0 Then
                                valueCurrent = valueFirst
                            Else
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent, valueCurrent + increment + 1)
                                If valueCurrent > rangeHighValue Then valueCurrent = rangeHighValue
                            End If

                        ' Descending starts at valueLastNum and drops by up to increment + 1 per
                        ' step. The cap spreads the remaining distance down to valueFirst over the
                        ' labels left, and results are clamped at rangeLowValue.
                        Case 3 'Decending Drop
                            If valueIndex = 0 Then
                                increment = (valueLastNum - valueFirst) \ (DataLabels.Count - valueIndex)
                                If increment < 1 Then increment = 1
                                valueCurrent = valueLastNum
                            Else
                                ' Example: current value 80, start 20, index 1 of 5 gives
                                ' (80-20)\4 = 15, so the next value is drawn from 64 to 79.
                                increment = (valueCurrent - valueFirst) \ (DataLabels.Count - valueIndex)
                                If increment < 1 Then increment = 1
                                valueCurrent = FormWorkspace.MyRandom.Next(valueCurrent - increment - 1, valueCurrent)
                                If valueCurrent < rangeLowValue Then valueCurrent = rangeLowValue
                            End If

                        Case 4 'Random
                            ' Random.Next excludes rangeHighValue here, so the top of the range is
                            ' never drawn for random shapes.
                            valueCurrent = FormWorkspace.MyRandom.Next(rangeLowValue, rangeHighValue)

                        ' Any other code is also treated as random, although
                        ' AcquireProgressionList only produces codes 0 to 4.
                        Case Else 'Random
                            valueCurrent = FormWorkspace.MyRandom.Next(rangeLowValue, rangeHighValue)
                    End Select

                    ' Each point pairs the label text as X with the drawn number as Y.
                    dataItemValue.YValue = valueCurrent
                    dataItemValue.XValue = Me.DataLabels(valueIndex).Name
                    valueSet.Values.Add(dataItemValue)
                Next
                Me.ValueSets.Add(valueSet)
            Next
        End Sub
        ''' <summary>
        ''' Maps each enabled shape flag to its code in the Select Case of GenerateNewData. When no
        ''' flag is set, random (4) is added, so the list is never empty and the random index pick
        ''' always has a valid range.
        ''' </summary>
        Private Function AcquireProgressionList() As List(Of Integer)
            Dim progressions As List(Of Integer) = New List(Of Integer)
            If Me.GraphProgressions.Arc Then progressions.Add(0)
            If Me.GraphProgressions.ReverseArc Then progressions.Add(1)
            If Me.GraphProgressions.Ascending Then progressions.Add(2)
            If Me.GraphProgressions.Descending Then progressions.Add(3)
            If Me.GraphProgressions.Random Then progressions.Add(4)

            If progressions.Count = 0 Then progressions.Add(4)
            Return progressions
        End Function

        ''' <summary>
        ''' Rebuilds the item list with one exercise per value set index. ValueSets must already
        ''' hold at least NumberOfExercises entries before this runs.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()

            Dim exercise As LineGraphsExercise
            For exerciseIndex As Integer = 0 To NumberOfExercises - 1
                exercise = New LineGraphsExercise(ValueSets(exerciseIndex))
                exercise.ExerciseIndex = exerciseIndex
                Items.Add(exercise)
            Next
        End Sub
        ''' <summary>
        ''' Each exercise builds its own structure from the value set it was created with.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As LineGraphsExercise In Items
                exercise.CreateStructure()
            Next
        End Sub
        ''' <summary>
        ''' Every exercise is first formatted with the current font, colors, size, titles and graph
        ''' colors, and then measured in a second loop.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each exercise As LineGraphsExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, GraphWidth, GraphHeight, GraphTitle, YAxisTitle, XAxisTitle, GraphBackgroundColor, GraphLineColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As LineGraphsExercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Base handling runs first. Here, only the graph-lines target changes GraphLineColor.
        ''' </summary>
        Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
            MyBase.ApplyColorChange(applyChangeTo, newColor)

            'no need to catch ColorChangeEnumeration.All because the base item class will take care of it
            If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GraphLines Then
                Me.GraphLineColor = newColor
            End If
        End Sub

        ''' <summary>
        ''' Writes one element holding the General properties, then the base content, then a
        ''' ValueSets wrapper with one child per series. ReadElement expects this same layout.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each item As LineGraphsValueSet In ValueSets
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function
        ''' <summary>
        ''' Saves only the settings, without the generated series.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function
        ''' <summary>
        ''' Restores the General properties, then reads each child of the first ValueSets descendant
        ''' into a new value set. Sets are appended without clearing existing entries.
        ''' SetupAfterOpen later builds exercises from them.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)

                Dim nodes As XPathNodeIterator
                Dim valueSet As LineGraphsValueSet
                nodes = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                nodes.MoveNext()
                nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
                If nodes.Count > 0 Then
                    While nodes.MoveNext
                        valueSet = New LineGraphsValueSet()
                        Dim iteratorGraphData As XPathNodeIterator = nodes.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(iteratorGraphData)
                        Me.ValueSets.Add(valueSet)
                    End While
                End If

                MyBase.ReadElement(iterator)
            End If
        End Sub
        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)
                MyBase.ReadOptions(iterator)
            End If
        End Sub
        ''' <summary>
        ''' Only items that are exercises of this set's exercise type are edited. Any other item, or
        ''' Nothing, returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim exercise As LineGraphsExercise = TryCast(item, LineGraphsExercise)
                    If exercise IsNot Nothing Then
                        Return exercise.Edit()
                    End If
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Opens the label editor on the current labels. On OK, the edited labels replace the list,
        ''' all data is regenerated and True is returned. Any other result leaves everything
        ''' unchanged and returns False.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using editor As DataItemsEditor = New DataItemsEditor(DataLabels)
            Dim result As DialogResult = editor.ShowDialog
            If result = DialogResult.OK Then
                _dataLabels = editor.DataLabels
                ExerciseSetGenerate()
                Return True
            End If
            Return False
            End Using
        End Function
        ''' <summary>
        ''' In this method _valueSets, _dataLabels and _graphProgressions each get their own copy.
        ''' MemberwiseClone alone would leave them referring to the same objects as the source.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'Copy the simple variables
            Dim newLineGraphs As LineGraphs = CType(MemberwiseClone(), LineGraphs)

            ''Copy the object variables
            newLineGraphs._valueSets = CType(ValueSets.Clone, MyCollections.TCollection(Of LineGraphsValueSet))
            newLineGraphs._dataLabels = CType(DataLabels.Clone, MyCollections.TCollection(Of DataLabel))
            newLineGraphs._graphProgressions = GraphProgressions.Clone

            ' The base class copies its own members into the partly built copy, and the object it
            ' returns becomes the result.
            newLineGraphs = CType(MyBase.Clone(newLineGraphs), LineGraphs)
            Return newLineGraphs
        End Function
#End Region

    End Class

End Namespace
