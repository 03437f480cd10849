' Builds and manages a set of perimeter-and-area exercises for polygons drawn at random sizes. On
' generation, GenerateNewData fills ValueSets with one randomly sized shape per exercise, SetTask
' and SetMeasurementUnits stamp each value set with the current task and a unit, CreateExercises
' wraps each value set in a PerimeterAreaExercise in Items, and CreateStructure builds each
' exercise before the base class finishes. ValueSets and Items are parallel by index: exercise i
' is built from value set i, and Shuffle reorders both with one permutation. Settings and value
' sets are written to and read back from XML, and after a file is opened the exercises are rebuilt
' from the loaded value sets.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint
Imports VisualHint.SmartPropertyGrid

Namespace Geometry
''' <summary>
''' Overrides the ExerciseSet hooks for generating, updating, refreshing, shuffling, persisting,
''' editing and cloning, and each hook works on the shared ValueSets and Items collections.
''' </summary>
Public Class PerimeterArea
    Inherits ExerciseSet
#Region " Declarations "
    ''' <summary>
    ''' Holds the generated dimensions for every exercise. It is the source Items is rebuilt from,
    ''' it is the only per-exercise data written to XML, and Clone replaces it with a cloned
    ''' collection so copies do not share it.
    ''' </summary>
    Private _valueSets As New TCollection(Of PerimeterAreaValueSet)
    Private _task As PerimeterAreaTaskEnumeration = PerimeterAreaTaskEnumeration.PerimeterArea
    ''' <summary>
    ''' Holds a combination of flags, not a single choice. GetSelectedPolygons tests each flag with
    ''' a bitwise And, so several shape families can be on at once.
    ''' </summary>
    Private _polygons As PerimeterAreaPolygonEnumerations = PerimeterAreaPolygonEnumerations.Rectangles
    Private _showHeight As Boolean
    Private _unitSize As PerimeterAreaUnitSizeEnumeration = PerimeterAreaUnitSizeEnumeration.Small
    Private _fractionalValues As PerimeterAreaFractionalEnumeration = PerimeterAreaFractionalEnumeration.None

    Private _perimeter As Boolean
    Private _area As Boolean

    ''' <summary>
    ''' These default bounds give shapes from 150 to 250 hundredths of an inch, as the grid
    ''' descriptions state, in both directions.
    ''' </summary>
    Private _maxWidth As Integer = 250
    Private _minWidth As Integer = 150
    Private _maxHeight As Integer = 250
    Private _minHeight As Integer = 150

    ''' <summary>
    ''' May hold several units separated by the "|" character. SetMeasurementUnits splits on it and
    ''' gives each value set one of the parts at random.
    ''' </summary>
    Private _measurementUnits As String = "cm"
    Private _lineColor As Color = Color.Black
#End Region

#Region " Generic Object Properties "
    ''' <summary>
    ''' Only the reference is read-only. GenerateNewData, Shuffle and ReadElement all clear or add
    ''' to this same collection in place.
    ''' </summary>
    Public ReadOnly Property ValueSets As TCollection(Of PerimeterAreaValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("Perimeter", "Area", "Perimeter and Area")>
    Public Property Task As PerimeterAreaTaskEnumeration
        Get
            Return _task
        End Get
        Set(value As PerimeterAreaTaskEnumeration)
            _task = value
        End Set
    End Property

    <Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("Rectangles", "Right Triangles", "Equilateral Triangles", "Isosceles Triangles", "Scalene Triangles", "L Shapes", "U Shapes", "T Shapes", "Parallelograms", "Trapezoids")>
    Public Property Polygons As PerimeterAreaPolygonEnumerations
        Get
            Return _polygons
        End Get
        Set(value As PerimeterAreaPolygonEnumerations)
            _polygons = value
        End Set
    End Property

    ''' <summary>
    ''' Only passed to each exercise through RefreshStructure, which is why its grid entry asks only
    ''' for a refresh.
    ''' </summary>
    <Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property ShowHeight As Boolean
        Get
            Return _showHeight
        End Get
        Set(value As Boolean)
            _showHeight = value
        End Set
    End Property

    <Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("Small", "Medium", "Large")>
    Public Property UnitSize As PerimeterAreaUnitSizeEnumeration
        Get
            Return _unitSize
        End Get
        Set(value As PerimeterAreaUnitSizeEnumeration)
            _unitSize = value
        End Set
    End Property

    <Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("None", "Decimal", "Common")>
    Public Property FractionalValues As PerimeterAreaFractionalEnumeration
        Get
            Return _fractionalValues
        End Get
        Set(value As PerimeterAreaFractionalEnumeration)
            _fractionalValues = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Perimeter As Boolean
        Get
            Return _perimeter
        End Get
        Set(value As Boolean)
            _perimeter = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Area As Boolean
        Get
            Return _area
        End Get
        Set(value As Boolean)
            _area = value
        End Set
    End Property

    ''' <summary>
    ''' The validator keeps each bound within 50 to 1000 on its own. It does not stop a minimum from
    ''' exceeding its maximum, and GenerateNewData handles that case.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)>
    Public Property MaxWidth As Integer
        Get
            Return _maxWidth
        End Get
        Set(value As Integer)
            _maxWidth = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)>
    Public Property MinWidth As Integer
        Get
            Return _minWidth
        End Get
        Set(value As Integer)
            _minWidth = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)>
    Public Property MaxHeight As Integer
        Get
            Return _maxHeight
        End Get
        Set(value As Integer)
            _maxHeight = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)>
    Public Property MinHeight As Integer
        Get
            Return _minHeight
        End Get
        Set(value As Integer)
            _minHeight = value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(ZallaLor.MathResourceStudio7.Properties.Editors.EditorMeasurementUnits), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property MeasurementUnits As String
        Get
            Return _measurementUnits
        End Get
        Set(value As String)
            _measurementUnits = value
        End Set
    End Property

    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <SmartPropertyGrid.ForceEditor>
    Public Property LineColor As Color
        Get
            Return _lineColor
        End Get
        Set(value As Color)
            _lineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the property grid rows for this set between the base class's initial and final rows.
    ''' Tags line up with the override that re-creates the affected data: ExerciseSetGenerate for
    ''' fields read only in GenerateNewData, ExerciseSetUpdate for Task and MeasurementUnits, which
    ''' ExerciseSetUpdate re-applies, and Refresh for ShowHeight and LineColor, which only
    ''' RefreshStructure uses.
    ''' </summary>
    Public Overloads Overrides Sub GetProperties(propGrid As SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim parent1 As SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim parent2 As SmartPropertyGrid.PropertyEnumerator = Nothing

        'General ExerciseSet Properties
        parent1 = GetInitialProperties(propGrid)

        'Task
        parent2 = propGrid.AppendProperty(parent1, 3, "Task", Me, "Task", "")
        parent2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        parent2.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        ' Sizes the row to hold one radio button per displayed value, so the three task choices
        ' take three rows.
        parent2.Property.HeightMultiplier = parent2.Property.Value.GetDisplayedValues.Length
        parent2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        parent2.Property.Comment = "Sets the specific task for this activity."

        'Polygons
        parent2 = propGrid.AppendProperty(parent1, 2, "Polygons", Me, "Polygons", "")
        parent2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        parent2.Property.Value.Look = New SmartPropertyGrid.PropertyCheckboxLook
        ' Gives the checkbox list one row per polygon family, ten rows for the ten displayed
        ' names.
        parent2.Property.HeightMultiplier = parent2.Property.Value.GetDisplayedValues.Length
        parent2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' The note in this comment matches GetSelectedPolygons, which falls back to a rectangle
        ' when no flag is set.
        parent2.Property.Comment = "Sets the polygons for the activity. NOTE: If no polygons are selected, the activity will default to the rectangle."

        'Show Height
        parent2 = propGrid.AppendProperty(parent1, 2, "Show Height for Area", Me, "ShowHeight", "")
        parent2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        parent2.Property.Value.Look = New SmartPropertyGrid.PropertyCheckboxLook
        parent2.Property.Tag = PropertyTagEnumeration.Refresh
        parent2.Property.Comment = "Determines whether additional height (altitude) value is provided to assist in area calculations."

        'UnitSize
        parent2 = propGrid.AppendProperty(parent1, 3, "Unit Size", Me, "UnitSize", "")
        parent2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        parent2.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        parent2.Property.HeightMultiplier = parent2.Property.Value.GetDisplayedValues.Length
        parent2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        parent2.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."

        'Fractional Values
        parent2 = propGrid.AppendProperty(parent1, 3, "Fractional Values", Me, "FractionalValues", "")
        parent2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        parent2.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        parent2.Property.HeightMultiplier = parent2.Property.Value.GetDisplayedValues.Length
        parent2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        parent2.Property.Comment = "Sets whether the values representing the polygon dimensions include decimal or common fractions."

        'Units of Measurement
        parent2 = propGrid.AppendProperty(parent1, 1, "Measurement Units", Me, "MeasurementUnits", "")
        parent2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        parent2.Property.Comment = "Sets the unit of measurement."

        'Color
        parent2 = propGrid.AppendProperty(parent1, 1, "Line Color", Me, "LineColor", "")
        parent2.Property.Tag = PropertyTagEnumeration.Refresh
        parent2.Property.Comment = "The color used to display the lines in the shape. Press the ellipsis button to display the color selection dialog."

        'Perimeter and Area Sizes
        Dim sizeParent As SmartPropertyGrid.PropertyEnumerator
        Dim parent3 As SmartPropertyGrid.PropertyEnumerator

        'Width
        sizeParent = propGrid.AppendSubCategory(parent1, 1, "Width")

        'Minimum Width
        parent3 = propGrid.AppendProperty(sizeParent, 5, "Minimum", Me, "MinWidth", "")
        parent3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        parent3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        parent3.Property.Comment = "Sets the minimum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"

        'Maximum Width
        parent3 = propGrid.AppendProperty(sizeParent, 5, "Maximum", Me, "MaxWidth", "")
        parent3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        parent3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        parent3.Property.Comment = "Sets the maximum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"

        'Height
        sizeParent = propGrid.AppendSubCategory(parent1, 1, "Height")

        'Minimum Height
        parent3 = propGrid.AppendProperty(sizeParent, 5, "Minimum", Me, "MinHeight", "")
        parent3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        parent3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        parent3.Property.Comment = "Sets the minimum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"

        'Maximum Height
        parent3 = propGrid.AppendProperty(sizeParent, 5, "Maximum", Me, "MaxHeight", "")
        parent3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        parent3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        parent3.Property.Comment = "Sets the maximum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"

        'General ExerciseSet Properties
        GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' Sets the identity and defaults for a new set: its XML element name, title, instructions, an
    ''' answer bank and no background grid.
    ''' </summary>
    Public Sub New()
        ElementName = "Geometry.PerimeterArea"
        Name = "Perimeter and Area"
        Instructions.Text = "Find the perimeter and area."
        Title.Text = Name

        HasAnswerBank = True
        Appearance.HasBackgroundGrid = False

        ' Keeps the inherited font family and style and changes only the size, to 9 points.
        Appearance.MyFont = New Font(Appearance.MyFont.FontFamily, 9, Appearance.MyFont.Style)
    End Sub
    ''' <summary>
    ''' The order matters. Value sets must exist before SetTask and SetMeasurementUnits can stamp
    ''' them, and exercises are built from the stamped sets before their structure is created.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        'Generate new data
        GenerateNewData()

        'Set the task
        SetTask()

        'Set the units of measurement
        SetMeasurementUnits()

        'Create exercise
        CreateExercises()

        'Create structure
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Runs after ReadElement has loaded ValueSets. It re-applies the loaded Task and rebuilds
    ''' Items and their layout. SetMeasurementUnits is not called here, so units are not drawn again
    ''' at random on open.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        'Set the task
        SetTask()

        CreateExercises()
        CreateStructure()
        ' Applies fonts, colours, numbering and answer-line options, which CreateStructure alone
        ' does not set.
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub
    ''' <summary>
    ''' Changes existing exercises without new dimensions. Note that calling SetMeasurementUnits
    ''' again re-draws each value set's unit when MeasurementUnits lists more than one.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        'Set the task
        SetTask()

        'Set the units of measurement
        SetMeasurementUnits()

        MyBase.ExerciseSetUpdate()
    End Sub
#End Region

#Region " Generate New Data "
    ''' <summary>
    ''' Replaces every value set with a freshly randomized one, one per exercise. It retries up to
    ''' 1000 times per exercise to avoid repeating an earlier set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim tempValueSet As PerimeterAreaValueSet
        Dim uniqueTries As Integer

        ' Local copies let the bounds be adjusted below without writing the adjusted values back
        ' to the properties.
        Dim minWidth As Integer = Me.MinWidth
        Dim maxWidth As Integer = Me.MaxWidth
        Dim minHeight As Integer = Me.MinHeight
        Dim maxHeight As Integer = Me.MaxHeight

        ' The range for ValuesAdjustment depends on UnitSize: Small gives 4 to 10, Medium 10 to 20
        ' and Large 20 to 48.
        Dim unitValueLow As Integer = GetUnitValueLow()
        Dim unitValueHigh As Integer = GetUnitValueHigh()

        'Get ArrayList of Polygons
        Dim myPolygons As New ArrayList
        myPolygons = GetSelectedPolygons()

        If myPolygons.Count = 0 Then
            Return
        End If

        'Generate Perimeter And Area Values
        Dim polygonIndex As Integer
        Dim myPolygon As String = String.Empty

        ' The minimums go through Utilities.CheckMinValue with their maximums before serving as
        ' Random.Next lower bounds. Random.Next throws if the lower bound is greater than the
        ' upper one.
        minWidth = Utilities.CheckMinValue(minWidth, maxWidth)
        minHeight = Utilities.CheckMinValue(minHeight, maxHeight)

        ' Old sets and the duplicate tally are reset so that the counts reflect only this run.
        ValueSets.Clear()
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            uniqueTries = 0
            Do
                tempValueSet = New PerimeterAreaValueSet

                'Assign shape type
                polygonIndex = Utilities.GetRandomInteger(0, myPolygons.Count)
                myPolygon = myPolygons(polygonIndex).ToString

                tempValueSet.ShapeType = myPolygon

                'Assign width and height
                Dim shapeWidth As Integer = My.Forms.FormWorkspace.MyRandom.Next(minWidth, maxWidth + 1)
                Dim shapeHeight As Integer = My.Forms.FormWorkspace.MyRandom.Next(minHeight, maxHeight + 1)

                tempValueSet.ShapeWidth = shapeWidth
                tempValueSet.ShapeHeight = shapeHeight

                'Assign cut values
                tempValueSet.CutVertical = My.Forms.FormWorkspace.MyRandom.Next(4, 8) * 0.1
                tempValueSet.CutHorizontal = My.Forms.FormWorkspace.MyRandom.Next(3, 8) * 0.1
                tempValueSet.MidCutHorizontal = My.Forms.FormWorkspace.MyRandom.Next(3, 7) * 0.1

                'Assign Unit Value Low, High, and Adjustment
                tempValueSet.UnitValueLow = unitValueLow
                tempValueSet.UnitValueHigh = unitValueHigh
                ' The upper bound is exclusive here and is not raised by 1. Small gives integers 4
                ' to 9, so the adjustment is 0.04 to 0.09. Large gives 0.20 to 0.47.
                tempValueSet.ValuesAdjustment = My.Forms.FormWorkspace.MyRandom.Next(unitValueLow, unitValueHigh) * 0.01

                'Assign Fractional Values, Denominators and Numerators
                tempValueSet.FractionalValues = Me.FractionalValues

                ' Each numerator is drawn from 1 up to one less than its denominator, so every
                ' fraction is proper. A denominator of 4, for example, allows 1/4, 2/4 or 3/4. The
                ' four fractions are drawn independently, and they are left unset unless common
                ' fractions are chosen.
                If Me.FractionalValues = PerimeterAreaFractionalEnumeration.Common Then
                    tempValueSet.Denominator1 = GetDenominator()
                    tempValueSet.Numerator1 = My.Forms.FormWorkspace.MyRandom.Next(1, tempValueSet.Denominator1)

                    tempValueSet.Denominator2 = GetDenominator()
                    tempValueSet.Numerator2 = My.Forms.FormWorkspace.MyRandom.Next(1, tempValueSet.Denominator2)

                    tempValueSet.Denominator3 = GetDenominator()
                    tempValueSet.Numerator3 = My.Forms.FormWorkspace.MyRandom.Next(1, tempValueSet.Denominator3)

                    tempValueSet.Denominator4 = GetDenominator()
                    tempValueSet.Numerator4 = My.Forms.FormWorkspace.MyRandom.Next(1, tempValueSet.Denominator4)
                End If

                ' A set unlike every set accepted so far is kept, and the loop moves on to the
                ' next exercise.
                If Not IsDuplicate(tempValueSet) Then
                    ValueSets.Add(tempValueSet)
                    Exit Do
                End If

                ' The counter starts at 0, so this is reached on the 1001st rejected attempt. The
                ' duplicate is then kept and counted, and the counter becomes 1001, which ends the
                ' loop. Each exercise therefore always gets exactly one value set.
                If uniqueTries = 1000 Then
                    ValueSets.Add(tempValueSet)
                    DuplicateCount += 1
                End If

                uniqueTries += 1
            Loop While uniqueTries <= 1000
        Next i

        ' Raises the base class's duplicate flag only when at least one exercise had to accept a
        ' repeat.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Compares only shape type, width, height and ValuesAdjustment. Two sets that differ only in
    ''' cut positions or fractions still count as duplicates. The non-short-circuit And evaluates
    ''' all four comparisons every time.
    ''' </summary>
    Private Function IsDuplicate(valueSet As PerimeterAreaValueSet) As Boolean
        For i As Integer = 0 To ValueSets.Count - 1
            If ValueSets(i).ShapeType = valueSet.ShapeType And
                ValueSets(i).ShapeWidth = valueSet.ShapeWidth And
                ValueSets(i).ShapeHeight = valueSet.ShapeHeight And
                ValueSets(i).ValuesAdjustment = valueSet.ValuesAdjustment Then

                Return True
            End If
        Next i
        Return False
    End Function
    ''' <summary>
    ''' A Select Case with no Case Else falls through to the function's default return, 0, for any
    ''' UnitSize other than these three. GetUnitValueHigh behaves the same way.
    ''' </summary>
    Private Function GetUnitValueLow() As Integer
        Select Case UnitSize
            Case PerimeterAreaUnitSizeEnumeration.Small : Return 4
            Case PerimeterAreaUnitSizeEnumeration.Medium : Return 10
            Case PerimeterAreaUnitSizeEnumeration.Large : Return 20
        End Select
    End Function
    Private Function GetUnitValueHigh() As Integer
        Select Case UnitSize
            Case PerimeterAreaUnitSizeEnumeration.Small : Return 10
            Case PerimeterAreaUnitSizeEnumeration.Medium : Return 20
            Case PerimeterAreaUnitSizeEnumeration.Large : Return 48
        End Select
    End Function
    ''' <summary>
    ''' Chooses among 2, 3, 4, 6 and 8. Case Else yields 2 if the random helper returns anything
    ''' outside 0 to 4.
    ''' </summary>
    Private Shared Function GetDenominator() As Integer
        Dim denominator As Integer

        Select Case Utilities.GetRandomInteger(0, 5)
            Case 0 : denominator = 2
            Case 1 : denominator = 3
            Case 2 : denominator = 4
            Case 3 : denominator = 6
            Case 4 : denominator = 8
            Case Else : denominator = 2
        End Select

        Return denominator
    End Function
    ''' <summary>
    ''' Turns the Polygons flags into the shape-name strings stored in ShapeType. Names are added in
    ''' a fixed order, and never in duplicate, because each flag is tested once.
    ''' </summary>
    Private Function GetSelectedPolygons() As ArrayList
        Dim myPolygons As New ArrayList

        If (Polygons And PerimeterAreaPolygonEnumerations.Rectangles) = PerimeterAreaPolygonEnumerations.Rectangles Then
            myPolygons.Add("rectangle")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.RightTriangles) = PerimeterAreaPolygonEnumerations.RightTriangles Then
            myPolygons.Add("triangleRight")
            myPolygons.Add("triangleRightFlip")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.EquilateralTriangles) = PerimeterAreaPolygonEnumerations.EquilateralTriangles Then
            myPolygons.Add("triangleEquilateral")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.IsoscelesTriangles) = PerimeterAreaPolygonEnumerations.IsoscelesTriangles Then
            myPolygons.Add("triangleIsosceles")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.ScaleneTriangles) = PerimeterAreaPolygonEnumerations.ScaleneTriangles Then
            myPolygons.Add("triangleScalene")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.LShapes) = PerimeterAreaPolygonEnumerations.LShapes Then
            myPolygons.Add("shapeLA")
            myPolygons.Add("shapeLB")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.UShapes) = PerimeterAreaPolygonEnumerations.UShapes Then
            myPolygons.Add("shapeUA")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.TShapes) = PerimeterAreaPolygonEnumerations.TShapes Then
            myPolygons.Add("shapeTA")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.Parallelograms) = PerimeterAreaPolygonEnumerations.Parallelograms Then
            myPolygons.Add("parallelogram")
        End If
        If (Polygons And PerimeterAreaPolygonEnumerations.Trapezoids) = PerimeterAreaPolygonEnumerations.Trapezoids Then
            myPolygons.Add("trapezoid")
        End If

        ' This fallback means the list is never empty, so GenerateNewData always has at least
        ' "rectangle" to choose from.
        If myPolygons.Count = 0 Then myPolygons.Add("rectangle")

        Return myPolygons
    End Function
    ''' <summary>
    ''' Copies the set-wide task onto each value set, so every exercise in a set asks the same
    ''' question.
    ''' </summary>
    Private Sub SetTask()
        For Each valueSet As PerimeterAreaValueSet In ValueSets
            valueSet.Task = Me.Task
        Next
    End Sub
    ''' <summary>
    ''' Splits MeasurementUnits on "|" and picks one part per value set independently. With "cm|in",
    ''' for example, roughly half the exercises would use each unit.
    ''' </summary>
    Private Sub SetMeasurementUnits()
        Dim units() As String
        Dim tokenUnits As Char = ChrW(124)

        units = MeasurementUnits.Split(tokenUnits)

        Dim unitCount As Integer = units.Length
        Dim unitIndex As Integer

        For Each valueSet As PerimeterAreaValueSet In ValueSets
            ' Random.Next with one argument returns 0 to unitCount minus 1, which is always a
            ' valid index into units.
            unitIndex = My.Forms.FormWorkspace.MyRandom.Next(unitCount)

            valueSet.MeasurementUnit = units(unitIndex)
        Next
    End Sub
#End Region

#Region " Create Exercises "
    ''' <summary>
    ''' Rebuilds Items from scratch in the same order as ValueSets. Each exercise records its
    ''' position as ExerciseIndex, and EditItem later uses that index to update the answer bank.
    ''' </summary>
    Sub CreateExercises()
        '******************************************************************************************************************************
        '                   CREATE THE EXERCISES 
        '******************************************************************************************************************************
        Items.Clear()

        Dim i As Integer
        Dim newExercise As PerimeterAreaExercise
        For i = 0 To ValueSets.Count - 1
            newExercise = New PerimeterAreaExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Me.Items.Add(newExercise)
        Next i
    End Sub
    ''' <summary>
    ''' Each exercise builds its own layout, so this must run after CreateExercises has filled
    ''' Items.
    ''' </summary>
    Sub CreateStructure()
'******************************************************************************************************************************
'                   CREATE THE STRUCTURE FOR EACH EXERCISE
'******************************************************************************************************************************
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next exercise
    End Sub
    ''' <summary>
    ''' Applies set-wide formatting to every exercise. The answer-key font is 70 percent of the
    ''' exercise font, so the 9-point default gives a key font of 6.3 points.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim exerciseFont As Font = Appearance.MyFont
        Dim exerciseSize As Single = CType(exerciseFont.Size * 0.7, Single)
        Dim exerciseKeyFont As New Font(exerciseFont.FontFamily, exerciseSize, exerciseFont.Style)

        ' For Each casts each item to PerimeterAreaExercise, so an item of another type in Items
        ' would raise an InvalidCastException.
        For Each exercise As PerimeterAreaExercise In Items
            exercise.RefreshStructureFormat(exerciseFont, exerciseKeyFont, Appearance.MyColor, Appearance.MyKeyColor, LineColor, ShowHeight)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next exercise
        ' The key font is created by this method and disposed once every exercise has been given
        ' it.
        exerciseKeyFont.Dispose()
    End Sub
