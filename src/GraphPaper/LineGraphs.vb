' Builds worksheets of blank line-graph grids, one grid per exercise, and ties their settings to a
' property grid and to XML storage. LineGraphs holds every setting for the whole set and owns the
' list of LineGraphsExercise items. Each exercise owns one LineGraph that does the building,
' formatting and drawing. Work runs in a fixed order: CreateExercises refills Items,
' CreateStructure builds each grid from Columns and Rows, and RefreshStructure pushes fonts,
' colours and scale settings into each graph before measuring it. The exercises carry no answers
' or random data, so regenerating rebuilds the same grids from the settings.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports VisualHint.SmartPropertyGrid

Namespace GraphPaper
  Public Class LineGraphs
    Inherits ExerciseSet

#Region " Properties "
    Private _columns As Integer = 10
    ''' <summary>
    ''' The setter stores any value it is given. The 2 to 40 limit is stated only in the validator
    ''' attribute, and CreateStructure passes the stored value straight to the graph builder.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> _
    Public Property Columns() As Integer
      Get
        Return _columns
      End Get
      Set(newValue As Integer)
        _columns = newValue
      End Set
    End Property

    Private _rows As Integer = 10
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> _
    Public Property Rows() As Integer
      Get
        Return _rows
      End Get
      Set(newValue As Integer)
        _rows = newValue
      End Set
    End Property

    ''' <summary>
    ''' Defaults to False. Like every other setting here, it is only passed on to each graph in
    ''' RefreshStructure.
    ''' </summary>
    Private _mirrorScale As Boolean
    <Browsable(True),
    PropertyValueDisplayedAs("", "")>
    Public Property MirrorScale() As Boolean
      Get
        Return _mirrorScale
      End Get
      Set(newValue As Boolean)
        _mirrorScale = newValue
      End Set
    End Property

    ''' <summary>
    ''' Default 300 lies inside the 200 to 800 validator range. The value goes to each graph through
    ''' RefreshStructure, so the graph's Width and Height, and the exercise dimensions taken from
    ''' them, follow it.
    ''' </summary>
    Private _graphSize As Integer = 300
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
    Public Property GraphSize() As Integer
      Get
        Return _graphSize
      End Get
      Set(newValue As Integer)
        _graphSize = newValue
      End Set
    End Property

    Private _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
    <Browsable(True),
    PropertyValueDisplayedAs("Solid", "Dots")>
    Public Property GraphLineStyle() As GraphingLineStyleEnumeration
      Get
        Return _graphLineStyle
      End Get
      Set(newValue As GraphingLineStyleEnumeration)
        _graphLineStyle = newValue
      End Set
    End Property

    Private _xVisible As Boolean = True
    <Browsable(True),
    PropertyValueDisplayedAs("", "")>
    Public Property XVisible() As Boolean
      Get
        Return _xVisible
      End Get
      Set(newValue As Boolean)
        _xVisible = newValue
      End Set
    End Property

    Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
    <Browsable(True),
    PropertyValueDisplayedAs("Numeric", "Alphabetic")>
    Public Property XStyle() As GraphingCoordinateStyleEnumeration
      Get
        Return _xStyle
      End Get
      Set(newValue As GraphingCoordinateStyleEnumeration)
        _xStyle = newValue
      End Set
    End Property

    Private _xOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
    <Browsable(True),
    PropertyValueDisplayedAs("Ascending", "Descending")>
    Public Property XOrder() As GraphingOrderEnumeration
      Get
        Return _xOrder
      End Get
      Set(newValue As GraphingOrderEnumeration)
        _xOrder = newValue
      End Set
    End Property

    ''' <summary>
    ''' Together with XIncrement, this gives the first value and the step of the horizontal scale.
    ''' For example, a start of -5 with an increment of 2 steps the scale -5, -3, -1 and so on, if
    ''' the graph labels its lines in sequence.
    ''' </summary>
    Private _xStartPoint As Integer
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property XStartPoint() As Integer
      Get
        Return _xStartPoint
      End Get
      Set(newValue As Integer)
        _xStartPoint = newValue
      End Set
    End Property

    ''' <summary>
    ''' Starts at 1, matching the validator's lower bound. Zero is outside the validator range, but
    ''' the setter itself does not stop it.
    ''' </summary>
    Private _xIncrement As Integer = 1
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
    Public Property XIncrement() As Integer
      Get
        Return _xIncrement
      End Get
      Set(newValue As Integer)
        _xIncrement = newValue
      End Set
    End Property

    Private _yVisible As Boolean = True
    <Browsable(True),
    PropertyValueDisplayedAs("", "")>
    Public Property YVisible() As Boolean
      Get
        Return _yVisible
      End Get
      Set(newValue As Boolean)
        _yVisible = newValue
      End Set
    End Property

    Private _yStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
    <Browsable(True),
    PropertyValueDisplayedAs("Numeric", "Alphabetic")>
    Public Property YStyle() As GraphingCoordinateStyleEnumeration
      Get
        Return _yStyle
      End Get
      Set(newValue As GraphingCoordinateStyleEnumeration)
        _yStyle = newValue
      End Set
    End Property

    Private _yOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
    <Browsable(True),
    PropertyValueDisplayedAs("Ascending", "Descending")>
    Public Property YOrder() As GraphingOrderEnumeration
      Get
        Return _yOrder
      End Get
      Set(newValue As GraphingOrderEnumeration)
        _yOrder = newValue
      End Set
    End Property

    Private _yStartPoint As Integer
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property YStartPoint() As Integer
      Get
        Return _yStartPoint
      End Get
      Set(newValue As Integer)
        _yStartPoint = newValue
      End Set
    End Property

    Private _yIncrement As Integer = 1
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
    Public Property YIncrement() As Integer
      Get
        Return _yIncrement
      End Get
      Set(newValue As Integer)
        _yIncrement = newValue
      End Set
    End Property

    ''' <summary>
    ''' Can also be set from outside through ApplyColorChange, not just from the property grid.
    ''' </summary>
    Private _graphLineColor As Color = Color.Black
    <Browsable(True), _
     ForceEditor(), _
     Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))> _
    Public Property GraphLineColor() As Color
      Get
        Return _graphLineColor
      End Get
      Set(newValue As Color)
        _graphLineColor = newValue
      End Set
    End Property
