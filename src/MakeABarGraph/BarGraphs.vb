' Builds a bar graph exercise set: it holds the generation and display settings, fills one value
' set per exercise with random bar heights, wraps each set in an exercise, saves and loads
' everything as XML, and lists the settings in a property grid. The constructor loads the x-axis
' labels from a data file, or uses defaults. ExerciseSetGenerate runs GenerateNewData,
' CreateExercises and CreateStructure in that order. CreateExercises reads ValueSets by exercise
' index, so ValueSets must already hold NumberOfExercises sets. After a file is opened,
' ReadElement fills ValueSets and SetupAfterOpen rebuilds the exercises from them without drawing
' new data.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing

Namespace MakeABarGraph

''' <summary>
''' Adds the label list, value sets and graph layout options to the base exercise set, and overrides
''' its generation, refresh, XML, edit and clone steps.
''' </summary>
Public Class BarGraphs

#Region "    DECLARATIONS"

    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' Holds one value set per exercise, indexed like the exercises. It is cleared and refilled by
    ''' GenerateNewData and appended to by ReadElement.
    ''' </summary>
    Private _valueSets As New TCollection(Of BarGraphsValueSet)
    ''' <summary>
    ''' Holds the x-axis labels. Each generated value set has exactly one bar per label, in this
    ''' order.
    ''' </summary>
    Private _dataLabels As New TCollection(Of DataLabel)

    ''' <summary>
    ''' The defaults of 10 and 100 fall inside the 1 to 1000 validator range. These two fields bound
    ''' every generated bar height.
    ''' </summary>
    Private _rangeHigh As Int32 = 100
    Private _rangeLow As Int32 = 10
    ''' <summary>
    ''' Holds the flags for the progression shapes. AcquireProgressionList turns these flags into
    ''' the list that GenerateNewData picks from.
    ''' </summary>
    Private _graphProgressions As New GraphProgressions
    ''' <summary>
    ''' Copied into each value set as ScaleEnd. This is separate from RangeHigh, so the scale can
    ''' reach above the tallest possible bar.
    ''' </summary>
    Private _scaleTopValue As Int32 = 100
    ''' <summary>
    ''' The default of 11 lies inside the 3 to 21 range that both the validator and GenerateNewData
    ''' enforce.
    ''' </summary>
    Private _gridLines As Int32 = 11
    ''' <summary>
    ''' Graph size in hundredths of an inch, per the grid comment. It is passed unchanged to every
    ''' exercise in RefreshStructure.
    ''' </summary>
    Private _graphWidth As Int32 = 300
    Private _graphHeight As Int32 = 300
    ''' <summary>
    ''' The setter clears this field on every assignment, so it never holds anything but an empty
    ''' string.
    ''' </summary>
    Private _editDataItems As String = String.Empty
    Private _graphTitle As String = "Graph Title"
    Private _yAxisTitle As String = "Y-Axis Title"
    Private _xAxisTitle As String = "X-Axis Title"
    Private _graphBackgroundColor As Color = Color.White
    Private _graphLineColor As Color = Color.Black

#End Region

