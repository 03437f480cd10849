' Generates and holds a set of volume and surface-area exercises for 3D solids, exposes its
' settings to a property grid and saves them to XML. GenerateNewData draws one VolumeValueSet per
' exercise from the selected shapes and size ranges. SetTask and SetMeasurementUnits then stamp
' the current task and a unit onto every set. CreateExercises wraps each set in a VolumeExercise
' item, and CreateStructure and RefreshStructure lay those items out. ValueSets and Items stay
' aligned index for index, and Shuffle preserves that. ExerciseSetGenerate redraws everything,
' ExerciseSetUpdate only restamps task and units, and Refresh only reformats.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio7.Items

Namespace Geometry

''' <summary>
''' Overrides the ExerciseSet hooks for generating, updating, refreshing, shuffling, editing,
''' cloning and XML reading and writing.
''' </summary>
Public Class Volume
	Inherits DocData.ExerciseSet

#Region " DECLARATIONS "

	''' <summary>
	''' Holds one value set per exercise, in the same order as Items. CreateExercises builds item n
	''' from entry n.
	''' </summary>
	Private _valueSets As New MyCollections.TCollection(Of VolumeValueSet)

	''' <summary>
	''' The defaults select both tasks, rectangular prisms only, small units and no fractional
	''' values.
	''' </summary>
	Private _task As VolumeTaskEnumeration = VolumeTaskEnumeration.Both
	Private _solidObjects As SolidObjectEnumerations = SolidObjectEnumerations.RectangularPrisms
	Private _unitSize As VolumeUnitSizeEnumeration = VolumeUnitSizeEnumeration.Small
	Private _fractionalValues As VolumeFractionalEnumeration = VolumeFractionalEnumeration.None
	Private _perimeter As Boolean
	Private _area As Boolean

	'Dimensions
	Private _maxWidth As Integer = 200
	''' <summary>
	''' These limits are in page units (hundredths of an inch, per the grid text). The defaults of
	''' 100 to 200 fall inside every validator range below.
	''' </summary>
	Private _minWidth As Integer = 100
	Private _maxHeight As Integer = 200
	Private _minHeight As Integer = 100
	Private _maxDepth As Integer = 200
	Private _minDepth As Integer = 100


	'Appearance
	Private _measurementUnits As String = "cm"
	Private _lineColor As Color = Color.Black

#End Region