#End Region

#Region " Property Grid Integration "
    ''' <summary>
    ''' Builds the grid in a fixed layout: the inherited top category, then the general graph
    ''' settings, then "Horizontal Scale" and "Vertical Scale" subcategories, then the inherited
    ''' final entries. Every entry binds by property name to this object. Renaming a property means
    ''' changing its string here, and the XML read and write calls find properties through the same
    ''' reflection-style lookup.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

      Dim prop As PropertyEnumerator = Nothing
      Dim category As PropertyEnumerator = Nothing
      Dim subCategory As PropertyEnumerator = Nothing

      'Add the TopCategory (Inherited from ExerciseSet)
      category = GetInitialProperties(propGrid)

      'AppendProperty integer.
      prop = propGrid.AppendProperty(category, 4, "Columns", Me, "Columns", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      prop.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      'AppendProperty integer.
      prop = propGrid.AppendProperty(category, 4, "Rows", Me, "Rows", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      prop.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      'AppendProperty boolean.
      prop = propGrid.AppendProperty(category, 2, "Mirror Scale", Me, "MirrorScale", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      prop.Property.Value.Look = New PropertyCheckboxLook
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Determines whether the scales are mirrored on the opposite sides of the graph."

      'AppendProperty integer.
      prop = propGrid.AppendProperty(category, 5, "Graph Size", Me, "GraphSize", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      prop.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      'AppendProperty enumeration.
      prop = propGrid.AppendProperty(category, 3, "Line Style", Me, "GraphLineStyle", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      prop.Property.Value.Look = New PropertyRadioButtonLook
      ' Makes the radio-button row as tall as the number of choices. With the two displayed values
      ' "Solid" and "Dots", the row is two lines high.
      prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Sets the graph line style."

      'AppendProperty color.
      prop = propGrid.AppendProperty(category, 1, "Graph Line Color", Me, "GraphLineColor", "")
      ' Tagged Refresh, not ExerciseSetGenerate like the other entries. The colour only reaches
      ' the graphs through RefreshStructure, which Refresh calls, so the grids need no rebuild
      ' when it changes.
      prop.Property.Tag = PropertyTagEnumeration.Refresh
      prop.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

      'AppendSubCategory.
      subCategory = propGrid.AppendSubCategory(category, 1, "Horizontal Scale")

      'AppendProperty boolean.
      prop = propGrid.AppendProperty(subCategory, 2, "Visible", Me, "XVisible", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      prop.Property.Value.Look = New PropertyCheckboxLook
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

      'AppendProperty enumeration.
      prop = propGrid.AppendProperty(subCategory, 3, "Style", Me, "XStyle", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      prop.Property.Value.Look = New PropertyRadioButtonLook
      prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Sets the style for the horizontal scale."

      'AppendProperty enumeration.
      prop = propGrid.AppendProperty(subCategory, 3, "Order", Me, "XOrder", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      prop.Property.Value.Look = New PropertyRadioButtonLook
      prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Sets the horizontal scale order."

      'AppendProperty integer.
      prop = propGrid.AppendProperty(subCategory, 5, "Start Point", Me, "XStartPoint", "")
      prop.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      'AppendProperty integer.
      prop = propGrid.AppendProperty(subCategory, 5, "Increment", Me, "XIncrement", "")
      prop.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      'AppendSubCategory.
      subCategory = propGrid.AppendSubCategory(category, 1, "Vertical Scale")

      'AppendProperty boolean.
      prop = propGrid.AppendProperty(subCategory, 2, "Visible", Me, "YVisible", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      prop.Property.Value.Look = New PropertyCheckboxLook
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Determines whether the vertical scale is visible on the graph."

      'AppendProperty enumeration.
      prop = propGrid.AppendProperty(subCategory, 3, "Style", Me, "YStyle", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      prop.Property.Value.Look = New PropertyRadioButtonLook
      prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Sets the style for the vertical scale."

      'AppendProperty enumeration.
      prop = propGrid.AppendProperty(subCategory, 3, "Order", Me, "YOrder", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      prop.Property.Value.Look = New PropertyRadioButtonLook
      prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      prop.Property.Comment = "Sets the vertical scale order."

      'AppendProperty integer.
      prop = propGrid.AppendProperty(subCategory, 5, "Start Point", Me, "YStartPoint", "")
      prop.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      'AppendProperty integer.
      prop = propGrid.AppendProperty(subCategory, 5, "Increment", Me, "YIncrement", "")
      prop.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
      prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      'Add Methods at end (Inherited from Item)
      GetFinalProperties(propGrid)

    End Sub
#End Region

#Region " Constructors "
    Public Sub New()
      MyBase.New()
      ' ElementName becomes the XML start element in WriteElement, so changing it affects whether
      ' saved documents can be matched on reading.
      ElementName = "GraphPaper.LineGraphs"
      Name = "Line Graphs"

      Instructions.Text = My.Resources.InstructionsCompleteGraph
      ' Copies Name, so Name has to be assigned before this line.
      Title.Text = Name
      HasAnswerBank = False
      ' A blank grid has nothing to check, so answer lines and the answer bank are turned off.
      HasNoAnswers = True
      Appearance.HasAnswerLines = False
      Appearance.HasBackgroundGrid = False
      NumberOfExercises = 2
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Items are recreated before being built, because CreateStructure only visits what is already
    ''' in Items. The base call runs last, once the new grids exist.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
      CreateExercises()
      CreateStructure()
      MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Unlike ExerciseSetGenerate, this also calls RefreshStructure. That ends with
    ''' CalculateDimensions, so every exercise is formatted and measured before the base setup runs
    ''' with the given width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
      CreateExercises()
      CreateStructure()
      RefreshStructure()
      MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then the graphs are reformatted from the current Appearance,
    ''' Numbering and graph settings.
    ''' </summary>
    Public Overrides Sub Refresh()
      MyBase.Refresh()
      RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
      MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Left empty on purpose, because the grids hold no generated values. Their content depends
    ''' only on the settings.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
      'There is no data to generate.
    End Sub

    ''' <summary>
    ''' Throws away all existing exercises, including any per-exercise graph state, and creates
    ''' fresh ones. With NumberOfExercises = 2 it adds exercises with indexes 0 and 1. With 0 or
    ''' less the loop never runs and Items stays empty.
    ''' </summary>
    Public Sub CreateExercises()
      Dim exercise As LineGraphsExercise

      Items.Clear()
      'Create exercises based on NumberOfExercises and add them to the Items list.
      For index As Integer = 0 To NumberOfExercises - 1
        exercise = New LineGraphsExercise
        exercise.ExerciseIndex = index
        Items.Add(exercise)
      Next
    End Sub

    Public Sub CreateStructure()
      ' The For Each casts every item to LineGraphsExercise, so Items must hold only that type, or
      ' the loop throws InvalidCastException.
      For Each exercise As LineGraphsExercise In Items
        exercise.CreateStructure(Columns, Rows)
      Next
    End Sub

    ''' <summary>
    ''' Formats every exercise in a first pass and measures them only in a second pass.
    ''' CalculateDimensions reads Graph.Width, Graph.Height and the numbering area width, which the
    ''' format and numbering calls set up.
    ''' </summary>
    Public Sub RefreshStructure()
      For Each exercise As LineGraphsExercise In Items
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, MirrorScale, GraphSize, XVisible, XStyle, XOrder, XStartPoint, XIncrement, YVisible, YStyle, YOrder, YStartPoint, YIncrement, GraphLineStyle, GraphLineColor)
        exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
      Next

      For Each exercise As LineGraphsExercise In Items
        exercise.CalculateDimensions()
      Next
    End Sub

    ''' <summary>
    ''' The base class handles its own colour targets first. The graph lines change only for their
    ''' own enumeration value. This stores the colour and does not redraw, so it shows the next time
    ''' RefreshStructure runs.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
      MyBase.ApplyColorChange(applyChangeTo, newColor)
      If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GraphLines Then
        GraphLineColor = newColor
      End If
    End Sub

    ''' <summary>
    ''' Writes one element named by ElementName holding this class's "General" properties. The base
    ''' content is written before WriteEndElement, so it ends up inside the same element. Swapping
    ''' the last two steps would put the base data outside it.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
      If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
      writer.WriteStartElement(ElementName, "http://www.zallalor.com")

      'Call WriteProperties for each category of this class
      writer = XmlUtilities.WriteProperties(writer, Me, "General")

      'Call WriteElement on the Base Class
      writer = MyBase.WriteElement(writer)

      writer.WriteEndElement()
      Return writer
    End Function

    ''' <summary>
    ''' Writes the same "General" properties as WriteElement, but without a wrapping element of its
    ''' own.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
      If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
      'Call WriteProperties for each category of this class
      writer = XmlUtilities.WriteProperties(writer, Me, "General")

      'Call WriteOptions on the Base Class
      writer = MyBase.WriteOptions(writer)

      Return writer
    End Function

    ''' <summary>
    ''' A missing iterator is ignored, and the object keeps its current or default settings. Reading
    ''' fills the properties only. The grids are rebuilt later, for example by SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub

      'Call ReadProperties for each category of this class
      XmlUtilities.ReadProperties(iterator, Me, "General", False)

      'Call ReadElement on the Base Class
      MyBase.ReadElement(iterator)
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub

      'Call ReadProperties for each category of this class
      XmlUtilities.ReadProperties(iterator, Me, "General", False)

      'Call ReadOptions on the Base Class
      MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns False when item is Nothing, is not an exercise, or is not a LineGraphsExercise.
    ''' Otherwise it returns the exercise's Edit result, which for this exercise type is also False
    ''' after a message is shown.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
      If item IsNot Nothing Then
        Select Case item.ItemType
          Case ItemTypeEnumeration.Exercise
            Dim exercise As LineGraphsExercise = TryCast(item, LineGraphsExercise)
            If exercise IsNot Nothing Then
              Return exercise.Edit()
            End If
        End Select
      End If
      Return False
    End Function
#End Region

#Region " Clone "
    ''' <summary>
    ''' Starts from a shallow member copy and then hands it to the inherited Clone overload to
    ''' finish copying. The result keeps every setting of this instance.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim newGraphs As LineGraphs = DirectCast(MyBase.MemberwiseClone(), LineGraphs)
      newGraphs = DirectCast(Clone(newGraphs), LineGraphs)
      Return newGraphs
    End Function
#End Region

  End Class

  ''' <summary>
  ''' Wraps one LineGraph, places it to the right of the exercise number, and passes layout, colour
  ''' and drawing calls on to it.
  ''' </summary>
  Public Class LineGraphsExercise
    Inherits Exercise

#Region " Properties "
    ''' <summary>
    ''' Each exercise gets its own LineGraph at construction, so Graph is never Nothing unless
    ''' something assigns Nothing to it.
    ''' </summary>
    Private _graph As New LineGraph
    Public Property Graph() As LineGraph
      Get
        Return _graph
      End Get
      Set(newValue As LineGraph)
        _graph = newValue
      End Set
    End Property
#End Region

#Region " Constructors "
    Public Sub New()
      MyBase.New()
    End Sub
#End Region

#Region " Methods "
    Public Sub CreateStructure(columns As Integer, rows As Integer)
      Graph.Build(columns, rows)
    End Sub

    ''' <summary>
    ''' Only passes its arguments through to Graph.Refresh, apart from the font. A Nothing font is
    ''' swapped for a 12-point sans-serif one, so the graph always gets a font to measure with.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, mirrorCoordinates As Boolean, graphSize As Integer, horizontalVisible As Boolean, horizontalStyle As GraphingCoordinateStyleEnumeration, horizontalOrder As GraphingOrderEnumeration, horizontalStartPoint As Integer, horizontalIncrement As Integer, verticalVisible As Boolean, verticalStyle As GraphingCoordinateStyleEnumeration, verticalOrder As GraphingOrderEnumeration, verticalStartPoint As Integer, verticalIncrement As Integer, graphLineStyle As GraphingLineStyleEnumeration, graphLineColor As Color)
      If font Is Nothing Then
        'If no font is provided create a default font.
        font = FontUtilities.GetFullStyleSansSerifFont(12)
      End If
      Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle, graphLineColor)
    End Sub

    ''' <summary>
    ''' The outer width adds the numbering area and a 4-unit gap to the graph width. For example, a
    ''' graph 300 wide with a numbering area 30 wide gives OuterWidth 334, while InnerWidth stays
    ''' 300.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
      InnerWidth = Graph.Width
      OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
      InnerHeight = Graph.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
      MyBase.SetLocationLeft(left, columnWidth)
      ' Places the graph after the numbering area and the same 4-unit gap counted in OuterWidth.
      ' For example, left 100 with a numbering area 30 wide puts the graph at 134.
      Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
      MyBase.SetLocationTop(top)
      ' The graph's top lines up with the exercise's top, so number and grid start on the same
      ' line.
      Graph.SetLocationTop(top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
      ' Only the graph is recoloured here, and the base method is not called.
      Graph.RefreshKeyColor(keyColor)
    End Sub

    ''' <summary>
    ''' No editor exists for a blank grid. The user is told so, and False is returned to show
    ''' nothing changed.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
      Utilities.ShowNoEditorMessage()
      Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
      Return Nothing
    End Function

    ''' <summary>
    ''' Shifts the base position and the graph by the same amount, keeping the gap set in
    ''' SetLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
      MyBase.AdjustLocationLeft(leftAdjustment)
      Graph.AdjustLocationLeft(leftAdjustment)
    End Sub

    ''' <summary>
    ''' Moves both by the same amount vertically as well, so the graph stays level with the exercise
    ''' number.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
      MyBase.AdjustLocationTop(topAdjustment)
      Graph.AdjustLocationTop(topAdjustment)
    End Sub
#End Region

#Region " Clone "
    ''' <summary>
    ''' MemberwiseClone copies references, so ExerciseNumber and Graph are cloned separately.
    ''' Without that, moving or reformatting the copy would also change the original's label and
    ''' grid.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim newExercise As LineGraphsExercise = DirectCast(MyBase.MemberwiseClone(), LineGraphsExercise)
      newExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)
      newExercise.Graph = DirectCast(Me.Graph.Clone(), LineGraph)
      Return newExercise
    End Function
#End Region

#Region " Draw "
    ''' <summary>
    ''' Both parts get the same offsets and zoom, because their own positions were already set by
    ''' the location methods. The number is drawn before the graph.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
      ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
#End Region

#Region " WriteXml "
    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
      Return Nothing
    End Function
#End Region


  End Class

End Namespace
