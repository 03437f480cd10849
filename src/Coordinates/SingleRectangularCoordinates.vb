' Builds single-quadrant coordinate grid exercises, each showing a number of points with
' non-negative integer coordinates that are to be identified or plotted. GenerateNewData fills
' m_valueSets with one value set of random points per exercise. CreateExercises wraps each value
' set in an exercise, and CreateStructure and RefreshStructure build and format those exercises.
' ExerciseSetGenerate runs these steps in order, while SetupAfterOpen rebuilds from value sets
' that ReadElement loaded. m_valueSets and Items are kept in the same order, and Shuffle and the
' exercise indexes rely on that pairing.
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Coordinates
Public Class SingleRectangularCoordinates : Inherits ExerciseSet

#Region " Member Variables "

    ''' <summary>
    ''' One value set per exercise. After CreateExercises, position i here matches Items(i), and
    ''' Shuffle reorders both collections the same way.
    ''' </summary>
    Private m_valueSets As New TCollection(Of SingleRectangularCoordinatesValueSet)

#End Region

#Region " Properties Common to All Exercise Sets "

    ''' <summary>
    ''' Chosen with radio buttons in GetProperties, where the two display strings of the attribute
    ''' give the labels and their count sets the row height.
    ''' </summary>
    Private _task As SingleRectangularCoordinatesTaskEnumeration = SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAsAttribute(New String() {"Identify Points", "Plot Points"})>
    Public Property Task() As SingleRectangularCoordinatesTaskEnumeration
        Get
            Return _task
        End Get
        Set(value As SingleRectangularCoordinatesTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound of the grid in hundredths of an inch. The setter does not clamp; the 200 to 800
    ''' range is checked by the property grid validator. The value reaches each exercise through
    ''' RefreshStructure.
    ''' </summary>
    Private _gridSize As Integer = 300
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)>
    Public Property GridSize() As Integer
        Get
            Return _gridSize
        End Get
        Set(value As Integer)
            _gridSize = value
        End Set
    End Property

    ''' <summary>
    ''' Text form of GridFont shown in the grid's edit-button field, written as name, size and style
    ''' separated by commas.
    ''' </summary>
    Private _editGridFont As String = String.Empty
    Public Property EditGridFont() As String
        Get
            Return _editGridFont
        End Get
        Set(value As String)
            ' Only a changed text is parsed. Text that does not parse as a font is replaced by the
            ' description of the current GridFont, or by an empty string when there is none, so
            ' the field does not keep unparsable text.
            If _editGridFont <> value Then

                'set the new font text

                Dim f As Font = FontUtilities.GetFontFromPropertyString(value)

                If f IsNot Nothing Then
                    'keep the text
                    _editGridFont = value
                    ' A parsed text also replaces _gridFont, so typing in the field changes the
                    ' font used to draw the grid.
                    _gridFont = f
                Else
                    'reset the text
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
    <System.ComponentModel.Browsable(True)>
    Public Property GridFont() As Font
        Get
            Return _gridFont
        End Get
        Set(value As Font)
            _gridFont = value
            If _gridFont IsNot Nothing Then
                ' Assigning through EditGridFont rather than the field keeps the text in step.
                ' When the generated text differs from the old one, it is parsed again and
                ' _gridFont becomes the parsed font instead of value.
                EditGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
            Else
                EditGridFont = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Number of columns of the point identity table, 1 to 6 in the grid, passed to each exercise
    ''' in RefreshStructure.
    ''' </summary>
    Private _tableColumns As Integer = 2
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 6)>
    Public Property TableColumns() As Integer
        Get
            Return _tableColumns
        End Get
        Set(value As Integer)
            _tableColumns = value
        End Set
    End Property

    Private _tableRowSpacing As Integer = 25
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 50)>
    Public Property TableRowSpacing() As Integer
        Get
            Return _tableRowSpacing
        End Get
        Set(value As Integer)
            _tableRowSpacing = value
        End Set
    End Property

#End Region

#Region " Properties Specific to Exercise Set "

    'Keep the backing value, the editor (UI), and the display. Be sure to bind the display to the appropriate property in the XML section. 

    Private _numberOfPoints As Integer = 6
    ''' <summary>
    ''' Points per exercise, 1 to 26 in the grid. Generation tries for distinct points, but only
    ''' (XAxisMaxValue + 1) × (YAxisMaxValue + 1) exist. With both maxima at 4 that is 25, so a 26th
    ''' point cannot be distinct and is added as a repeat after its retries.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 26)>
    Public Property NumberOfPoints() As Integer
        Get
            Return _numberOfPoints
        End Get
        Set(value As Integer)
            _numberOfPoints = value
        End Set
    End Property

    ''' <summary>
    ''' Largest x coordinate. Generated x values run from 0 to this value inclusive.
    ''' </summary>
    Private _xAxisMaxValue As Integer = 9             '**
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 4, 10)>
    Public Property XAxisMaxValue() As Integer
        Get
            Return _xAxisMaxValue
        End Get
        Set(value As Integer)
            _xAxisMaxValue = value
        End Set
    End Property

    Private _yAxisMaxValue As Integer = 9             '**
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 4, 10)>
    Public Property YAxisMaxValue() As Integer
        Get
            Return _yAxisMaxValue
        End Get
        Set(value As Integer)
            _yAxisMaxValue = value
        End Set
    End Property

    ''' <summary>
    ''' Labelled "Show Axes Numbering" in the grid. It only reaches the exercises through
    ''' RefreshStructure, so changing it needs no new data.
    ''' </summary>
    Private _showAxes As Boolean = True
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property ShowAxes() As Boolean
        Get
            Return _showAxes
        End Get
        Set(value As Boolean)
            _showAxes = value
        End Set
    End Property

    Private _showAxesLabels As Boolean = True
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property ShowAxesLabels() As Boolean
        Get
            Return _showAxesLabels
        End Get
        Set(value As Boolean)
            _showAxesLabels = value
        End Set
    End Property

    ''' <summary>
    ''' Besides the grid editor, ApplyColorChange can overwrite this and the two line colors below.
    ''' </summary>
    Private _gridFontColor As Color = Color.DimGray
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditorAttribute()>
    Public Property GridFontColor() As Color
        Get
            Return _gridFontColor
        End Get
        Set(value As Color)
            _gridFontColor = value
        End Set
    End Property

    Private _gridLineColor As Color = Color.Silver
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditorAttribute()>
    Public Property GridLineColor() As Color
        Get
            Return _gridLineColor
        End Get
        Set(value As Color)
            _gridLineColor = value
        End Set
    End Property

    Private _axesLineColor As Color = Color.DimGray
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditorAttribute()>
    Public Property AxesLineColor() As Color
        Get
            Return _axesLineColor
        End Get
        Set(value As Color)
            _axesLineColor = value
        End Set
    End Property

#End Region

#Region " Property Grid "

    ''' <summary>
    ''' Builds the property grid for this set between GetInitialProperties, which returns the
    ''' category the entries hang under, and GetFinalProperties. Each entry binds a label to a
    ''' property of Me by its name string, so renaming a property requires changing the string here.
    ''' Number of points and both axis maxima carry the ExerciseSetGenerate tag, matching that
    ''' GenerateNewData reads them. Task carries ExerciseSetUpdate, and the layout, font and color
    ''' entries carry Refresh; all of these are read by RefreshStructure.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Initialize the object variables
        Dim categoryItem As PropertyEnumerator = Nothing
        Dim subCategoryItem As PropertyEnumerator = Nothing
        Dim childPropItem As PropertyEnumerator = Nothing

        categoryItem = GetInitialProperties(propGrid)

        'exercise set-specific categories

        'general

        childPropItem = propGrid.AppendProperty(categoryItem, 3, "Task", Me, "Task", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        childPropItem.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sizes the row to the number of displayed choices, which is two for Task.
        childPropItem.Property.HeightMultiplier = childPropItem.Property.Value.GetDisplayedValues.Length
        childPropItem.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        childPropItem.Property.Comment = "Sets the exercise task."

        childPropItem = propGrid.AppendProperty(categoryItem, 4, "Number of Points", Me, "NumberOfPoints", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childPropItem.Property.Comment = "Sets the number of coordinate points displayed. Valid values: 1 - 26."
        childPropItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'grid

        subCategoryItem = propGrid.AppendSubCategory(categoryItem, 1, "Grid")

        childPropItem = propGrid.AppendProperty(subCategoryItem, 4, "X Axis Maximum Value", Me, "XAxisMaxValue", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childPropItem.Property.Comment = "Sets the maximum value of the x axis. Valid values: 4 - 10."
        childPropItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        childPropItem = propGrid.AppendProperty(subCategoryItem, 4, "Y Axis Maximum Value", Me, "YAxisMaxValue", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childPropItem.Property.Comment = "Sets the maximum value of the y axis. Valid values: 4 - 10."
        childPropItem.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        childPropItem = propGrid.AppendProperty(subCategoryItem, 5, "Maximum Grid Size", Me, "GridSize", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childPropItem.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh

        childPropItem = propGrid.AppendProperty(subCategoryItem, 2, "Show Axes Numbering", Me, "ShowAxes", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        childPropItem.Property.Value.Look = New PropertyCheckboxLook()
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh
        childPropItem.Property.Comment = "Determines whether the axes numbering is shown on the grid."

        childPropItem = propGrid.AppendProperty(subCategoryItem, 2, "Show Axes Labels", Me, "ShowAxesLabels", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        childPropItem.Property.Value.Look = New PropertyCheckboxLook()
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh
        childPropItem.Property.Comment = "Determines whether labels for the x/y axes are shown on the grid."

        ' Bound to the text form EditGridFont rather than GridFont, so typed text passes through
        ' its parsing and reset rules.
        childPropItem = propGrid.AppendProperty(subCategoryItem, PropertyIdEnumeration.ButtonEditElement1, "Grid Labels Font", Me, "EditGridFont", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh
        childPropItem.Property.Comment = "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        childPropItem = propGrid.AppendProperty(subCategoryItem, 1, "Grid Numbering Color", Me, "GridFontColor", "")
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh
        childPropItem.Property.Comment = "The color used to display the grid font for axes numbering and labels. Press the ellipsis button to display the color selection dialog."

        childPropItem = propGrid.AppendProperty(subCategoryItem, 1, "Grid Line Color", Me, "GridLineColor", "")
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh
        childPropItem.Property.Comment = "The color used to display the grid lines. Press the ellipsis button to display the color selection dialog."

        childPropItem = propGrid.AppendProperty(subCategoryItem, 1, "Axes Line Color", Me, "AxesLineColor", "")
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh
        childPropItem.Property.Comment = "The color used to display the axes lines. Press the ellipsis button to display the color selection dialog."

        'Point Identity Table

        subCategoryItem = propGrid.AppendSubCategory(categoryItem, 1, "Point Identity Table")

        childPropItem = propGrid.AppendProperty(subCategoryItem, 4, "Number of Columns", Me, "TableColumns", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childPropItem.Property.Comment = "Sets the number of columns in the point identity table. Valid values: 1 - 6."
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh

        childPropItem = propGrid.AppendProperty(subCategoryItem, 5, "Row Spacing", Me, "TableRowSpacing", "")
        childPropItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childPropItem.Property.Tag = PropertyTagEnumeration.Refresh
        childPropItem.Property.Comment = "Sets the spacing between table rows in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 50."

        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Sets defaults for a new set: four exercises, no answer bank and no background grid. The
    ''' title is taken from Name, and the grid font comes from the workspace's document font
    ''' settings.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "Coordinates.SingleRectangularCoordinates"
        Name = "Cartesian Coordinates - Single Quadrant"
        Instructions.Text = "Fill in as indicated."      '**
        Title.Text = Name
        HasAnswerBank = False
        Appearance.HasBackgroundGrid = False
        NumberOfExercises = 4            'default
        GridFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)
    End Sub

#End Region

#Region " Overridden Generator Methods "

    ''' <summary>
    ''' Full regeneration: new random value sets, new exercises wrapping them, their structure, and
    ''' then the base class work. Each step reads what the previous one produced, so the order must
    ''' stay.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after loading, when ReadElement has already filled m_valueSets, so no new data is
    ''' generated. Exercises are rebuilt from the loaded sets and formatted with RefreshStructure
    ''' before the base class uses the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first; then format, numbering and dimensions are reapplied to every
    ''' exercise from the current properties.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region " Overridden Exercise Set Methods "

    ''' <summary>
    ''' Replaces m_valueSets with NumberOfExercises new sets. Each point is drawn up to 11 times
    ''' (tries 0 to 10) to avoid repeating a point already in the same set, and on the last try it
    ''' is kept anyway. Each set is drawn up to 101 times to avoid matching an earlier set; on the
    ''' last try it is kept and counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Don't forget to set the exercise number in CreateExercises()

        'Purpose: To create the value sets

        m_valueSets.Clear()
        DuplicateCount = 0

        Dim valueSet As SingleRectangularCoordinatesValueSet
        Dim duplicateLoopIndex As Integer
        Dim coordinate As SingleRectangularCoordinate = Nothing
        Dim coordinates As TCollection(Of SingleRectangularCoordinate) = Nothing

        For i As Integer = 0 To NumberOfExercises - 1

            'Create a new setting for the value set.
            valueSet = New SingleRectangularCoordinatesValueSet()

            duplicateLoopIndex = 0

            'This loop is used to protect against duplicate value sets. After 100 tries the value set is added anyway.

            Do
                ' A fresh collection is made for each attempt. valueSet itself is reused across
                ' attempts, and only its Coordinates and axis maxima are replaced.
                coordinates = New TCollection(Of SingleRectangularCoordinate)
                For j As Integer = 0 To NumberOfPoints - 1

                    'Create a new instance of the coordinate
                    coordinate = New SingleRectangularCoordinate()

                    'This loop is used to protect against duplicate coordinate pairs in value sets. After 10 tries the coordinate is added anyway.
                    Dim duplicateCoordinateLoopIndex = 0
                    ' Random.Next excludes its upper bound, hence the + 1. For example, with
                    ' XAxisMaxValue = 9, x is one of 0 through 9.
                    Do
                        'Generates a random value between 0 and xaxismaxvalue
                        coordinate.CoordinateX = My.Forms.FormWorkspace.MyRandom.Next(0, XAxisMaxValue + 1)
                        'Generates a random value between 0 and yaxismaxvalue
                        coordinate.CoordinateY = My.Forms.FormWorkspace.MyRandom.Next(0, YAxisMaxValue + 1)

                        ' The same coordinate object is rerolled on each try and added exactly
                        ' once: either here or on the index-10 branch, after which the counter
                        ' passes 10 and the loop ends.
                        If IsDuplicateCoordinate(coordinate, coordinates) = False Then
                            'This coordinate is not a duplicate. Add it to the collection.
                            coordinates.Add(coordinate)
                            Exit Do
                        End If

                        If duplicateCoordinateLoopIndex = 10 Then
                            'We've reached our maximum allowed number of duplicates. Add the coordinate anyway.
                            coordinates.Add(coordinate)
                        End If

                        'Increment the duplicate loop counter and try again for a new number
                        duplicateCoordinateLoopIndex = duplicateCoordinateLoopIndex + 1
                    Loop While duplicateCoordinateLoopIndex <= 10

                Next

                'Assign the ValueSet the collection

                valueSet.Coordinates = coordinates
                ' Each set records the axis maxima it was drawn with, alongside its points.
                valueSet.XAxisMaxValue = XAxisMaxValue
                valueSet.YAxisMaxValue = YAxisMaxValue
                If IsDuplicate(valueSet) = False Then
                    'This valueset is not a duplicate. Add it to the collection.
                    m_valueSets.Add(valueSet)
                    Exit Do
                End If

                ' On the 101st attempt (index 100) the set is accepted even though it matched, and
                ' the loop condition then ends the retries.
                If duplicateLoopIndex = 100 Then
                    'We've reached our maximum allowed number of duplicates. Add the value set anyway.
                    m_valueSets.Add(valueSet)
                    DuplicateCount = DuplicateCount + 1
                End If

                'Increment the duplicate loop counter and try again for a new number
                duplicateLoopIndex = duplicateLoopIndex + 1
            Loop While duplicateLoopIndex <= 100
        Next

        ' This method only ever sets ShowDuplicates to True; it does not set it to False when
        ' DuplicateCount is 0.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Linear scan that returns True when any point already in the collection has the same x and y.
    ''' An empty collection gives False, so the first point of each set is accepted on its first
    ''' try.
    ''' </summary>
    Private Function IsDuplicateCoordinate(ByVal coordinate As SingleRectangularCoordinate, coordinates As TCollection(Of SingleRectangularCoordinate)) As Boolean
        For j As Integer = 0 To coordinates.Count - 1
            If coordinates(j).CoordinateX = coordinate.CoordinateX AndAlso coordinates(j).CoordinateY = coordinate.CoordinateY Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Compares the candidate with each stored set position by position. It returns True as soon as
    ''' any one index j holds the same x and y in both sets, so matching points at different
    ''' positions do not count. The inner loop runs over the stored set's count and indexes the
    ''' candidate with the same j. Both sets must therefore hold as many points, which holds within
    ''' one GenerateNewData run because NumberOfPoints is fixed there.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As SingleRectangularCoordinatesValueSet) As Boolean
        For i As Integer = 0 To m_valueSets.Count - 1
            For j As Integer = 0 To m_valueSets(i).Coordinates.Count - 1
                If m_valueSets(i).Coordinates(j).CoordinateX = valueSet.Coordinates(j).CoordinateX AndAlso m_valueSets(i).Coordinates(j).CoordinateY = valueSet.Coordinates(j).CoordinateY Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function


    ''' <summary>
    ''' Rebuilds Items from m_valueSets. Each set first computes its solution, then is wrapped in an
    ''' exercise whose ExerciseIndex is its position. EditItem later uses that index to address the
    ''' answer bank.
    ''' </summary>
    Public Sub CreateExercises()

        Items.Clear()

        Dim exercise As SingleRectangularCoordinatesExercise

        'Purpose: To set the exercise number

        For i As Integer = 0 To m_valueSets.Count - 1

            'Pass the valueset into the solution
            m_valueSets(i).CalculateSolution()

            exercise = New SingleRectangularCoordinatesExercise(m_valueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)

        Next

    End Sub

    ''' <summary>
    ''' The For Each casts every item to SingleRectangularCoordinatesExercise, so Items must hold
    ''' only exercises made by CreateExercises.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exercise As SingleRectangularCoordinatesExercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Works in two passes. Every exercise first receives its format, settings and number; only
    ''' then are dimensions calculated and answer-line options applied.
    ''' </summary>
    Public Sub RefreshStructure()

        For Each exercise As SingleRectangularCoordinatesExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, GridSize, ShowAxes, Task, TableRowSpacing, TableColumns, GridFont,
                                            GridLineColor, AxesLineColor, GridFontColor, ShowAxesLabels)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise As SingleRectangularCoordinatesExercise In Items
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

#End Region

#Region " Overridden Document Properties and Methods "

    ''' <summary>
    ''' Reorders value sets and exercises with one shared permutation, so position i still pairs a
    ''' set with its exercise. For example, with scrambled indexes {2, 0, 1} the new order is old
    ''' entries 2, 0, 1 in both collections. The loop is bounded by m_valueSets.Count, so Items
    ''' needs at least as many entries.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValueSets As New TCollection(Of SingleRectangularCoordinatesValueSet)
        Dim tempItems As New ItemCollection
        Dim scrambledIndexes As TCollection(Of Integer) = Utilities.GetScrambledIntegers(m_valueSets.Count)
        Dim i As Integer
        For i = 0 To m_valueSets.Count - 1
            tempValueSets.Add(m_valueSets(scrambledIndexes(i)))
            tempItems.Add(Items(scrambledIndexes(i)))
        Next
        ' Both collections are emptied and refilled from the temporary copies, because rewriting
        ' them in place while still reading by old index would mix old and new positions.
        m_valueSets.Clear()
        Items.Clear()
        For Each valueSet As SingleRectangularCoordinatesValueSet In tempValueSets
            m_valueSets.Add(valueSet)
        Next
        For Each exercise As Exercise In tempItems
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Only the grid font target is handled here; other targets are left to the base class. Setting
    ''' GridFont also updates EditGridFont.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, newFont As Font)
        MyBase.ApplyFontChange(applyChangeTo, newFont)
        If applyChangeTo = FontChangeEnumeration.ExerciseSets_Grids Then
            GridFont = FontUtilities.GetFontClone(newFont)
        End If
    End Sub

    ''' <summary>
    ''' A grid-labels change sets the numbering color, and a grid-lines change recolors both the
    ''' grid lines and the axes lines.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, newColor As Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GridLabels Then
            GridFontColor = newColor
        End If
        If applyChangeTo = ColorChangeEnumeration.ExerciseSets_GridLines Then
            GridLineColor = newColor
            AxesLineColor = newColor
        End If
    End Sub

#End Region

#Region " XML Methods "

    ''' <summary>
    ''' Writes this set's element in the order ReadElement expects: the General properties, then the
    ''' base class content, then a ValueSets block holding each value set's own XML in collection
    ''' order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter

        'Purpose: To fire the WriteXML event

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'write the opening tag
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'write the parameters for this element
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write xml for properties and children
        writer = MyBase.WriteElement(writer)

        'write the value sets block
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueset As SingleRectangularCoordinatesValueSet In m_valueSets
            writer = valueset.WriteXml(writer)
        Next
        'write the closing tag for valuesets
        writer.WriteEndElement()

        'Write the closing tag for this element
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'Putting the properties before MyBase.WriteOptions is intended to read them in to the appearance and settings before the appearance structure format is applied when a document is opened.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Mirror of WriteElement. It reads the General properties and base content, then takes the
    ''' first ValueSets element among the descendants. Each element child of that block is one value
    ''' set, whose own element children are handed to ReadXml. Sets are appended to m_valueSets,
    ''' which is not cleared here; SetupAfterOpen later turns them into exercises.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        'Purpose: To fire the ReadXML event
        If iterator Is Nothing Then Exit Sub

        'Use this method to read properties
        XmlUtilities.ReadProperties(iterator, Me, "General", False)

        'Read the properties from the parent class
        MyBase.ReadElement(iterator)

        'Read value sets xml from iterator into the collection

        'Get the correct node
        Dim nodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        'Move the enumerator to its children
        nodeIterator.MoveNext()

        ' Replaces the iterator with one over the ValueSets element's child elements. A block with
        ' no children leaves m_valueSets unchanged.
        nodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)

        'Only read if the valuesets exist
        If nodeIterator.Count > 0 Then

            Dim currentIterator As XPathNodeIterator
            Dim valueSet As SingleRectangularCoordinatesValueSet

            While nodeIterator.MoveNext

                valueSet = New SingleRectangularCoordinatesValueSet
                currentIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)

                'read the current valueset
                valueSet.ReadXml(currentIterator)
                'add the valueset to the collection
                m_valueSets.Add(valueSet)

            End While

        End If

    End Sub

    ''' <summary>
    ''' Reads the same General properties as ReadElement before the base options, matching the order
    ''' in which WriteOptions writes them.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region " Exercise/Item Methods "

    ''' <summary>
    ''' Returns True only when the item is one of these exercises and its Edit returns True. In that
    ''' case the answer bank entry at the exercise's index is replaced with its string solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As SingleRectangularCoordinatesExercise = TryCast(item, SingleRectangularCoordinatesExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Element Methods "

    ''' <summary>
    ''' Shows the font dialog seeded with GridFont. On OK the chosen font goes through the GridFont
    ''' setter, which also updates EditGridFont. The Using block disposes the form on either path.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using form As New FormFontDialog
            form.MyFont = GridFont
            If form.ShowDialog = DialogResult.OK Then
                GridFont = form.MyFont
                Return True
            Else
                Return False
            End If
        End Using
    End Function

#End Region

#Region " Clone Method "

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so m_valueSets is replaced with a clone of the
    ''' collection before the copy goes to the Clone overload that takes an object. Without that
    ''' step both sets would share one collection, and GenerateNewData on one would clear the
    ''' other's data.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim es As SingleRectangularCoordinates
        es = CType(MemberwiseClone(), SingleRectangularCoordinates)
        es.m_valueSets = DirectCast(m_valueSets.Clone, TCollection(Of SingleRectangularCoordinatesValueSet))
        es = CType(Clone(es), SingleRectangularCoordinates)
        Return es
    End Function

#End Region

End Class
End Namespace