#Region "    PROPERTIES"

    ''' <summary>
    ''' Gets the collection of value sets.
    ''' </summary>
    ''' <returns>A collection of Bar Graphs ValueSets objects.</returns>
    Public ReadOnly Property ValueSets() As TCollection(Of BarGraphsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Gets the collection of data items.
    ''' </summary>
    ''' <returns>A collection of Bar Graphs data item objects.</returns>
    Public ReadOnly Property DataLabels() As TCollection(Of DataLabel)
        Get
            Return _dataLabels
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the high end of the data values range.
    ''' </summary>
    ''' <returns>Valid values are 1 to 1000.</returns>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Int32
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Int32)
            ' None of these setters check their input. The limits exist only in the
            ' PropertyValidator attributes, so code that assigns the property directly can store
            ' values outside them.
            _rangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the low end of the data values range.
    ''' </summary>
    ''' <returns>Valid values are 1 to 1000.</returns>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)> _
    <Browsable(True)> _
    Public Property RangeLow() As Int32
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Int32)
            _rangeLow = Value
        End Set
    End Property

    '''<summary>
    ''' Gets or sets the graph progression settings.
    '''</summary>
    '''<returns>GraphProgressions object.</returns>
    Public Property GraphProgressions() As GraphProgressions
        Get
            Return _graphProgressions
        End Get
        Set(ByVal Value As GraphProgressions)
            _graphProgressions = Value
        End Set
    End Property

    '''<summary>
    ''' Gets or sets the limit of the top of the scale
    '''</summary>
    '''<returns>Valid values are 10 to 1000</returns>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 1000)> _
    <Browsable(True)> _
    Public Property ScaleTopValue() As Int32
        Get
            Return _scaleTopValue
        End Get
        Set(ByVal Value As Int32)
            _scaleTopValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the number of grid lines to be drawn.
    ''' </summary>
    ''' <returns>Valid values are 3 to 21.</returns>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 3, 21)> _
    <Browsable(True)> _
    Public Property GridLines() As Int32
        Get
            Return _gridLines
        End Get
        Set(ByVal Value As Int32)
            _gridLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of the graph.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
    <Browsable(True)> _
    Public Property GraphWidth() As Int32
        Get
            Return _graphWidth
        End Get
        Set(ByVal Value As Int32)
            _graphWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the height of the graph.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
    <Browsable(True)> _
    Public Property GraphHeight() As Int32
        Get
            Return _graphHeight
        End Get
        Set(ByVal Value As Int32)
            _graphHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' This property is bound in GetProperties to the edit-button row, which is tagged Refresh and
    ''' registered under ButtonEditElement1. Its value is always empty because the setter overwrites
    ''' Value before storing it.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property EditDataItems() As String
        Get
            Return _editDataItems
        End Get
        Set(ByVal Value As String)
            Value = String.Empty
            _editDataItems = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the title of a graph.
    ''' </summary>
    <Browsable(True)> _
    Public Property GraphTitle() As String
        Get
            Return _graphTitle
        End Get
        Set(ByVal Value As String)
            Me._graphTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the y-axis title for the graph.
    ''' </summary>
    <Browsable(True)> _
    Public Property YAxisTitle() As String
        Get
            Return _yAxisTitle
        End Get
        Set(ByVal Value As String)
            _yAxisTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the x-axis title for the graph.
    ''' </summary>
    <Browsable(True)> _
    Public Property XAxisTitle() As String
        Get
            Return _xAxisTitle
        End Get
        Set(ByVal Value As String)
            _xAxisTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the graph background color
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    <ForceEditor()> _
    Public Property GraphBackgroundColor() As Color
        Get
            Return _graphBackgroundColor
        End Get
        Set(ByVal Value As Color)
            _graphBackgroundColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the grid line color
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    <ForceEditor()> _
    Public Property GraphLineColor() As Color
        Get
            Return _graphLineColor
        End Get
        Set(ByVal Value As Color)
            _graphLineColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds this set's page in the property grid. It appends three subcategories (Graph Data,
    ''' Titles, Graph Size) under the node from GetInitialProperties, then closes with
    ''' GetFinalProperties. Rows whose values change generation or size are tagged
    ''' ExerciseSetGenerate, and display-only rows are tagged Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If IsNothing(propGrid) Then Throw New ArgumentNullException("propGrid")

        Dim pec As PropertyEnumerator = Nothing
        Dim peg As PropertyEnumerator = Nothing
        Dim pe As PropertyEnumerator = Nothing

        ' Every subcategory below hangs off this node, so the base class's rows come first on the
        ' page.
        pec = GetInitialProperties(propGrid)

        peg = propGrid.AppendSubCategory(pec, 1, "Graph Data")

        pe = propGrid.AppendProperty(peg, Enumerations.PropertyIdEnumeration.ButtonEditElement1, "Edit Data Labels", Me, "EditDataItems", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pe.Property.ImageIndex = 0
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pe.Property.Comment = "Opens the data labels editor to add or edit labels for the x axis."
        ' The range and scale rows bind to RangeHigh, RangeLow and ScaleTopValue by property name.
        ' Renaming those properties would break these bindings.
        pe = propGrid.AppendProperty(peg, 1, "Data High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the data values range for the y axis. Valid values: 1 to 1000"
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pe = propGrid.AppendProperty(peg, 1, "Data Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the data values range for the y axis. Valid values: 1 to 1000"
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(peg, 1, "Scale Top Value", Me, "ScaleTopValue", "")
        pe.Property.Comment = "Sets the top end of the scale for the y axis. Valid values: 10 to 1000"
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' The grid-lines row uses an up-down editor, within the 3 to 21 range stated in its
        ' comment.
        pe = propGrid.AppendProperty(peg, 4, "Graph Lines", Me, "GridLines", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe.Property.Comment = "Determines the number of horizontal grid lines in the graph. Range 3 to 21."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(peg, 1, "Graph Background Color", Me, "GraphBackgroundColor", "")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pe.Property.Comment = "The color used to display the background of the graph. Press the ellipsis button to display the color selection dialog."

        pe = propGrid.AppendProperty(peg, 1, "Graph Line Color", Me, "GraphLineColor", "")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pe.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

        'sets the progressions
        GraphProgressions.GetProperties(propGrid, peg)
        'titles
        peg = propGrid.AppendSubCategory(pec, 1, "Titles")
        ' Title rows are tagged Refresh because titles only affect RefreshStructure's formatting
        ' pass, not the generated values.
        pe = propGrid.AppendProperty(peg, 1, "Graph Title", Me, "GraphTitle", "")
        pe.Property.Comment = "Sets the title of the graph."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pe = propGrid.AppendProperty(peg, 1, "Y-Axis Title", Me, "YAxisTitle", "")
        pe.Property.Comment = "Sets the title of the y-axis."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pe = propGrid.AppendProperty(peg, 1, "X-Axis Title", Me, "XAxisTitle", "")
        pe.Property.Comment = "Sets the title of the x-axis."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

        'sets the size of the graph
        peg = propGrid.AppendSubCategory(pec, 1, "Graph Size")
        ' Width and height are tagged ExerciseSetGenerate, even though RefreshStructure is what
        ' passes them on to the exercises.
        pe = propGrid.AppendProperty(peg, 5, "Width", Me, "GraphWidth", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the width of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
        pe = propGrid.AppendProperty(peg, 5, "Height", Me, "GraphHeight", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the height of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."

        ' Must run last so the base class can append its closing rows after every category above.
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "    CONSTRUCTOR"

    ''' <summary>
    ''' Sets the base-class defaults for a single exercise with no answer bank, answer lines or
    ''' background grid. It then loads the x-axis labels, so a new set always starts with labels.
    ''' </summary>
    Public Sub New()

        ElementName = "MakeABarGraph.BarGraphs"
        Name = "Bar Graphs"
        Instructions.Text = My.Resources.InstructionsCompleteGraph
        Title.Text = Name
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
        NumberOfExercises = 1
        ' Runs on every construction, so each new instance reads the label file again.
        LoadDataItems()

    End Sub

#End Region

#Region "    EXERCISE SET GENERATE"

    ''' <summary>
    ''' The order matters: new values first, then one exercise per value set, then each exercise's
    ''' structure, and finally the base-class step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' No new data is drawn here. The exercises are built from the value sets that ReadElement
    ''' loaded, and RefreshStructure is applied before the base setup receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Int32)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, and then every exercise is reformatted from the current fonts,
    ''' colors, titles and size.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Fills DataLabels from the label data file. It falls back to
    ''' MakeBarGraphUtilities.GetDefaultItems when the path is empty, the document cannot be read,
    ''' the file type does not match, or no labels were read.
    ''' </summary>
    Private Sub LoadDataItems()
        ' An empty result from VerifyFilePath is treated as "no usable file" and leads straight to
        ' the defaults.
        Dim s As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.MyFilePaths.BarGraphDataLabelsFilePath)
        If s = String.Empty Then
            _dataLabels = MakeBarGraphUtilities.GetDefaultItems
            Exit Sub
        End If

        Dim xmlDoc As New XmlDocument
        xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(s)
        If xmlDoc Is Nothing Then
            _dataLabels = MakeBarGraphUtilities.GetDefaultItems
            Exit Sub
        End If

        Dim navigator As XPathNavigator = xmlDoc.CreateNavigator
        ' Rejects XML files whose declared data type is not the bar graph labels type, so another
        ' data file cannot load as labels.
        If XmlUtilities.DataFileTypeIsMatch(navigator, "BarGraphDataLabels") = False Then
            _dataLabels = MakeBarGraphUtilities.GetDefaultItems
            Exit Sub
        End If

        Dim iterator As XPathNodeIterator
        ' Moves to the first DataLabels element, then iterates over its element children, one
        ' DataLabel per child.
        iterator = navigator.SelectDescendants("DataLabels", "http://www.zallalor.com", True)
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        If iterator.Count > 0 Then
            Dim item As DataLabel
            Do Until iterator.MoveNext = False
                item = New DataLabel
                ' Each child is read into a new DataLabel and appended to the collection created
                ' by the field initializer.
                item.ReadXml(iterator)
                DataLabels.Add(item)
                ' Moves the current node up one level after each read. The loop therefore depends
                ' on where DataLabel.ReadXml leaves the navigator.
                iterator.Current.MoveToParent()
            Loop
        End If
        ' If the file matched but held no labels, the defaults replace the empty collection.
        If DataLabels.Count = 0 Then
            _dataLabels = MakeBarGraphUtilities.GetDefaultItems
        End If

    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Generates the data values for the exercises.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As BarGraphsValueSet
        Dim value As BarGraphValue
        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh

        ' Forces at least three grid lines through the property setter, the same floor the
        ' validator uses.
        If GridLines < 3 Then GridLines = 3

        ' Adjusts the low end against the high end through CheckMinValue before any values are
        ' drawn from the range.
        lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

        ' Guarantees at least one label, so every value set gets at least one bar and the
        ' divisions by the label count below are never by zero.
        If DataLabels.Count = 0 Then
            Dim dataItem As New DataLabel
            dataItem.Name = "My Data Label"
            DataLabels.Add(dataItem)

        End If

        ' Contains at least one entry, because AcquireProgressionList falls back to random.
        Dim progressions As List(Of Integer) = AcquireProgressionList()
        Dim progression As Int32
        Dim first, last, increment, highIndex, data As Int32
        ' One third of the range sets how far first and last may sit from the ends. For example,
        ' with low 10 and high 100, this third is 90 \ 3 = 30.
        last = (highValue - lowValue) \ 3
        ' Continuing the example, first is drawn by Next(10, 40), in the lower third. If the range
        ' is narrower than 3, the third is 0 and this draw has equal bounds.
        first = FormWorkspace.MyRandom.Next(lowValue, lowValue + last)
        ' Continuing the example, last is drawn by Next(70, 101), in the upper third. Arc and
        ' ascending shapes climb toward last, and descending and reverse arc start from it.
        last = FormWorkspace.MyRandom.Next(highValue - last, highValue + 1)
        ' highIndex is about half the label count and is where the arc peaks and the reverse arc
        ' bottoms out.
        highIndex = CInt(MyMath.Utilities.RoundToNextWholeNumber(CDec(DataLabels.Count / 2)))
        ' Old sets are cleared, so after this loop ValueSets holds exactly NumberOfExercises sets,
        ' which CreateExercises relies on.
        ValueSets.Clear()

        ' data is declared outside both loops, so each step moves from the previous bar's height.
        ' At the start of a new exercise it still holds the last bar of the previous one until
        ' label 0 resets it.
        For valIndex As Int32 = 0 To NumberOfExercises - 1
            valueSet = New BarGraphsValueSet
            valueSet.ScaleStart = 0
            valueSet.ScaleEnd = ScaleTopValue
            valueSet.GridLines = GridLines
            ' Each exercise picks its own shape at random from the enabled ones, so exercises in
            ' one set can differ in shape.
            progression = progressions(FormWorkspace.MyRandom.Next(progressions.Count)) '0-Arc, 1-Reverse arc, 2-Ascending, 3-Descending, 4-Random

            For labelIndex As Int32 = 0 To DataLabels.Count - 1
                value = New BarGraphValue
                Select Case progression
                    ' The arc starts at first, climbs until highIndex, then falls. Climbing steps
                    ' are capped at highValue and falling steps at lowValue.
                    Case 0 'arc
                        If labelIndex = 0 Then
                            data = first
                        ElseIf labelIndex = highIndex - 1 Then
                            ' The step just before the peak uses half of the gap divided by the
                            ' labels left to the peak. It is never less than 1.
                            increment = (last - first) \ (highIndex - labelIndex)
                            increment = increment \ 2
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data, data + increment + 1)
                            If data > highValue Then data = highValue
                        ElseIf labelIndex = highIndex Then
                            ' Example with first 20, last 80, 6 labels and highIndex 3: at index 3
                            ' the step is 60 \ (6 - 3) = 20, halved to 10.
                            increment = (last - first) \ (DataLabels.Count - labelIndex)
                            increment = increment \ 2
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data, data + increment + 1)
                            If data > highValue Then data = highValue
                        ElseIf labelIndex = highIndex + 1 Then
                            ' Just past the peak, the bar drops by up to half a step. In the
                            ' example, index 4 gives 60 \ 2 = 30, halved to 15.
                            increment = (last - first) \ (DataLabels.Count - labelIndex)
                            increment = increment \ 2
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data - increment, data)
                            If data < lowValue Then data = lowValue
                        ElseIf labelIndex > highIndex Then
                            ' Later bars fall by the full step. In the example, index 5 gives 60 \
                            ' 1 = 60, and the result is clamped at lowValue.
                            increment = (last - first) \ (DataLabels.Count - labelIndex)
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data - increment, data)
                            If data < lowValue Then data = lowValue
                        Else
                            ' Bars before highIndex - 1 climb by the gap divided by the labels
                            ' left to the peak. In the example, index 1 gives 60 \ 2 = 30, so the
                            ' value is drawn by Next(20, 51).
                            increment = (last - first) \ (highIndex - labelIndex)
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data, data + increment + 1)
                            If data > highValue Then data = highValue
                        End If
                    ' The reverse arc mirrors the arc: it starts at last, falls toward highIndex,
                    ' then rises. It uses the same step sizes with the directions and clamps
                    ' swapped.
                    Case 1 'reverse arc
                        If labelIndex = 0 Then
                            data = last
                        ElseIf labelIndex = highIndex - 1 Then
                            increment = (last - first) \ (highIndex - labelIndex)
                            increment = increment \ 2
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data - increment, data)
                            If data < lowValue Then data = lowValue
                        ElseIf labelIndex = highIndex Then
                            increment = (last - first) \ (DataLabels.Count - labelIndex)
                            increment = increment \ 2
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data - increment, data)
                            If data < lowValue Then data = lowValue
                        ElseIf labelIndex = highIndex + 1 Then
                            increment = (last - first) \ (DataLabels.Count - labelIndex)
                            increment = increment \ 2
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data, data + increment + 1)
                            If data > highValue Then data = highValue
                        ElseIf labelIndex > highIndex Then
                            increment = (last - first) \ (DataLabels.Count - labelIndex)
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data, data + increment + 1)
                            If data > highValue Then data = highValue
                        Else
                            increment = (last - first) \ (highIndex - labelIndex)
                            If increment < 1 Then increment = 1
                            data = FormWorkspace.MyRandom.Next(data - increment, data)
                            If data < lowValue Then data = lowValue
                        End If
                    Case 2 'ascending
                        ' The step spreads the remaining distance to last over the remaining
                        ' labels. At index 0 it is computed from the stale data and then ignored,
                        ' because data is set to first.
                        increment = (last - data) \ (DataLabels.Count - labelIndex)
                        If increment < 1 Then increment = 1
                        If labelIndex = 0 Then
                            data = first
                        Else
                            data = FormWorkspace.MyRandom.Next(data, data + increment + 1)
                            If data > highValue Then data = highValue
                        End If
                    ' Descending starts at last and then steps down, with each step sized from the
                    ' remaining distance to first over the remaining labels.
                    Case 3 'descending
                        If labelIndex = 0 Then
                            increment = (last - first) \ (DataLabels.Count - labelIndex)
                            If increment < 1 Then increment = 1
                            data = last
                        Else
                            increment = (data - first) \ (DataLabels.Count - labelIndex)
                            If increment < 1 Then increment = 1
                            ' The lower bound is one below data - increment, and the draw is
                            ' clamped at lowValue.
                            data = FormWorkspace.MyRandom.Next(data - increment - 1, data)
                            If data < lowValue Then data = lowValue
                        End If
                    ' Random shapes ignore first and last, and draw each bar independently from
                    ' the RangeLow to RangeHigh bounds.
                    Case 4 'random
                        data = FormWorkspace.MyRandom.Next(lowValue, highValue)
                    Case Else
                        data = FormWorkspace.MyRandom.Next(lowValue, highValue)
                End Select
                ' The bar's height is the drawn value, and its x value is the label's name.
                value.YValue = data
                value.XValue = DataLabels(labelIndex).Name
                valueSet.Values.Add(value)
            Next
            ' Sets are added in exercise order, so set i belongs to exercise i.
            ValueSets.Add(valueSet)
        Next
    End Sub

    ''' <summary>
    ''' Converts the progression flags into the codes used by GenerateNewData: 0 arc, 1 reverse arc,
    ''' 2 ascending, 3 descending, 4 random.
    ''' </summary>
    Private Function AcquireProgressionList() As List(Of Integer)
        Dim progs As New List(Of Integer)
        If GraphProgressions.[Arc] Then progs.Add(0)
        If GraphProgressions.ReverseArc Then progs.Add(1)
        If GraphProgressions.Ascending Then progs.Add(2)
        If GraphProgressions.Descending Then progs.Add(3)
        If GraphProgressions.Random Then progs.Add(4)
        'if none are checked then default to random
        If progs.Count = 0 Then progs.Add(4)
        Return progs
    End Function

