' Builds a set of four-quadrant coordinate-grid exercises. GenerateNewData fills m_valueSets with
' random integer points and limits repeats, CreateExercises wraps each value set in an exercise,
' and CreateStructure and RefreshStructure then lay out and format those exercises using the grid
' and table options from the property panel. m_valueSets and Items stay aligned by index, one
' exercise per value set, and Shuffle keeps that pairing by reordering both with the same
' permutation. Each build path runs its steps in the order data, exercises, structure, formatting.
' WriteElement and ReadElement store the options and points, and SetupAfterOpen rebuilds the
' exercises from the stored points.
Option Explicit On
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml.XPath

Namespace Coordinates
Public Class RectangularCoordinates : Inherits DocData.ExerciseSet
#Region " Local Constants, Variables, and Properties "
   ''' <summary>
   ''' One value set per exercise, in the same order as Items. GenerateNewData or ReadElement fills
   ''' it, and Shuffle is the only method that reorders it.
   ''' </summary>
   Private m_valueSets As New TCollection(Of RectangularCoordinatesValueSet)
#End Region

#Region " Properties for Property Panel "
   ''' <summary>
   ''' Chooses between identifying and plotting points. RefreshStructure passes it to every
   ''' exercise, and its two display strings set the radio-button row height in GetProperties.
   ''' </summary>
   Private _task As SingleRectangularCoordinatesTaskEnumeration = SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Identify Points", "Plot Points")> _
   Public Property Task() As SingleRectangularCoordinatesTaskEnumeration
      Get
         Return _task
      End Get
      Set(ByVal Value As SingleRectangularCoordinatesTaskEnumeration)
         _task = Value
      End Set
   End Property

   ''' <summary>
   ''' Maximum grid size in hundredths of an inch, limited to 200–800 by the panel validator. Only
   ''' RefreshStructure reads it, so a change needs reformatting but no new data.
   ''' </summary>
   Private _gridSize As Integer = 300
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 200, 800)> _
   Public Property GridSize() As Integer
      Get
         Return _gridSize
      End Get
      Set(ByVal Value As Integer)
         _gridSize = Value
      End Set
   End Property

   ''' <summary>
   ''' Points generated per exercise, limited to 0–26 on the panel. At 0, every value set has an
   ''' empty coordinate list.
   ''' </summary>
   Private _numberOfPoints As Integer = 6
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 26)> _
   Public Property NumberOfPoints() As Integer
      Get
         Return _numberOfPoints
      End Get
      Set(ByVal Value As Integer)
         _numberOfPoints = Value
      End Set
   End Property

   'this property is necessary to edit the grid font, get/set properties 
   Private _editGridFont As String = String.Empty
   ''' <summary>
   ''' Text form of GridFont used by the property panel. It is kept in step with _gridFont in both
   ''' directions.
   ''' </summary>
   Public Property EditGridFont() As String
      Get
         Return _editGridFont
      End Get
      Set(ByVal Value As String)
         ' An equal string is ignored, which ends the round trip when the GridFont setter writes
         ' back the same text.
         If _editGridFont <> Value Then
            Dim font As Font = FontUtilities.GetFontFromPropertyString(Value)
            If font IsNot Nothing Then
               _editGridFont = Value
               _gridFont = font
            Else
               If _gridFont IsNot Nothing Then
                  _editGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
               Else
                  _editGridFont = String.Empty
               End If
            End If
         End If
      End Set
   End Property

   Private _gridFont As Font
   <System.ComponentModel.Browsable(True)> _
   Public Property GridFont() As Font
      Get
         Return _gridFont
      End Get
      Set(ByVal Value As Font)
         ' Setting the font also rewrites EditGridFont. If that text changes, its setter parses it
         ' and stores the parsed font back in _gridFont.
         _gridFont = Value
         If _gridFont IsNot Nothing Then
            EditGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
         Else
            EditGridFont = String.Empty
         End If
      End Set
   End Property

   Private _tableColumns As Integer = 2
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 6)> _
   Public Property TableColumns() As Integer
      Get
         Return _tableColumns
      End Get
      Set(ByVal Value As Integer)
         _tableColumns = Value
      End Set
   End Property

   Private _tableRowSpacing As Integer = 25
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 50)> _
   Public Property TableRowSpacing() As Integer
      Get
         Return _tableRowSpacing
      End Get
      Set(ByVal Value As Integer)
         _tableRowSpacing = Value
      End Set
   End Property

   ''' <summary>
   ''' Positive end of the x axis. GenerateNewData draws x values up to and including this number.
   ''' </summary>
   Private _xAxisMaxValue As Integer = 5
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 4, 10)> _
   Public Property XAxisMaxValue() As Integer
      Get
         Return _xAxisMaxValue
      End Get
      Set(ByVal Value As Integer)
         _xAxisMaxValue = Value
      End Set
   End Property

   Private _yAxisMaxValue As Integer = 5
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 4, 10)> _
   Public Property YAxisMaxValue() As Integer
      Get
         Return _yAxisMaxValue
      End Get
      Set(ByVal Value As Integer)
         _yAxisMaxValue = Value
      End Set
   End Property

   ''' <summary>
   ''' Shown on the panel as "Show Axes Numbering" and passed as ShowAxes to RefreshStructure.
   ''' </summary>
   Private _showAxes As Boolean = True
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
   Public Property ShowAxes() As Boolean
      Get
         Return _showAxes
      End Get
      Set(ByVal Value As Boolean)
         _showAxes = Value
      End Set
   End Property

   Private _showAxesLabels As Boolean = True
   <System.ComponentModel.Browsable(True), _
   VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
   Public Property ShowAxesLabels() As Boolean
      Get
         Return _showAxesLabels
      End Get
      Set(ByVal Value As Boolean)
         _showAxesLabels = Value
      End Set
   End Property

   Private _gridFontColor As Color = Color.DimGray
   <System.ComponentModel.Browsable(True), _
   System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
   VisualHint.SmartPropertyGrid.ForceEditor()> _
   Public Property GridFontColor() As Color
      Get
         Return _gridFontColor
      End Get
      Set(ByVal Value As Color)
         _gridFontColor = Value
      End Set
   End Property

   Private _gridLineColor As Color = Color.Silver
   <System.ComponentModel.Browsable(True), _
   System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
   VisualHint.SmartPropertyGrid.ForceEditor()> _
   Public Property GridLineColor() As Color
      Get
         Return _gridLineColor
      End Get
      Set(ByVal Value As Color)
         _gridLineColor = Value
      End Set
   End Property

   Private _axesLineColor As Color = Color.DimGray
   <System.ComponentModel.Browsable(True), _
   System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
   VisualHint.SmartPropertyGrid.ForceEditor()> _
   Public Property AxesLineColor() As Color
      Get
         Return _axesLineColor
      End Get
      Set(ByVal Value As Color)
         _axesLineColor = Value
      End Set
   End Property

   ''' <summary>
   ''' Builds this set's panel rows on top of the shared rows from GetInitialProperties and finishes
   ''' with GetFinalProperties. The rows are grouped under the general category, a Grid subcategory
   ''' and a Point Identity Table subcategory.
   ''' </summary>
   Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

      Dim propEnumGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
      Dim propEnumTable As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
      Dim propEnumGrid As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
      propEnumGeneral = GetInitialProperties(propGrid)
      ' Task is tagged ExerciseSetUpdate. Point count and axis maxima are tagged
      ' ExerciseSetGenerate because GenerateNewData reads them, and the visual rows are tagged
      ' Refresh because only RefreshStructure uses them.
      propEnumTable = propGrid.AppendProperty(propEnumGeneral, 3, "Task", Me, "Task", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      propEnumTable.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
      ' One row of height per radio option, so both task choices are visible.
      propEnumTable.Property.HeightMultiplier = propEnumTable.Property.Value.GetDisplayedValues.Length
      propEnumTable.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      propEnumTable.Property.Comment = "Sets the exercise task."

      propEnumTable = propGrid.AppendProperty(propEnumGeneral, 4, "Number of Points", Me, "NumberOfPoints", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnumTable.Property.Comment = "Sets the number of coordinate points displayed. Valid values: 0 - 26."
      propEnumTable.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnumGrid = propGrid.AppendSubCategory(propEnumGeneral, 1, "Grid")
      propEnumTable = propGrid.AppendProperty(propEnumGrid, 4, "X Axis Maximum Value", Me, "XAxisMaxValue", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnumTable.Property.Comment = "Sets the maximum value of the x axis. Valid values: 4 - 10."
      propEnumTable.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnumTable = propGrid.AppendProperty(propEnumGrid, 4, "Y Axis Maximum Value", Me, "YAxisMaxValue", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnumTable.Property.Comment = "Sets the maximum value of the y axis. Valid values: 4 - 10."
      propEnumTable.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnumTable = propGrid.AppendProperty(propEnumGrid, 5, "Maximum Grid Size", Me, "GridSize", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnumTable.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh

      propEnumTable = propGrid.AppendProperty(propEnumGrid, 2, "Show Axes Numbering", Me, "ShowAxes", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      propEnumTable.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable.Property.Comment = "Determines whether the axes numbering is shown on the grid."

      propEnumTable = propGrid.AppendProperty(propEnumGrid, 2, "Show Axes Labels", Me, "ShowAxesLabels", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      propEnumTable.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable.Property.Comment = "Determines whether labels for the x/y axes are shown on the grid."

      ' This row is bound to the EditGridFont text rather than the Font object and uses the
      ' ButtonEditElement1 id with an edit-button feel. EditElement1 holds the font dialog.
      propEnumTable = propGrid.AppendProperty(propEnumGrid, PropertyIdEnumeration.ButtonEditElement1, "Grid Labels Font", Me, "EditGridFont", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable.Property.Comment = "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

      propEnumTable = propGrid.AppendProperty(propEnumGrid, 1, "Grid Numbering Color", Me, "GridFontColor", "")
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable.Property.Comment = "The color used to display the grid font for axes numbering and labels. Press the ellipsis button to display the color selection dialog."

      propEnumTable = propGrid.AppendProperty(propEnumGrid, 1, "Grid Line Color", Me, "GridLineColor", "")
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable.Property.Comment = "The color used to display the grid lines. Press the ellipsis button to display the color selection dialog."

      propEnumTable = propGrid.AppendProperty(propEnumGrid, 1, "Axes Line Color", Me, "AxesLineColor", "")
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable.Property.Comment = "The color used to display the axes lines. Press the ellipsis button to display the color selection dialog."

      ' propEnumGrid is reused for the second subcategory, so the rows after it attach to the
      ' table group.
      propEnumGrid = propGrid.AppendSubCategory(propEnumGeneral, 1, "Point Identity Table")
      propEnumTable = propGrid.AppendProperty(propEnumGrid, 4, "Number of Columns", Me, "TableColumns", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnumTable.Property.Comment = "Sets the number of columns in the point identity table. Valid values: 1 - 6."
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable = propGrid.AppendProperty(propEnumGrid, 5, "Row Spacing", Me, "TableRowSpacing", "")
      propEnumTable.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      propEnumTable.Property.Tag = PropertyTagEnumeration.Refresh
      propEnumTable.Property.Comment = "Sets the spacing between table rows in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 50."

      GetFinalProperties(propGrid)
   End Sub
#End Region

#Region " Construction and Initialization "
   ''' <summary>
   ''' Sets defaults for a new set: four exercises, no answer bank and no background grid. GridFont
   ''' is assigned through its property so that EditGridFont gets the matching text.
   ''' </summary>
   Public Sub New()
      ElementName = "Coordinates.RectangularCoordinates"

      Name = "Cartesian Coordinates - Four Quadrants"
      Instructions.Text = "Fill in as indicated."
      Title.Text = Name
      HasAnswerBank = False
      Appearance.HasBackgroundGrid = False
      NumberOfExercises = 4
      GridFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)
   End Sub
#End Region

#Region " Public Methods "
   ''' <summary>
   ''' Full regeneration. The order matters because exercises are built from m_valueSets and
   ''' structures are built from the exercises.
   ''' </summary>
   Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      CreateExercises()
      CreateStructure()
      MyBase.ExerciseSetGenerate()
   End Sub

   ''' <summary>
   ''' Restores the set after loading. New points are generated only when the first value set read
   ''' has no coordinates, which requires at least one entry in m_valueSets. Exercises are then
   ''' rebuilt and formatted before the base setup runs.
   ''' </summary>
   Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
      If m_valueSets(0).Coordinates.Count = 0 Then
         GenerateNewData()
      End If
      CreateExercises()
      CreateStructure()
      RefreshStructure()
      MyBase.SetupAfterOpen(width)
   End Sub

   ''' <summary>
   ''' Base refresh runs first, then the grid and table formatting is reapplied to every exercise.
   ''' </summary>
   Public Overrides Sub Refresh()
      MyBase.Refresh()
      RefreshStructure()
   End Sub

   Public Overrides Sub ExerciseSetUpdate()
      MyBase.ExerciseSetUpdate()
   End Sub

   ''' <summary>
   ''' Rebuilds m_valueSets with NumberOfExercises sets of NumberOfPoints random points each. Points
   ''' within a set are kept distinct, and each new set is checked against the earlier ones. Both
   ''' checks give up after a fixed number of retries and accept the repeat; only repeated sets are
   ''' counted in DuplicateCount.
   ''' </summary>
   Public Overrides Sub GenerateNewData()
      Dim valueSet As RectangularCoordinatesValueSet
      Dim count As Integer
      Dim coordinate As RectangularCoordinate = Nothing
      Dim coordinates As TCollection(Of RectangularCoordinate) = Nothing
      m_valueSets.Clear()
      DuplicateCount = 0
      For index As Integer = 0 To NumberOfExercises - 1
         valueSet = New RectangularCoordinatesValueSet

         'get number of duplicate attempts per coordinate
         count = 0
         ' Each pass builds a complete candidate set. count runs from 0 to 100, so an exercise
         ' gets at most 101 candidates.
         Do
            'get coordinates first
            coordinates = New TCollection(Of RectangularCoordinate)
            For pointIndex As Integer = 0 To NumberOfPoints - 1
               coordinate = New RectangularCoordinate
               ' innerCount runs from 0 to 10, giving up to 11 draws per point. On the 11th draw
               ' (innerCount = 10) the point is added even if it repeats, and the loop then ends
               ' because innerCount becomes 11.
               Dim innerCount As Integer = 0
               Do
                  'assign integers for min/max random #
                  Dim min As Integer = Utilities.ChangePositiveToNegative(XAxisMaxValue)
                  Dim max As Integer = Utilities.ChangePositiveToNegative(YAxisMaxValue)
                  'get random coordinate
                  coordinate.CoordinateX = FormWorkspace.MyRandom.Next(min, XAxisMaxValue + 1)
                  coordinate.CoordinateY = FormWorkspace.MyRandom.Next(max, YAxisMaxValue + 1)
                  'check coordinates for duplicates
                  If Not IsDuplicateCoordinate(coordinate, coordinates) Then
                     coordinates.Add(coordinate)
                     Exit Do
                  Else
                     'too many duplicate attempts?
                     If innerCount = 10 Then
                        coordinates.Add(coordinate)
                     End If
                  End If
                  'increment count
                  innerCount += 1
               Loop While innerCount <= 10
            Next

            'assign values to valueSet
            valueSet.Coordinates = coordinates
            ' The same valueSet object is reused across retries. Each retry gives it a new
            ' coordinates collection, so only the accepted candidate's points remain.
            valueSet.XAxisMaxValue = XAxisMaxValue
            valueSet.YAxisMaxValue = YAxisMaxValue

            'is this a duplicate value set
            If Not IsDuplicate(valueSet) Then
               m_valueSets.Add(valueSet)
               Exit Do
            Else
               'too many duplicate attempts?
               If count = 100 Then
                  ' After 101 rejected candidates (count = 100), the last candidate is kept and
                  ' counted as a duplicate.
                  m_valueSets.Add(valueSet)
                  DuplicateCount += 1
               End If
            End If
            count += 1
         Loop While count <= 100
      Next
      'set duplicate condition
      If DuplicateCount > 0 Then ShowDuplicates = True
   End Sub

   ''' <summary>
   ''' Linear scan that returns True when any point already in the list has the same x and y.
   ''' </summary>
   Private Function IsDuplicateCoordinate(ByVal coordinate As RectangularCoordinate, _
                                ByVal coordinates As TCollection(Of RectangularCoordinate)) As Boolean
      For coordinateIndex As Integer = 0 To coordinates.Count - 1
         If coordinates(coordinateIndex).CoordinateX = coordinate.CoordinateX AndAlso _
            coordinates(coordinateIndex).CoordinateY = coordinate.CoordinateY Then
            Return True
         End If
      Next
      Return False
   End Function

   ''' <summary>
   ''' Compares the candidate with every stored set position by position, and one equal point at the
   ''' same index counts as a duplicate. For example, stored (1, 2), (3, -4) and candidate (0, 0),
   ''' (3, -4) match at index 1. Indexes are taken from each stored set, so the candidate needs at
   ''' least as many points; this holds because every set in one run uses NumberOfPoints.
   ''' </summary>
   Private Function IsDuplicate(ByVal valueSet As RectangularCoordinatesValueSet) As Boolean
      For valueSetIndex As Integer = 0 To m_valueSets.Count - 1
         For coordinateIndex As Integer = 0 To m_valueSets(valueSetIndex).Coordinates.Count - 1
            If m_valueSets(valueSetIndex).Coordinates(coordinateIndex).CoordinateX = _
               valueSet.Coordinates(coordinateIndex).CoordinateX AndAlso _
               m_valueSets(valueSetIndex).Coordinates(coordinateIndex).CoordinateY = _
               valueSet.Coordinates(coordinateIndex).CoordinateY Then
               Return True
            End If
         Next
      Next
      Return False
   End Function

   ''' <summary>
   ''' Replaces Items with one exercise per value set, in the same order. Each set's solution is
   ''' computed before its exercise is built, and ExerciseIndex records the position.
   ''' </summary>
   Public Sub CreateExercises()
      Items.Clear()
      Dim exercise As RectangularCoordinatesExercise
      For valueSetIndex As Integer = 0 To m_valueSets.Count - 1
         'calculate solution if applicable
         m_valueSets(valueSetIndex).CalculateSolution()
         'create the exercise
         exercise = New RectangularCoordinatesExercise(m_valueSets(valueSetIndex))
         'add to exercise set
         exercise.ExerciseIndex = valueSetIndex
         Items.Add(exercise)
      Next
   End Sub

   Public Sub CreateStructure()
      ' Expects Items to hold only exercises of this type, as CreateExercises produces.
      For Each exercise As RectangularCoordinatesExercise In Items
         exercise.CreateStructure()
      Next
   End Sub

   ''' <summary>
   ''' Works in two passes over Items: every exercise is formatted and numbered first, then
   ''' dimensions and answer-line options are set for each.
   ''' </summary>
   Public Sub RefreshStructure()
      For Each exercise As RectangularCoordinatesExercise In Items
         exercise.RefreshStructureFormat( _
            Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _
            GridSize, ShowAxes, Task, TableRowSpacing, TableColumns, _
            GridFont, GridLineColor, AxesLineColor, GridFontColor, ShowAxesLabels)
         exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
      Next
      For Each exercise As RectangularCoordinatesExercise In Items
         exercise.CalculateDimensions()
         exercise.SetAnswerLineOptions(Appearance.AnswerLines)
      Next
   End Sub

   Public Overrides Sub Shuffle()
      Dim scrambledValueSets As New TCollection(Of RectangularCoordinatesValueSet)
      Dim scrambledExercises As New ItemCollection
      ' One scrambled index list drives both collections, so value set i and exercise i still
      ' belong together afterwards.
      Dim scrambleDirectory As TCollection(Of Integer) = Utilities.GetScrambledIntegers(m_valueSets.Count)
      Dim index As Integer

      'shuffle exercises and valuesets together
      For index = 0 To m_valueSets.Count - 1
         scrambledValueSets.Add(m_valueSets.Item(scrambleDirectory(index)))
         scrambledExercises.Add(Items(scrambleDirectory(index)))
      Next

      ' Both collections are cleared only after the reordered copies have been read out by index.
      m_valueSets.Clear()
      Items.Clear()

      For Each valueSet As RectangularCoordinatesValueSet In scrambledValueSets
         m_valueSets.Add(valueSet)
      Next
      For Each item As Exercise In scrambledExercises
         Items.Add(item)
      Next
   End Sub

   ''' <summary>
   ''' After the base handling, a grid-font change gives this set its own clone of the new font
   ''' through GridFont, which also updates EditGridFont.
   ''' </summary>
   Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
      MyBase.ApplyFontChange(applyChangeTo, newFont)
      If applyChangeTo = FontChangeEnumeration.ExerciseSets_Grids Then
         GridFont = FontUtilities.GetFontClone(newFont)
      End If
   End Sub

   Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As Color)
      MyBase.ApplyColorChange(applyChangeTo, newColor)
      If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GridLabels Then
         GridFontColor = newColor
      End If
      ' A grid-lines change sets both the grid-line and axes-line colors.
      If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GridLines Then
         GridLineColor = newColor
         AxesLineColor = newColor
      End If
   End Sub

   ''' <summary>
   ''' Writes one element named by ElementName, containing the General properties, the base
   ''' exercise-set content, and a ValueSets element with one child per value set. ReadElement reads
   ''' this same layout back.
   ''' </summary>
   Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      writer.WriteStartElement(ElementName, "http://www.zallalor.com")
      'general
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      '   exercise set
      writer = MyBase.WriteElement(writer)
      'write value sets
      writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
      For Each valueSet As RectangularCoordinatesValueSet In m_valueSets
         writer = valueSet.WriteXml(writer)
      Next
      writer.WriteEndElement()
      writer.WriteEndElement()
      Return writer
   End Function

   ''' <summary>
   ''' Writes the same properties as WriteElement but without the value sets.
   ''' </summary>
   Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      'general
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      '   exercise set
      writer = MyBase.WriteOptions(writer)
      Return writer
   End Function

   ''' <summary>
   ''' Reads the General properties and base content, then adds a value set for each child of the
   ''' first ValueSets descendant. Sets are appended to m_valueSets and do not replace its current
   ''' contents.
   ''' </summary>
   Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub

      XmlUtilities.ReadProperties(iterator, Me, "General", False)
      MyBase.ReadElement(iterator)

      'read value sets
      'get value set parent node
      iterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
      ' Positions on the first ValueSets element found. If that element has no child elements, the
      ' method exits without adding anything.
      iterator.MoveNext()
      iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
      'make sure something was found before continuing
      If iterator.Count <= 0 Then Exit Sub

      Dim valueSet As RectangularCoordinatesValueSet
      Dim valueSetIterator As XPathNodeIterator
      Do While iterator.MoveNext
         valueSet = New RectangularCoordinatesValueSet
         ' Each value set reads from an iterator over its own element children.
         valueSetIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

         valueSet.ReadXml(valueSetIterator)
         m_valueSets.Add(valueSet)
      Loop
   End Sub

   Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub
      XmlUtilities.ReadProperties(iterator, Me, "General", False)
      MyBase.ReadOptions(iterator)
   End Sub

   ''' <summary>
   ''' Only exercises of this set's type are edited. Nothing, another item type or a cancelled edit
   ''' returns False, since Exit Function returns the Boolean default. After an accepted edit, the
   ''' answer-bank entry at ExerciseIndex is replaced with the exercise's solution text.
   ''' </summary>
   Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
      If item Is Nothing Then Exit Function
      If item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

      Dim exercise As RectangularCoordinatesExercise = TryCast(item, RectangularCoordinatesExercise)
      If exercise IsNot Nothing Then
         If exercise.Edit() Then
            'update answer bank
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
            Return True
         End If
      End If
      Return False
   End Function

   ''' <summary>
   ''' Opens the font dialog on GridFont. OK assigns through GridFont, which also updates
   ''' EditGridFont, and the Using block disposes the dialog.
   ''' </summary>
   Public Overrides Function EditElement1() As Boolean
      'show the font selector for the exercise set
      Using selector As New FormFontDialog
         selector.MyFont = GridFont
         If selector.ShowDialog = Windows.Forms.DialogResult.OK Then
            GridFont = (selector.MyFont)
            Return True
         End If
      End Using
      Return False
   End Function

   Public Overrides Function Clone() As Object
      ' MemberwiseClone would share m_valueSets, so the copy gets the collection's own Clone
      ' before the inherited Clone overload finishes the copy.
      Dim exerciseSet As RectangularCoordinates = CType(MemberwiseClone(), RectangularCoordinates)
      exerciseSet.m_valueSets = CType(m_valueSets.Clone, TCollection(Of RectangularCoordinatesValueSet))
      exerciseSet = CType(Clone(exerciseSet), RectangularCoordinates)
      Return exerciseSet
   End Function
#End Region

End Class
End Namespace