#End Region

#Region " Shuffle "
    ''' <summary>
    ''' Reorders ValueSets and Items with the same scrambled index list, so value set i still
    ''' matches exercise i after the shuffle. Both lists are copied to temporaries first because the
    ''' originals are cleared before being refilled.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValueSets As New TCollection(Of PerimeterAreaValueSet)
        Dim tempItems As New ItemCollection

        Dim newOrder As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            tempValueSets.Add(ValueSets(newOrder(i)))
            tempItems.Add(Items(newOrder(i)))
        Next
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As PerimeterAreaValueSet In tempValueSets
            ValueSets.Add(valueSet)
        Next

        For Each item As Exercise In tempItems
            Items.Add(item)
        Next
    End Sub
#End Region

#Region " Writing to XML "
    ''' <summary>
    ''' Writes one namespaced element holding the General settings, then the base class's data, then
    ''' a ValueSets wrapper with one child per value set. ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'GET CURRENT SETTINGS
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        'GET PROBLEMS
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueset As PerimeterAreaValueSet In ValueSets
            writer = valueset.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function
    ''' <summary>
    ''' Writes only settings and base options, with no value sets, so a file read with ReadOptions
    ''' carries preferences but no exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        'GET CURRENT SETTINGS
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function
#End Region

#Region " Reading from XML "
    ''' <summary>
    ''' Restores settings, then appends one value set for each child of the first ValueSets element
    ''' found. ValueSets is not cleared here, and Items is not rebuilt; SetupAfterOpen does that.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadElement(iterator)

        'Get exercise node
        Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        'Load exercises
        exerciseIterator.MoveNext()
        ' Moves from the ValueSets wrapper to its element children. Each child holds the fields of
        ' one value set, which are handed to PerimeterAreaValueSet.ReadXml.
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
        If exerciseIterator.Count > 0 Then
            Do While exerciseIterator.MoveNext()
                Dim myValueSet As New PerimeterAreaValueSet
                Dim valueIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)

                myValueSet.ReadXml(valueIterator)
                ValueSets.Add(myValueSet)
            Loop
        End If
    End Sub
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General", False)
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

#Region " Edit Item, Clone "
    ''' <summary>
    ''' Accepts only items that are PerimeterAreaExercise instances. After a successful edit, the
    ''' answer-bank entry at that exercise's index is replaced with its new solution string. Any
    ''' other item, a cancelled edit or Nothing returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As PerimeterAreaExercise = TryCast(item, PerimeterAreaExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' MemberwiseClone alone would leave both objects sharing one ValueSets collection. The
    ''' collection is therefore replaced with its own Clone before the base class's Clone overload
    ''' finishes copying the rest.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newPerimeterArea As PerimeterArea = CType(Me.MemberwiseClone(), PerimeterArea)
        newPerimeterArea._valueSets = CType(ValueSets.Clone(), TCollection(Of PerimeterAreaValueSet))
        newPerimeterArea = CType(Me.Clone(newPerimeterArea), PerimeterArea)
        Return newPerimeterArea
    End Function
#End Region

End Class

End Namespace