#End Region

#Region "    STRUCTURE"

    ''' <summary>
    ''' Sets up the individual exercises.
    ''' </summary>
    Public Sub CreateExercises()
        ' Rebuilds the exercises from scratch. Each one is given its matching value set and its
        ' index.
        Items.Clear()
        Dim exercise As BarGraphsExercise
        For valIndex As Int32 = 0 To NumberOfExercises - 1
            ' Indexes ValueSets by exercise number, so ValueSets must hold at least
            ' NumberOfExercises sets when this runs.
            exercise = New BarGraphsExercise(ValueSets(valIndex))
            exercise.ExerciseIndex = valIndex
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Sets up the individual exercises after reading from file or generating a new set.
    ''' </summary>
    Public Sub CreateStructure()
        ' Builds the structure of each exercise. It must follow CreateExercises, because it only
        ' visits the current Items.
        For Each exercise As BarGraphsExercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Sets the format of the items in the exercise.
    ''' </summary>
    Public Sub RefreshStructure()
        ' Pushes the set-wide font, colors, size and titles into every exercise, then the
        ' numbering font and color.
        For Each exercise As BarGraphsExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Me.GraphWidth, Me.GraphHeight, Me.GraphTitle, Me.YAxisTitle, Me.XAxisTitle, Me.GraphBackgroundColor, Me.GraphLineColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Dimensions are computed in a second pass, after every exercise has received its
        ' formatting.
        For Each exercise As BarGraphsExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' The base class handles the shared color targets, and the graph-lines target updates this
    ''' set's own line color.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        If applyChangeTo = Enumerations.ColorChangeEnumeration.ExerciseSets_GraphLines Then Me.GraphLineColor = newColor
    End Sub

