' Generates and stores coordinate-grid exercises. Each exercise is a straight line y = slope * x +
' intercept with a few whole-number points on it. GenerateNewData picks a random slope and
' intercept for each exercise, and GetPlottedCoordinates walks the line to collect points inside a
' square grid that runs from -QuadrantPoints to +QuadrantPoints on both axes. The results are kept
' in m_valueSets, one value set per exercise. CreateExercises and CreateStructure then wrap each
' value set in an exercise item, and RefreshStructure passes the grid, table, font and color
' options to every exercise before measuring it. Value sets are written to and read from XML under
' a ValueSets element, and PlotLinesCoordinate stores each point's x and y as attributes.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Interfaces
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Utilities
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Coordinates
''' <summary>
''' One point on a plotted line, with its position in grid units, a label and a text solution; it is
''' copied with Clone and persisted through IWriteRead.
''' </summary>
Public Class PlotLinesCoordinate
    Implements ICloneable
    Implements IWriteRead

#Region "Public Declarations"

    ''' <summary>
    ''' Grid-unit position of the point; these two fields are the only ones WriteXml and ReadXml
    ''' handle, so the other fields are not restored after a save and reload.
    ''' </summary>
    Private _coordinateX As Single
    Private _coordinateY As Single
    Private _row As Integer
    Private _column As Integer
    Private _top As Single
    Private _left As Single
    Private _label As String
    Private _solution As String

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Starts Label and Solution as empty strings rather than Nothing, so string concatenation and
    ''' comparisons on them work before anything is assigned.
    ''' </summary>
    Public Sub New()

        _label = String.Empty
        _solution = String.Empty

    End Sub

#End Region

#Region "General Properties"

    Public Property CoordinateX() As Single
        Get
            Return _coordinateX
        End Get
        Set(ByVal value As Single)
            _coordinateX = value
        End Set
    End Property

    Public Property CoordinateY() As Single
        Get
            Return _coordinateY
        End Get
        Set(ByVal value As Single)
            _coordinateY = value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            _column = value
        End Set
    End Property

    Public Property Top() As Single
        Get
            Return _top
        End Get
        Set(ByVal value As Single)
            _top = value
        End Set
    End Property

    Public Property Left() As Single
        Get
            Return _left
        End Get
        Set(ByVal value As Single)
            _left = value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub CalculateSolution()

        ' Builds the answer text from the two coordinates, for example CoordinateX 2 and
        ' CoordinateY -3 give "(2, -3)"; call it again after changing either coordinate, because
        ' Solution is not updated on its own.
        Solution = "(" & CoordinateX & ", " & CoordinateY & ")"

    End Sub

#End Region

#Region "ICloneable Implementation"

    Public Function Clone() As Object Implements ICloneable.Clone

        Dim c As PlotLinesCoordinate
        ' MemberwiseClone is enough for a full copy here, because every field is a numeric value
        ' type or an immutable String.
        c = DirectCast(MemberwiseClone(), PlotLinesCoordinate)

        Return c

    End Function

#End Region