#Region " PROPERTIES "

	''' <summary>
	''' The property is read-only, so callers change the contents and not the collection object.
	''' Only Clone swaps in a different collection.
	''' </summary>
	Public ReadOnly Property ValueSets As MyCollections.TCollection(Of VolumeValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	<Browsable(True)>
	<PropertyValueDisplayedAs("Volume", "Surface Area", "Volume and Surface Area")>
	Public Property Task As VolumeTaskEnumeration
		Get
			Return _task
		End Get
		Set
			_task = Value
		End Set
	End Property

	''' <summary>
	''' The value is stored as bit flags. GetSelectedPolygons reads 1, 2, 4, 8 and 16 as rectangular
	''' prism, cylinder, cone, sphere and triangular prism, in the order of these labels.
	''' </summary>
	<Browsable(True)>
	<PropertyValueDisplayedAs("Rectangular Prisms", "Cylinders", "Cones", "Spheres", "Triangular Prisms")>
	Public Property SolidObjects As SolidObjectEnumerations
		Get
			Return _solidObjects
		End Get
		Set
			_solidObjects = Value
		End Set
	End Property

	''' <summary>
	''' Selects the scale range used by GetUnitValueLow and GetUnitValueHigh: Small 2 to 8, Medium 8
	''' to 20, Large 20 to 60.
	''' </summary>
	<Browsable(True)>
	<PropertyValueDisplayedAs("Small", "Medium", "Large")>
	Public Property UnitSize As VolumeUnitSizeEnumeration
		Get
			Return _unitSize
		End Get
		Set
			_unitSize = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValueDisplayedAs("None", "Decimal", "Common")>
	Public Property FractionalValues As VolumeFractionalEnumeration
		Get
			Return _fractionalValues
		End Get
		Set
			_fractionalValues = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValueDisplayedAs("", "")>
	Public Property Perimeter As Boolean
		Get
			Return _perimeter
		End Get
		Set
			_perimeter = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValueDisplayedAs("", "")>
	Public Property Area As Boolean
		Get
			Return _area
		End Get
		Set
			_area = Value
		End Set
	End Property

	''' <summary>
	''' The validator limits bound grid input only. GenerateNewData still passes each minimum
	''' through CheckMinValue with its maximum before drawing.
	''' </summary>
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 500)>
	Public Property MaxWidth As Integer
		Get
			Return _maxWidth
		End Get
		Set
			_maxWidth = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 500)>
	Public Property MinWidth As Integer
		Get
			Return _minWidth
		End Get
		Set
			_minWidth = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 300)>
	Public Property MaxHeight As Integer
		Get
			Return _maxHeight
		End Get
		Set
			_maxHeight = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 300)>
	Public Property MinHeight As Integer
		Get
			Return _minHeight
		End Get
		Set
			_minHeight = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 40, 300)>
	Public Property MaxDepth As Integer
		Get
			Return _maxDepth
		End Get
		Set
			_maxDepth = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 40, 300)>
	Public Property MinDepth As Integer
		Get
			Return _minDepth
		End Get
		Set
			_minDepth = Value
		End Set
	End Property

	''' <summary>
	''' Can hold several units separated by '|'. SetMeasurementUnits picks one of them at random for
	''' each value set.
	''' </summary>
	<Browsable(True)>
	<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
	<Editor(GetType(Properties.Editors.EditorMeasurementUnits), GetType(UITypeEditor))>
	Public Overloads Property MeasurementUnits As String
		Get
			Return _measurementUnits
		End Get
		Set
			_measurementUnits = Value
		End Set
	End Property

	<Browsable(True)>
	<Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))>
	<ForceEditor>
	Public Overloads Property LineColor As Color
		Get
			Return _lineColor
		End Get
		Set
			_lineColor = Value
		End Set
	End Property

#End Region