#End Region

#Region "    READ AND WRITE XML"

    ''' <summary>
    ''' Writes one element for the set: the General properties, then the base-class content, then a
    ''' ValueSets wrapper with one child per value set. ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As BarGraphsValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        ' The first end call closes the ValueSets wrapper and the second closes the set's own
        ' element, so the calls must stay paired with the two start calls.
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the General properties and the base options, with no value sets, so options
    ''' carry settings but not generated data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Mirrors WriteElement: it reads the General properties, then one value set per child of the
    ''' first ValueSets descendant, then the base content.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        Dim tempIterator As XPathNodeIterator
        ' Searches below the current node for the ValueSets wrapper and moves to its element
        ' children.
        tempIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        tempIterator.MoveNext()
        tempIterator = tempIterator.Current.SelectChildren(XPathNodeType.Element)
        If tempIterator.Count > 0 Then
            Dim valueSet As BarGraphsValueSet
            Dim subTempIterator As XPathNodeIterator
            Do Until tempIterator.MoveNext = False
                valueSet = New BarGraphsValueSet
                ' Each value set is read from its own child elements. Read sets are appended to
                ' ValueSets in file order, so they match the exercise indexes.
                subTempIterator = tempIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(subTempIterator)
                ValueSets.Add(valueSet)
            Loop
        End If
        ' Base content is read last, after this class's own data.
        MyBase.ReadElement(iterator)
    End Sub

    ''' <summary>
    ''' Reads the same General properties that WriteOptions writes, then passes the iterator to the
    ''' base class.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "    EDIT"

    ''' <summary>
    ''' Only exercise items that are bar graph exercises can be edited here. Any other item, or
    ''' Nothing, returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As BarGraphsExercise = TryCast(item, BarGraphsExercise)
            If exercise IsNot Nothing Then
                Return exercise.Edit()
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens the label editor on the current labels. It returns True only when the user accepts the
    ''' dialog.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using f As New DataItemsEditor(DataLabels)
        Dim result As DialogResult = f.ShowDialog()
        If result = DialogResult.OK Then
            ' On OK, the editor's label collection replaces the current one.
            _dataLabels = f.DataLabels
            ' Regenerates every value set, because each set needs exactly one bar per label. Any
            ' values drawn before the edit are lost.
            ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

#End Region

#Region "    CLONE"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references. _valueSets, _dataLabels and _graphProgressions are
        ' replaced, so the clone shares none of them with this instance.
        Dim set1 As BarGraphs = CType(Me.MemberwiseClone, BarGraphs)
        set1._valueSets = CType(ValueSets.Clone, TCollection(Of BarGraphsValueSet))
        set1._dataLabels = CType(DataLabels.Clone, TCollection(Of DataLabel))
        set1._graphProgressions = GraphProgressions.Clone
        ' The base class completes the copy of its own members on the clone passed in, and the
        ' result is cast back to this type.
        set1 = CType(MyBase.Clone(set1), BarGraphs)
        Return set1
    End Function

#End Region

End Class

End Namespace