#Region "IWriteRead Implementation"

    ''' <summary>
    ''' Writes one empty Coordinate element that holds only the x and y attributes, and returns the
    ''' same writer so callers can chain calls; when the writer is Nothing it writes nothing and
    ''' returns Nothing.
    ''' </summary>
    Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml

        If myWriter Is Nothing = False Then

            myWriter.WriteStartElement("Coordinate")

            ' The Single values are passed where a String is expected and are converted implicitly
            ' when the attribute is written.
            myWriter.WriteAttributeString("coordinateX", CoordinateX)
            myWriter.WriteAttributeString("coordinateY", CoordinateY)

            myWriter.WriteEndElement()

        End If

        Return myWriter

    End Function

    ''' <summary>
    ''' Expects the iterator's Current to be positioned on a Coordinate element, and reads every
    ''' attribute on it, matching names without regard to case.
    ''' </summary>
    Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml

        If myIterator Is Nothing = False Then

            ' This moves the shared Current navigator off the element and onto its first
            ' attribute; if the element has no attributes, Current stays on the element, whose
            ' name matches neither case, so nothing is set.
            myIterator.Current.MoveToFirstAttribute()

            Select Case myIterator.Current.Name.ToLowerInvariant()

                ' Both sides are lower-cased, so "coordinatex", "CoordinateX" and "COORDINATEX"
                ' all match.
                Case "coordinateX".ToLowerInvariant
                    ' CInt rounds to the nearest whole number, so a stored 2.5 would be read back
                    ' as 2 under banker's rounding; the points that GetPlottedCoordinates keeps
                    ' have already passed the whole-number filter.
                    CoordinateX = CInt(myIterator.Current.Value)
                Case "coordinateY".ToLowerInvariant
                    CoordinateY = CInt(myIterator.Current.Value)

            End Select

            ' The first attribute was handled above, so this loop covers the rest; unknown
            ' attribute names are ignored, and a repeated name overwrites the earlier value.
            While myIterator.Current.MoveToNextAttribute()

                Select Case myIterator.Current.Name.ToLowerInvariant()

                    Case "coordinateX".ToLowerInvariant
                        CoordinateX = CInt(myIterator.Current.Value)
                    Case "coordinateY".ToLowerInvariant
                        CoordinateY = CInt(myIterator.Current.Value)

                End Select

            End While

        End If

    End Sub

#End Region

End Class

''' <summary>
''' Exercise set for plotting or identifying points on lines; the option properties are shown in the
''' property grid, and Items holds one exercise per entry of m_valueSets.
''' </summary>
Public Class PlotLines
    Inherits ExerciseSet

#Region "Public Declarations"

    ''' <summary>
    ''' Generated line data, kept in the same order as Items: CreateExercises builds exercise i from
    ''' entry i, and Shuffle reorders both with the same permutation.
    ''' </summary>
    Private m_valueSets As New TCollection(Of PlotLinesValueSet)

#End Region

#Region "Exercise Set Properties"

    ''' <summary>
    ''' Chooses whether the student identifies given points or plots them; RefreshStructure passes
    ''' the choice to every exercise.
    ''' </summary>
    Private _task As PlotLinesTaskEnumeration = PlotLinesTaskEnumeration.PlotPoints
    ''' <summary>
    ''' The display strings follow the order of the enumeration values and give the radio-button
    ''' list its two rows.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Identify Points", "Plot Points"})> _
    <Browsable(True)>
    Public Property Task() As PlotLinesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As PlotLinesTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' The 200 to 800 range is enforced only by the grid validator attribute; the setter itself
    ''' accepts any value. The value is used only when RefreshStructure passes it to the exercises.
    ''' </summary>
    Private _gridSize As Integer = 300
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 200, 800)> _
    <Browsable(True)>
    Public Property GridSize() As Integer
        Get
            Return _gridSize
        End Get
        Set(ByVal value As Integer)
            _gridSize = value
        End Set
    End Property

    ''' <summary>
    ''' Target number of points for each line, which the validator limits to 2 to 6; GenerateNewData
    ''' may still keep a line with fewer points when its retries run out.
    ''' </summary>
    Private _numberOfPoints As Integer = 4
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 2, 6)> _
    <Browsable(True)>
    Public Property NumberOfPoints() As Integer
        Get
            Return _numberOfPoints
        End Get
        Set(ByVal value As Integer)
            _numberOfPoints = value
        End Set
    End Property

    Private _editGridFont As String = String.Empty
    ''' <summary>
    ''' Text form of GridFont that the property grid edits; a valid entry replaces the font, and an
    ''' invalid one is reverted to text describing the current font.
    ''' </summary>
    Public Property EditGridFont() As String
        Get
            Return _editGridFont
        End Get
        Set(ByVal value As String)

            ' Returning early on unchanged text also stops the GridFont setter's round trip from
            ' reparsing text that is already stored.
            If _editGridFont = value Then Exit Property

            Dim newFont As Font = FontUtilities.GetFontFromPropertyString(value)

            If newFont Is Nothing = False Then
                _editGridFont = value
                _gridFont = newFont
            Else
                If _gridFont Is Nothing = False Then
                    ' Rebuilds text in the same "Name, Size, Style" form that GridFont produces,
                    ' for example "Arial, 10, Bold", so the grid shows the font that is actually
                    ' in use.
                    _editGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
                Else
                    _editGridFont = String.Empty
                End If
            End If

        End Set
    End Property

    Private _gridFont As Font
    <Browsable(True)>
    Public Property GridFont() As Font
        Get
            Return _gridFont
        End Get
        Set(ByVal value As Font)

            ' The value is stored first; the EditGridFont assignment below then parses its text
            ' form and, when parsing succeeds, replaces _gridFont with the parsed Font object.
            _gridFont = value

            If _gridFont Is Nothing = False Then
                EditGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
            Else
                EditGridFont = String.Empty
            End If

        End Set
    End Property

    Private _tableColumns As Integer = 2
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 6)> _
    <Browsable(True)>
    Public Property TableColumns() As Integer
        Get
            Return _tableColumns
        End Get
        Set(ByVal value As Integer)
            _tableColumns = value
        End Set
    End Property

    Private _tableRowSpacing As Integer = 25
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 50)> _
    <Browsable(True)>
    Public Property TableRowSpacing() As Integer
        Get
            Return _tableRowSpacing
        End Get
        Set(ByVal value As Integer)
            _tableRowSpacing = value
        End Set
    End Property

    ''' <summary>
    ''' Number of whole units on each side of zero; GenerateNewData makes both axes run from
    ''' -QuadrantPoints to +QuadrantPoints, so 7 gives a 15 by 15 lattice of whole-number points.
    ''' </summary>
    Private _quadrantPoints As Integer = 7
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 5, 10)> _
    <Browsable(True)>
    Public Property QuadrantPoints() As Integer
        Get
            Return _quadrantPoints
        End Get
        Set(ByVal value As Integer)
            _quadrantPoints = value
        End Set
    End Property

    Private _showAxes As Boolean = True
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    <Browsable(True)>
    Public Property ShowAxes() As Boolean
        Get
            Return _showAxes
        End Get
        Set(ByVal value As Boolean)
            _showAxes = value
        End Set
    End Property

    Private _showAxesLabels As Boolean = True
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    <Browsable(True)>
    Public Property ShowAxesLabels() As Boolean
        Get
            Return _showAxesLabels
        End Get
        Set(ByVal value As Boolean)
            _showAxesLabels = value
        End Set
    End Property

    Private _gridFontColor As Color = Color.DimGray
    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(UITypeEditor))>
    <VisualHint.SmartPropertyGrid.ForceEditor>
    Public Property GridFontColor() As Color
        Get
            Return _gridFontColor
        End Get
        Set(ByVal value As Color)
            _gridFontColor = value
        End Set
    End Property

    Private _gridLineColor As Color = Color.Silver
    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(UITypeEditor))>
    <VisualHint.SmartPropertyGrid.ForceEditor>
    Public Property GridLineColor() As Color
        Get
            Return _gridLineColor
        End Get
        Set(ByVal value As Color)
            _gridLineColor = value
        End Set
    End Property

    Private _axesLineColor As Color = Color.DimGray
    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(UITypeEditor))>
    <VisualHint.SmartPropertyGrid.ForceEditor>
    Public Property AxesLineColor() As Color
        Get
            Return _axesLineColor
        End Get
        Set(ByVal value As Color)
            _axesLineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Builds this set's entries in the property grid between the shared header and footer calls;
    ''' each property is bound by name to a property of this object, and its Tag marks what kind of
    ''' change an edit makes.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'setup your individual property grid objects here
        Dim theInitialProperties As PropertyEnumerator = Nothing
        Dim thisProperty As PropertyEnumerator = Nothing
        Dim thisSubCategory As PropertyEnumerator = Nothing

        'create grid properties here - first set is always the header properties 
        'where you are adding to, so don't change these lines
        theInitialProperties = GetInitialProperties(propGrid)

        'Add general category properties here

        thisProperty = propGrid.AppendProperty(theInitialProperties, 3, "Task", Me, "Task", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        thisProperty.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row as tall as the number of displayed choices, so both radio buttons are
        ' visible.
        thisProperty.Property.HeightMultiplier = thisProperty.Property.Value.GetDisplayedValues.Length
        thisProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        thisProperty.Property.Comment = "Sets the exercise task."

        thisProperty = propGrid.AppendProperty(theInitialProperties, 4, "Number of Points", Me, "NumberOfPoints", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        thisProperty.Property.Comment = "Sets the maximum number of coordinate points displayed. Valid values: 2 - 6. Note that depending on line slope and number of points displayed in the axes it is sometimes not possible to show more than two points."
        ' Tagged Generate because GenerateNewData reads NumberOfPoints, so a change needs new
        ' data; layout and color options below are tagged Refresh, because only RefreshStructure
        ' uses them.
        thisProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Add new categories and properties here - see property grid documentation 
        'for full details of available options, this is only quick reference

        'make a category
        thisSubCategory = propGrid.AppendSubCategory(theInitialProperties, 1, "Grid")

        'add a property
        thisProperty = propGrid.AppendProperty(thisSubCategory, 4, "Axis Points in Quadrant", Me, "QuadrantPoints", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        thisProperty.Property.Comment = "Sets the number of x and y axis points in each quadrant. Valid values: 5 - 10."
        thisProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        thisProperty = propGrid.AppendProperty(thisSubCategory, 5, "Maximum Grid Size", Me, "GridSize", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        thisProperty.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh

        thisProperty = propGrid.AppendProperty(thisSubCategory, 2, "Show Axes Numbering", Me, "ShowAxes", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        thisProperty.Property.Value.Look = New PropertyCheckboxLook
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh
        thisProperty.Property.Comment = "Determines whether the axes numbering is shown on the grid."

        thisProperty = propGrid.AppendProperty(thisSubCategory, 2, "Show Axes Labels", Me, "ShowAxesLabels", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        thisProperty.Property.Value.Look = New PropertyCheckboxLook
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh
        thisProperty.Property.Comment = "Determines whether labels for the x/y axes are shown on the grid."

        ' The button-edit id ButtonEditElement1 matches EditElement1 below, which opens the font
        ' dialog; the text itself is still edited through EditGridFont.
        thisProperty = propGrid.AppendProperty(thisSubCategory, PropertyIdEnumeration.ButtonEditElement1, "Grid Labels Font", Me, "EditGridFont", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh
        thisProperty.Property.Comment = "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        thisProperty = propGrid.AppendProperty(thisSubCategory, 1, "Grid Numbering Color", Me, "GridFontColor", "")
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh
        thisProperty.Property.Comment = "The color used to display the grid font for axes numbering and labels. Press the ellipsis button to display the color selection dialog."

        thisProperty = propGrid.AppendProperty(thisSubCategory, 1, "Grid Line Color", Me, "GridLineColor", "")
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh
        thisProperty.Property.Comment = "The color used to display the grid lines. Press the ellipsis button to display the color selection dialog."

        thisProperty = propGrid.AppendProperty(thisSubCategory, 1, "Axes Line Color", Me, "AxesLineColor", "")
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh
        thisProperty.Property.Comment = "The color used to display the axes lines. Press the ellipsis button to display the color selection dialog."

        thisSubCategory = propGrid.AppendSubCategory(theInitialProperties, 1, "Point Identity Table")

        thisProperty = propGrid.AppendProperty(thisSubCategory, 4, "Number of Columns", Me, "TableColumns", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        thisProperty.Property.Comment = "Sets the number of columns in the point identity table. Valid values: 1 - 6."
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh

        thisProperty = propGrid.AppendProperty(thisSubCategory, 5, "Row Spacing", Me, "TableRowSpacing", "")
        thisProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        thisProperty.Property.Tag = PropertyTagEnumeration.Refresh
        thisProperty.Property.Comment = "Sets the spacing between table rows in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 50."

        'keep this line here (and only call it once) or you won't see any of 
        'your properties in the grid
        GetFinalProperties(propGrid)

    End Sub


#End Region

#Region "Constructor"

    ''' <summary>
    ''' Sets defaults for a new set; GridFont is assigned through its setter so that EditGridFont
    ''' gets the matching text.
    ''' </summary>
    Public Sub New()

        ElementName = "Coordinates.PlotLines"
        Name = "Plot Lines"
        Instructions.Text = "Plot and draw the lines."
        Title.Text = Name
        HasAnswerBank = False
        Appearance.HasBackgroundGrid = False
        HasExercisesPerRowLimited2 = True
        NumberOfExercises = 4

        GridFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)

    End Sub

#End Region

#Region "Create"

    ''' <summary>
    ''' The order matters: data must exist before exercises are built from it, and exercises must
    ''' exist before their structure is created; the base step runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()

    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        ' A loaded document that has no points in its first value set gets fresh data; otherwise
        ' the saved lines are kept, and exercises and their layout are rebuilt from them.
        If m_valueSets.Item(0).Coordinates.Count = 0 Then GenerateNewData()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

#End Region

#Region "Edit"

    Public Overrides Sub Refresh()

        MyBase.Refresh()
        ' Base refresh runs first, then every exercise is reformatted and measured again with the
        ' current options.
        RefreshStructure()

    End Sub

    Public Overrides Sub ExerciseSetUpdate()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Replaces all value sets with NumberOfExercises new lines, retrying to reach the requested
    ''' point count and to avoid repeating a slope and intercept pair already in the set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        ' IsDuplicate checks against m_valueSets, so the old sets must be cleared, or every new
        ' line would be tested against the data being replaced.
        m_valueSets.Clear()
        DuplicateCount = 0

        Dim valueSet As PlotLinesValueSet
        Dim coordinate As PlotLinesCoordinate = Nothing
        Dim coordinates As TCollection(Of PlotLinesCoordinate) = Nothing
        Dim minXValue, minYValue As Integer
        Dim i, j As Integer

        For count As Integer = 0 To NumberOfExercises - 1

            ' A single value set is reused across all retries for this exercise; only the version
            ' left at the end of the loops is added.
            valueSet = New PlotLinesValueSet

            'We will calculate the minimum x and y values as the negative of the max
            '(i.e. fixed as symmetrical about zero).
            minXValue = -QuadrantPoints
            minYValue = -QuadrantPoints

            ' Up to 21 attempts to find a line that is not a duplicate; each attempt runs its own
            ' up to 21 tries for the point count.
            For i = 0 To 20 'maximum number of duplicates

                For j = 0 To 20 'maximum number of tries to get requested number of coordinates

                    valueSet.Slope = GetSlope()
                    ' Random.Next excludes its upper bound, so QuadrantPoints + 1 makes the
                    ' intercept range inclusive: with 7 it is -7 to 7.
                    valueSet.Intercept = FormWorkspace.MyRandom.Next(minYValue, QuadrantPoints + 1)
                    coordinates = GetPlottedCoordinates(minXValue, QuadrantPoints, minYValue, QuadrantPoints, NumberOfPoints, valueSet.Slope, valueSet.Intercept)

                    ' If none of the 21 tries yields NumberOfPoints whole points, the last try's
                    ' shorter collection is kept.
                    If coordinates.Count = NumberOfPoints Then Exit For

                Next j

                valueSet.Coordinates = coordinates
                If IsDuplicate(valueSet) = False Then Exit For
                ' After the final attempt a duplicate is counted but still kept, so the set always
                ' ends with NumberOfExercises entries.
                If i = 20 Then DuplicateCount += 1

            Next i

            valueSet.XAxisMaxValue = QuadrantPoints
            valueSet.YAxisMaxValue = QuadrantPoints
            m_valueSets.Add(valueSet)

        Next

        ' ShowDuplicates is only ever set to True here, never reset, when at least one repeated
        ' line had to be kept.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Picks one of 13 slopes from -3 to 3 in steps of 0.5 (-3, -2.5, ..., 0, ..., 3), each equally
    ''' likely; a slope of 0 gives a horizontal line.
    ''' </summary>
    Private Function GetSlope() As Single

        Dim list As New ArrayList
        Dim slope As Single = -3
        For i As Integer = 0 To 12
            list.Add(slope)
            slope += 0.5
        Next

        GetSlope = CSng(list(FormWorkspace.MyRandom.Next(list.Count)))

    End Function

    ''' <summary>
    ''' Collects the points of y = slope * x + intercept in half-unit steps of x that stay inside
    ''' the bounds, then returns up to numberOfCoordinates of the whole-number ones, chosen in the
    ''' order of a random index list.
    ''' </summary>
    Private Function GetPlottedCoordinates(ByVal xMin As Integer, ByVal xMax As Integer, _
                                           ByVal yMin As Integer, ByVal yMax As Integer, _
                                           ByVal numberOfCoordinates As Integer, ByVal slope As Single, _
                                           ByVal intercept As Integer) As TCollection(Of PlotLinesCoordinate)

        Dim coordinates As New TCollection(Of PlotLinesCoordinate)
        Dim coordinate As PlotLinesCoordinate = Nothing
        Dim top, pointX As Single
        Dim left As Single = 0
        Dim i As Integer = 0
        Dim j As Integer

        Do
            'get each coordinate of the line starting with (0, intercept) in positive steps of 0.5
            pointX = left
            top = (slope * left) + intercept

            ' A straight line leaves the box for good once it leaves it, so the walk stops at the
            ' first x or y outside the range; x = 0 always starts inside, because the intercept is
            ' drawn from [yMin, yMax].
            If (pointX <= xMax AndAlso pointX >= xMin AndAlso top <= yMax) = False OrElse top < yMin Then Exit Do

            coordinate = New PlotLinesCoordinate
            coordinate.CoordinateX = pointX
            coordinate.CoordinateY = top
            coordinates.Add(coordinate)

            left += 0.5
            i += 1

        Loop While i <= 20

        ' The negative walk starts at -1, because x = 0 was already collected by the first walk;
        ' -0.5 is skipped, which does not matter because half-unit x values are filtered out below
        ' anyway.
        left = -1
        i = 0
        Do
            'get each coordinate of the line starting with x = -1 in negative steps of 0.5
            pointX = left
            top = (slope * left) + intercept

            If (pointX <= xMax AndAlso pointX >= xMin AndAlso top <= yMax) = False OrElse top < yMin Then Exit Do

            coordinate = New PlotLinesCoordinate
            coordinate.CoordinateX = pointX
            coordinate.CoordinateY = top
            coordinates.Add(coordinate)

            left -= 0.5
            i += 1

        Loop While i <= 20

        'Now create our final collection in random order 
        'rather than ascending/descending
        Dim result As New TCollection(Of PlotLinesCoordinate)
        ' Example with slope 0.5, intercept 1 and QuadrantPoints 7: the whole-number points found
        ' are (0,1), (2,2), (4,3), (6,4), (-2,0), (-4,-1) and (-6,-2), and with NumberOfPoints 4
        ' the first four in the index order are kept.
        Dim list As ArrayList = MyMath.Utilities.GetRandomIndexArray(coordinates.Count, coordinates.Count)

        For i = 0 To coordinates.Count - 1
            j = CInt(list(i))
            'don't allow .5 points
            If MyMath.Utilities.IsFractional(coordinates.Item(j).CoordinateX) = False AndAlso _
                MyMath.Utilities.IsFractional(coordinates.Item(j).CoordinateY) = False Then
                result.Add(coordinates.Item(j))
                ' Ends once the target count is reached; a steep or offset line can yield fewer
                ' whole points than requested, and then all of them are returned.
                If result.Count = numberOfCoordinates Then Exit For
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' Two value sets count as equal when their slope and intercept match; the set being tested has
    ''' not been added yet, so it is never compared with itself.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As PlotLinesValueSet) As Boolean

        For Each v As PlotLinesValueSet In m_valueSets
            If v.Slope = valueSet.Slope AndAlso v.Intercept = valueSet.Intercept Then
                Return True 'same line, whatever order its points were picked in
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds Items so that there is one exercise per value set, each with its solution
    ''' calculated and its index set to its position.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()

        Dim exercise As PlotLinesExercise

        For index As Integer = 0 To m_valueSets.Count - 1
            m_valueSets(index).CalculateSolution()

            exercise = New PlotLinesExercise(m_valueSets(index))
            exercise.ExerciseIndex = index
            Me.Items.Add(exercise)
        Next

    End Sub

    ''' <summary>
    ''' Asks each exercise to build its parts; it needs CreateExercises to have filled Items first.
    ''' </summary>
    Public Sub CreateStructure()

        'Controls
        For Each exercise As PlotLinesExercise In Me.Items
            exercise.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Every exercise is formatted in a first pass and measured in a second, so the dimensions are
    ''' computed only after all current options have been applied.
    ''' </summary>
    Public Sub RefreshStructure()

        For Each exercise As PlotLinesExercise In Me.Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _
                                            GridSize, ShowAxes, Task, TableRowSpacing, TableColumns, _
                                            GridFont, GridLineColor, AxesLineColor, GridFontColor, ShowAxesLabels)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        'DIMENSIONS
        For Each exercise As PlotLinesExercise In Me.Items
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

    ''' <summary>
    ''' Reorders the value sets and the exercises with one scrambled index list, so entry i of
    ''' m_valueSets still belongs to item i of Items.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim shuffledSolutions As New TCollection(Of PlotLinesValueSet)
        Dim shuffledItemCollection As New ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(m_valueSets.Count)

        For i As Integer = 0 To m_valueSets.Count - 1
            shuffledSolutions.Add(m_valueSets.Item(scrambledIntegers.Item(i)))
            shuffledItemCollection.Add(Me.Items.Item(scrambledIntegers.Item(i)))
        Next

        m_valueSets.Clear()
        Me.Items.Clear()

        For Each item As PlotLinesValueSet In shuffledSolutions
            m_valueSets.Add(item)
        Next

        For Each item As Exercise In shuffledItemCollection
            Me.Items.Add(item)
        Next

    End Sub

#End Region

#Region "Formatting"

    ''' <summary>
    ''' Besides the base handling, a grid font change replaces GridFont with a copy of the new font,
    ''' which also updates EditGridFont.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)

        MyBase.ApplyFontChange(applyChangeTo, newFont)

        Select Case applyChangeTo

            Case FontChangeEnumeration.ExerciseSets_Grids
                GridFont = FontUtilities.GetFontClone(newFont)

        End Select

    End Sub

    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)

        MyBase.ApplyColorChange(applyChangeTo, newColor)

        'Apply to exercise set instance
        Select Case applyChangeTo
            Case ColorChangeEnumeration.ExerciseSets_GridLabels
                GridFontColor = newColor
            ' A grid line color change applies to both the grid lines and the axes lines.
            Case ColorChangeEnumeration.ExerciseSets_GridLines
                GridLineColor = newColor
                AxesLineColor = newColor
        End Select

    End Sub

#End Region

#Region "XML Support"

    ''' <summary>
    ''' Writes the element, then the general properties, then the base data, then a ValueSets
    ''' wrapper with one child per value set; ReadElement reads them back in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'write start element
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'write base properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        'write instance properties
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each a As PlotLinesValueSet In m_valueSets
            writer = a.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'write end element
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'write base properties 
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing = False Then

            'read base properties
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            'read instance properties
            Dim nodesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            nodesIterator.MoveNext()

            nodesIterator = nodesIterator.Current.SelectChildren(XPathNodeType.Element)

            If nodesIterator.Count > 0 Then

                While nodesIterator.MoveNext
                    Dim valueSet As New PlotLinesValueSet
                    Dim childNodesIterator As XPathNodeIterator = nodesIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(childNodesIterator)
                    ' Read value sets are added to the ones already held, without clearing them
                    ' first.
                    m_valueSets.Add(valueSet)
                End While

            End If

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing = False Then

            'read base properties
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)

        End If

    End Sub

#End Region

#Region "Editor"

    ''' <summary>
    ''' Opens the editor of an exercise item; when the edit is confirmed, the answer bank entry at
    ''' that exercise's index is updated with its new solution text, and True tells the caller that
    ''' something changed.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing = False Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim tempExercise As PlotLinesExercise = TryCast(item, PlotLinesExercise)
                If tempExercise Is Nothing = False Then
                    If tempExercise.Edit = True Then
                        AnswerBank.ChangeAnswerBank(tempExercise.ExerciseIndex, tempExercise.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Handles the button on the Grid Labels Font row; the chosen font goes through the GridFont
    ''' setter, so EditGridFont text stays in step.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean

        Dim dialog As New FormFontDialog
        dialog.MyFont = GridFont

        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            GridFont = dialog.MyFont
            Return True
        End If

        Return False

    End Function

#End Region

#Region "Clone"

    ''' <summary>
    ''' Copies the object, applies the base clone steps to the copy, and then assigns it its own
    ''' cloned value set collection instead of the reference copied by MemberwiseClone.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim cloned As PlotLines = DirectCast(Me.MemberwiseClone, PlotLines)
        cloned = DirectCast(Me.Clone(cloned), PlotLines)
        cloned.m_valueSets = DirectCast(m_valueSets.Clone(), TCollection(Of PlotLinesValueSet))
        Return cloned

    End Function

#End Region

End Class

End Namespace