#Region " OVERRIDES "

	''' <summary>
	''' Adds this set's rows after the shared general rows and before the shared closing rows. The
	''' tags match the overrides below. Task and units are tagged for ExerciseSetUpdate, which
	''' restamps exactly those two values. Shape, size and fraction choices are tagged for
	''' ExerciseSetGenerate because they change the drawn values. Line colour is tagged only for
	''' Refresh, since RefreshStructure is where LineColor is applied.
	''' </summary>
	Public Overrides Sub GetProperties(propGrid As PropertyGrid)

		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim lastGeneral As PropertyEnumerator = Nothing
		Dim lastSub As PropertyEnumerator = Nothing
		lastGeneral = GetInitialProperties(propGrid)

		lastSub = propGrid.AppendProperty(lastGeneral, 3, "Task", Me, "Task", "")	'radiobutton
		lastSub.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		lastSub.Property.Value.Look = New PropertyRadioButtonLook
		' Gives the row one line of height per displayed option so every radio button is visible.
		' With three labels the row is three lines tall.
		lastSub.Property.HeightMultiplier = lastSub.Property.Value.GetDisplayedValues.Length
		lastSub.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		lastSub.Property.Comment = "Sets the specific task for this activity."

		lastSub = propGrid.AppendProperty(lastGeneral, 2, "3d Shapes", Me, "SolidObjects", "")	'checkbox
		lastSub.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		lastSub.Property.Value.Look = New PropertyCheckboxLook
		lastSub.Property.HeightMultiplier = lastSub.Property.Value.GetDisplayedValues.Length
		lastSub.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSub.Property.Comment = "Selects the solid objects for the activity. NOTE: If no solid objects are selected, the activity will default to the rectangular prism."

		lastSub = propGrid.AppendProperty(lastGeneral, 3, "Unit Size", Me, "UnitSize", "")	'radiobutton
		lastSub.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		lastSub.Property.Value.Look = New PropertyRadioButtonLook
		lastSub.Property.HeightMultiplier = lastSub.Property.Value.GetDisplayedValues.Length
		lastSub.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSub.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."

		lastSub = propGrid.AppendProperty(lastGeneral, 3, "Fractional Values", Me, "FractionalValues", "")	'radiobutton
		lastSub.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		lastSub.Property.Value.Look = New PropertyRadioButtonLook
		lastSub.Property.HeightMultiplier = lastSub.Property.Value.GetDisplayedValues.Length
		lastSub.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSub.Property.Comment = "Sets whether the values representing the polygon dimensions include decimal or common fractions. Note that triangular prisms will necessarily almost always have fractional values for the hypotenuse sides."

		lastSub = propGrid.AppendProperty(lastGeneral, 1, "Measurement Units", Me, "MeasurementUnits", "")
		lastSub.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		lastSub.Property.Comment = "Sets the unit of measurement."

		lastSub = propGrid.AppendProperty(lastGeneral, 1, "Line Color", Me, "LineColor", "")
		lastSub.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		lastSub.Property.Comment = "The color used to display the lines in the shape. Press the ellipsis button to display the color selection dialog."

		Dim lastSubProperty As PropertyEnumerator = Nothing

		' Each dimension gets its own subcategory holding a minimum and a maximum. Both are tagged
		' to regenerate because they change the drawn sizes.
		lastSub = propGrid.AppendSubCategory(lastGeneral, 1, "Width/Diameter")

		lastSubProperty = propGrid.AppendProperty(lastSub, 5, "Minimum", Me, "MinWidth", "")
		lastSubProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		lastSubProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSubProperty.Property.Comment = "Sets the minimum width or diameter of the 3d shapes as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 500"

		lastSubProperty = propGrid.AppendProperty(lastSub, 5, "Maximum", Me, "MaxWidth", "")
		lastSubProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		lastSubProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSubProperty.Property.Comment = "Sets the maximum width or diameter of the 3d shapes as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 500"

		lastSub = propGrid.AppendSubCategory(lastGeneral, 1, "Height")

		lastSubProperty = propGrid.AppendProperty(lastSub, 5, "Minimum", Me, "MinHeight", "")
		lastSubProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		lastSubProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSubProperty.Property.Comment = "Sets the minimum height of the 3d shapes as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 300"

		lastSubProperty = propGrid.AppendProperty(lastSub, 5, "Maximum", Me, "MaxHeight", "")
		lastSubProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		lastSubProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSubProperty.Property.Comment = "Sets the maximum height of the 3d shapes as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 300"

		lastSub = propGrid.AppendSubCategory(lastGeneral, 1, "Depth")

		lastSubProperty = propGrid.AppendProperty(lastSub, 5, "Minimum", Me, "MinDepth", "")
		lastSubProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		lastSubProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSubProperty.Property.Comment = "Sets the minimum depth of prism shapes as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 300"

		lastSubProperty = propGrid.AppendProperty(lastSub, 5, "Maximum", Me, "MaxDepth", "")
		lastSubProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		lastSubProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		lastSubProperty.Property.Comment = "Sets the maximum depth of prism shapes as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 300"

		GetFinalProperties(propGrid)

	End Sub

	''' <summary>
	''' Registers the element name that WriteElement uses and turns on the answer bank that EditItem
	''' updates.
	''' </summary>
	Public Sub New()
		ElementName = "Geometry.Volume"
		Name = "Volume"
		Instructions.Text = "Find the volume."
		Title.Text = Name
		HasAnswerBank = True
		Appearance.HasBackgroundGrid = False
	End Sub

	''' <summary>
	''' The order matters. New value sets must exist before SetTask and SetMeasurementUnits stamp
	''' them. Stamping must come before CreateExercises so each VolumeExercise is built from a
	''' complete set. The base call runs last.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		SetTask()
		SetMeasurementUnits()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' On open, the value sets loaded by ReadElement are kept as read. Only the task is restamped,
	''' then the exercises and their layout are rebuilt and formatted before the base setup runs.
	''' SetMeasurementUnits is not called here, so units are not redrawn.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(width As Integer)
		SetTask()
		CreateExercises()
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	''' <summary>
	''' This is the formatting-only path: the base refresh runs first, then fonts, colours and sizes
	''' are reapplied to the existing exercises without touching their values.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	''' <summary>
	''' A change to Task or MeasurementUnits only restamps the existing value sets, and their values
	''' and dimensions stay the same. Units are redrawn at random, so with a multi-unit list each
	''' exercise can get a different unit than before.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		SetTask()
		SetMeasurementUnits()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Replaces ValueSets with NumberOfExercises fresh sets, each with a shape from the selected
	''' list, sizes inside the min/max ranges and a scale factor. While IsDuplicate finds a match it
	''' tries again. If the 1001st attempt is still a duplicate it is kept anyway and counted in
	''' DuplicateCount, so every exercise gets exactly one set.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim valueSet As VolumeValueSet
		Dim duplicates As Integer
		Dim minW As Integer = MinWidth
		Dim maxW As Integer = MaxWidth
		Dim minH As Integer = MinHeight
		Dim maxH As Integer = MaxHeight
		Dim minD As Integer = MinDepth
		Dim maxD As Integer = MaxDepth
		' The unit range is read once, so every set in this run shares the same low and high
		' bounds.
		Dim unitValueLow As Integer = GetUnitValueLow()
		Dim unitValueHigh As Integer = GetUnitValueHigh()
		Dim shapesArray As New ArrayList
		shapesArray = GetSelectedPolygons()
		If shapesArray.Count = 0 Then
			Exit Sub
		End If
		Dim pick As Integer
		Dim shape As String = String.Empty

		minW = MyMath.Utilities.CheckMinValue(minW, maxW)
		minH = MyMath.Utilities.CheckMinValue(minH, maxH)
		minD = MyMath.Utilities.CheckMinValue(minD, maxD)

		' Clearing first means IsDuplicate compares only against sets drawn in this run.
		ValueSets.Clear()
		DuplicateCount = 0
		For n As Integer = 0 To NumberOfExercises - 1
			duplicates = 0
			Do
				valueSet = New VolumeValueSet
				' The shape names are the strings added by GetSelectedPolygons, and IsDuplicate
				' switches on those same strings.
				pick = MyMath.Utilities.GetRandomInteger(0, shapesArray.Count)
				shape = shapesArray.Item(pick).ToString
				valueSet.ShapeType = shape
				valueSet.ShapeWidth = FormWorkspace.MyRandom.Next(minW, maxW + 1)
				valueSet.ShapeHeight = FormWorkspace.MyRandom.Next(minH, maxH + 1)
				valueSet.ShapeDepth = FormWorkspace.MyRandom.Next(minD, maxD + 1)
				valueSet.UnitValueLow = unitValueLow
				valueSet.UnitValueHigh = unitValueHigh
				' The scale factor is an integer from the unit range taken as hundredths. For
				' example, 0.05 on a drawn width of 150 gives 7.5, which CInt rounds to 8. CInt
				' rounds halves to even, so 130 × 0.05 = 6.5 gives 6.
				valueSet.ValuesAdjustment = CDec(FormWorkspace.MyRandom.Next(unitValueLow, unitValueHigh) * 0.01)
				valueSet.AdjustedWidth = CInt(valueSet.ShapeWidth * valueSet.ValuesAdjustment)
				valueSet.AdjustedHeight = CInt(valueSet.ShapeHeight * valueSet.ValuesAdjustment)
				valueSet.FractionalValues = FractionalValues

				'fractional values
				If FractionalValues = VolumeFractionalEnumeration.Common Then
					valueSet.Denominator1 = GetDenominator()
					valueSet.Numerator1 = FormWorkspace.MyRandom.Next(1, valueSet.Denominator1)
					valueSet.Denominator2 = GetDenominator()
					valueSet.Numerator2 = FormWorkspace.MyRandom.Next(1, valueSet.Denominator2)
					valueSet.Denominator3 = GetDenominator()
					valueSet.Numerator3 = FormWorkspace.MyRandom.Next(1, valueSet.Denominator3)
					valueSet.Denominator4 = GetDenominator()
					valueSet.Numerator4 = FormWorkspace.MyRandom.Next(1, valueSet.Denominator4)
					valueSet.Denominator5 = GetDenominator()
					valueSet.Numerator5 = FormWorkspace.MyRandom.Next(1, valueSet.Denominator5)
				End If

				' A new set is kept at once. A duplicate is kept only once duplicates has reached
				' 1000, and the following increment to 1001 ends the loop.
				If IsDuplicate(valueSet) = False Then
					ValueSets.Add(valueSet)
					Exit Do
				Else
					If duplicates = 1000 Then
						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If
				End If
				duplicates += 1
			Loop Until duplicates > 1000
		Next

		' ShowDuplicates is raised when at least one forced duplicate was kept. This method does
		' not reset it.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Compares a candidate with every stored set using a different key per shape. A sphere matches
	''' any stored set with the same adjusted width. A cone or cylinder matches any stored set with
	''' the same adjusted width and height. Other shapes match only a set of the same type with
	''' equal raw width, height, depth and scale factor.
	''' </summary>
	Private Function IsDuplicate(valueSet As VolumeValueSet) As Boolean
		For i As Integer = 0 To ValueSets.Count - 1
			Select Case valueSet.ShapeType
				Case "sphere"
					If ValueSets(i).AdjustedWidth = valueSet.AdjustedWidth Then
						Return True
					End If
				Case "cone", "cylinder"
					If ValueSets(i).AdjustedWidth = valueSet.AdjustedWidth Then
						If ValueSets(i).AdjustedHeight = valueSet.AdjustedHeight Then
							Return True
						End If
					End If
				Case Else
					If ValueSets(i).ShapeType = valueSet.ShapeType Then
						If ValueSets(i).ShapeWidth = valueSet.ShapeWidth Then
							If ValueSets(i).ShapeHeight = valueSet.ShapeHeight Then
								If ValueSets(i).ShapeDepth = valueSet.ShapeDepth Then
									If ValueSets(i).ValuesAdjustment = valueSet.ValuesAdjustment Then
										Return True
									End If
								End If
							End If
						End If
					End If
			End Select
		Next
		Return False
	End Function

	''' <summary>
	''' Returns the lower end of the scale-factor draw, in hundredths. An unmatched UnitSize reaches
	''' Return Nothing, which is 0 for an Integer.
	''' </summary>
	Private Function GetUnitValueLow() As Integer
		Select Case UnitSize
			Case VolumeUnitSizeEnumeration.Small
				Return 2
			Case VolumeUnitSizeEnumeration.Medium
				Return 8
			Case VolumeUnitSizeEnumeration.Large
				Return 20
		End Select
		Return Nothing
	End Function

	''' <summary>
	''' Returns the upper end paired with GetUnitValueLow. Neighbouring ranges share their edge
	''' values, 8 and 20.
	''' </summary>
	Private Function GetUnitValueHigh() As Integer
		Select Case UnitSize
			Case VolumeUnitSizeEnumeration.Small
				Return 8
			Case VolumeUnitSizeEnumeration.Medium
				Return 20
			Case VolumeUnitSizeEnumeration.Large
				Return 60
		End Select
		Return Nothing
	End Function

	''' <summary>
	''' Maps a random index 0 to 4 onto 2, 3, 4, 6 or 8. Any other result falls back to 2.
	''' </summary>
	Private Shared Function GetDenominator() As Integer
		Dim denominator As Integer
		Select Case MyMath.Utilities.GetRandomInteger(0, 5)
			Case 0
				denominator = 2
			Case 1
				denominator = 3
			Case 2
				denominator = 4
			Case 3
				denominator = 6
			Case 4
				denominator = 8
			Case Else
				denominator = 2
		End Select
		Return denominator
	End Function

	''' <summary>
	''' Decodes the SolidObjects flags by listing, for each shape, every value from 1 to 31 that has
	''' that shape's bit set. For example, 6 (2 + 4) yields cylinder and cone. Zero, or any value
	''' above 31, matches no list and falls back to a rectangular prism, so the result is never
	''' empty.
	''' </summary>
	Private Function GetSelectedPolygons() As ArrayList
		Dim arr As New ArrayList
		Dim objects As Integer = SolidObjects
		Select Case objects
			Case 1, 3, 5, 7, 9, 11, 13, 15, 17, 19, 21, 23, 25, 27, 29, 31
				arr.Add("rectangularPrism")
		End Select
		Select Case objects
			Case 2, 3, 6, 7, 10, 11, 14, 15, 18, 19, 22, 23, 26, 27, 30, 31
				arr.Add("cylinder")
		End Select
		Select Case objects
			Case 4, 5, 6, 7, 12, 13, 14, 15, 20, 21, 22, 23, 28, 29, 30, 31
				arr.Add("cone")
		End Select
		Select Case objects
			Case 8, 9, 10, 11, 12, 13, 14, 15, 24, 25, 26, 27, 28, 29, 30, 31
				arr.Add("sphere")
		End Select
		Select Case objects
			Case 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31
				arr.Add("triangularPrism")
		End Select
		If arr.Count = 0 Then
			arr.Add("rectangularPrism")
		End If
		Return arr
	End Function

	''' <summary>
	''' Copies the single Task setting onto every set so each one carries the current task.
	''' </summary>
	Private Sub SetTask()
		For Each valueSet As VolumeValueSet In ValueSets
			valueSet.Task = Task
		Next
	End Sub

	''' <summary>
	''' Splits the unit list on '|' and gives each set one entry at random. A list of just 'cm'
	''' gives every set 'cm', while 'cm|m' picks separately for each set.
	''' </summary>
	Private Sub SetMeasurementUnits()
		Dim units As String = MeasurementUnits
		Dim c As Char = CChar("|")
		Dim a() As String = units.Split(c)
		Dim count As Integer = a.Length
		Dim pos As Integer
		For Each valueset As VolumeValueSet In ValueSets
			pos = FormWorkspace.MyRandom.Next(count)
			valueset.MeasurementUnit = a(pos)
		Next
	End Sub

	''' <summary>
	''' Create an exercise for every value set.
	''' </summary>
	Public Sub CreateExercises()
		' Rebuilds Items from scratch so item n wraps value set n and records n as its
		' ExerciseIndex. EditItem uses that index to address the answer bank.
		Items.Clear()
		Dim valueSet As VolumeExercise
		For n As Integer = 0 To ValueSets.Count - 1
			valueSet = New VolumeExercise(ValueSets(n))
			valueSet.ExerciseIndex = n
			Items.Add(valueSet)
		Next
	End Sub

	''' <summary>
	''' Each exercise builds its own layout, so this must run after CreateExercises has filled
	''' Items.
	''' </summary>
	Public Sub CreateStructure()
		For Each exercise As Exercise In Items
			exercise.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Reapplies formatting to every exercise: the main font, a second font at 70% of its size (12
	''' pt gives 8.4 pt), colours, LineColor and numbering style, then dimensions and answer lines.
	''' The smaller font is created here and disposed after the loop, so the exercises only receive
	''' it for the duration of this call.
	''' </summary>
	Public Sub RefreshStructure()

		Dim font1 As Font = Appearance.MyFont
		Dim pts As Single = CSng(font1.Size * 0.7)
		Dim font2 As New Font(font1.FontFamily, pts, font1.Style)

		For Each exercise As VolumeExercise In Items
			exercise.RefreshStructureFormat(font1, font2, Appearance.MyColor, Appearance.MyKeyColor, LineColor)
			exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			exercise.CalculateDimensions()
			exercise.SetAnswerLineOptions(Appearance.AnswerLines)
		Next

		font2.Dispose()

	End Sub

	''' <summary>
	''' Scrambles the value sets and associated exercise items.
	''' </summary>
	Public Overrides Sub Shuffle()

		Dim arrValueSets As New MyCollections.TCollection(Of VolumeValueSet)
		Dim arrItems As New Items.ItemCollection

		' One permutation drives both collections, so value set n and item n still belong together
		' afterwards. For example, with the scrambled order 2, 0, 1, new position 0 takes old
		' entry 2 in both.
		Dim scrambledIntegers As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

		For n As Integer = 0 To ValueSets.Count - 1
			arrValueSets.Add(ValueSets.Item(scrambledIntegers(n)))
			arrItems.Add(Items.Item(scrambledIntegers(n)))
		Next

		' The originals are cleared only after all entries are taken, because the scrambled indices
		' refer to the old order.
		ValueSets.Clear()
		Items.Clear()

		For Each valueSet As VolumeValueSet In arrValueSets
			ValueSets.Add(valueSet)
		Next

		For Each exercise As Exercise In arrItems
			Items.Add(exercise)
		Next

	End Sub

	''' <summary>
	''' Writes the start tag, this set's General properties, the base content, and then a ValueSets
	''' element holding each set in order, before closing the tag. ReadElement reads the parts back
	''' in the same order.
	''' </summary>
	Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter

		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		writer.WriteStartElement(ElementName, "http://www.mathresource.example")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.mathresource.example")
		For Each valueSet As VolumeValueSet In ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()		'Values

		writer.WriteEndElement()	'Element
		Return writer

	End Function

	''' <summary>
	''' Saves only the settings and base options, with no value sets.
	''' </summary>
	Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter

		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)

		Return writer

	End Function

	''' <summary>
	''' A null iterator leaves the object unchanged. Otherwise it reads the settings and base
	''' content, finds the first ValueSets descendant, and builds a VolumeValueSet from each child
	''' element by passing that element's children to ReadXml. The new sets are appended to
	''' ValueSets, which is not cleared here.
	''' </summary>
	Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

		If iterator Is Nothing Then
			Exit Sub
		End If

		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)

		'Values
		Dim iterValueSets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.mathresource.example", True)
		Dim iterValueSet As XPathNodeIterator
		' MoveNext positions the iterator on the ValueSets element itself before its child
		' elements are selected.
		iterValueSets.MoveNext()
		iterValueSets = iterValueSets.Current.SelectChildren(XPathNodeType.Element)
		If iterValueSets.Count > 0 Then
			While iterValueSets.MoveNext()
				iterValueSet = iterValueSets.Current.SelectChildren(XPathNodeType.Element)
				Dim valueSet As New VolumeValueSet
				valueSet.ReadXml(iterValueSet)
				ValueSets.Add(valueSet)
			End While
		End If

	End Sub

	Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub

	''' <summary>
	''' Only VolumeExercise items are edited here. When Edit returns True, the answer bank entry at
	''' the exercise's index is replaced with the new solution text. Every other case returns False.
	''' </summary>
	Public Overrides Function EditItem(item As Items.Item) As Boolean

		If item Is Nothing Then Return False

		'exercises
		If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then

			Dim exercise As VolumeExercise = TryCast(item, VolumeExercise)
			If exercise IsNot Nothing Then

				Dim edited As Boolean = exercise.Edit()

				If edited = True Then

					AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
					Return True

				End If

				Return False

			End If

			Return False

			'text fields
		Else
			Return False
		End If

	End Function

	Public Overrides Function Clone() As Object

		' MemberwiseClone leaves the copy sharing the value-set collection with the original, so
		' the collection is replaced with a copy before the result is passed to the inherited
		' Clone(copyObj).
		Dim copyObj As Volume = DirectCast(MemberwiseClone(), Volume)
		copyObj._valueSets = DirectCast(ValueSets.Clone, MyCollections.TCollection(Of VolumeValueSet))
		copyObj = DirectCast(Clone(copyObj), Volume)
		Return copyObj

	End Function

#End Region

End Class

End Namespace
