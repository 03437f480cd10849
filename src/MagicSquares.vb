' Builds a worksheet of magic-square exercises from random numbers. GenerateNewData draws a base
' and an increment for each exercise and turns them into a 3x3 or 4x4 value set from fixed
' layouts, retrying to avoid repeats. SetSolutions then has each value set compute its solution
' and apply the clue count. CreateExercises wraps each set in an exercise, and CreateStructure and
' RefreshStructure build, format and measure those exercises. ValueSets and Items are kept in the
' same order, index for index, and Shuffle reorders them together. Settings and value sets go to
' and from XML, and a reopened document rebuilds its exercises from the stored sets without
' drawing new numbers.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath

Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Settings are edited through the property grid, and the exercise data lives in ValueSets. Every
''' rebuild fills ValueSets before it fills Items.
''' </summary>
Public Class MagicSquares
	Inherits ExerciseSet

#Region "Private Variables"

	''' <summary>
	''' Holds one value set per exercise. After CreateExercises, ValueSets(x) pairs with Items(x),
	''' and Shuffle depends on that pairing.
	''' </summary>
	Private _valueSets As New MyCollections.TCollection(Of MagicSquaresValueSet)
	''' <summary>
	''' Selects the generator that GenerateNewData uses. Any value other than ThreeXThree takes the
	''' 4x4 path.
	''' </summary>
	Private _squareSize As MagicSquaresSizeEnumeration = MagicSquaresSizeEnumeration.ThreeXThree
	''' <summary>
	''' Inclusive bounds for the random base. With the defaults 0 to 9, the 3x3 generator adds 4, so
	''' its centre factor runs from 4 to 13.
	''' </summary>
	Private _baseRangeHigh As Integer = 9
	Private _baseRangeLow As Integer = 0
	''' <summary>
	''' Inclusive bounds for the random increment. In a 3x3 square it multiplies every cell and so
	''' sets the spacing between values. In a 4x4 square it only multiplies the base shift.
	''' </summary>
	Private _incrementRangeHigh As Integer = 2
	Private _incrementRangeLow As Integer = 1
	''' <summary>
	''' Clue count that SetSolutions passes to every value set.
	''' </summary>
	Private _hints As Integer = 3
	''' <summary>
	''' Cell size that RefreshStructure passes to every exercise.
	''' </summary>
	Private _cellSize As Integer = 55
	Private _magicNumberLabelText As String = "Magic Number:"

#End Region

#Region "Properties"

	''' <summary>
	''' Returns the live collection itself, so a caller that adds or clears entries changes the
	''' exercise data directly.
	''' </summary>
	Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MagicSquaresValueSet)
		Get
			Return _valueSets
		End Get
	End Property

#Region "Property Grid Properties"

	<Browsable(True)>
	<PropertyValueDisplayedAs("3 x 3", "4 x 4")>
	Public Property SquareSize() As MagicSquaresSizeEnumeration
		Get
			Return _squareSize
		End Get
		Set(Value As MagicSquaresSizeEnumeration)
			_squareSize = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
	Public Property BaseRangeHigh() As Integer
		Get
			Return _baseRangeHigh
		End Get
		Set(Value As Integer)
			_baseRangeHigh = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
	Public Property BaseRangeLow() As Integer
		Get
			Return _baseRangeLow
		End Get
		Set(Value As Integer)
			_baseRangeLow = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
	Public Property IncrementRangeHigh() As Integer
		Get
			Return _incrementRangeHigh
		End Get
		Set(Value As Integer)
			_incrementRangeHigh = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
	Public Property IncrementRangeLow() As Integer
		Get
			Return _incrementRangeLow
		End Get
		Set(Value As Integer)
			_incrementRangeLow = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 8)>
	Public Property Hints() As Integer
		Get
			Return _hints
		End Get
		Set(Value As Integer)
			_hints = Value
		End Set
	End Property

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
	Public Property CellSize() As Integer
		Get
			Return _cellSize
		End Get
		Set(Value As Integer)
			_cellSize = Value
		End Set
	End Property

	<Browsable(True)>
	Public Property MagicNumberLabelText() As String
		Get
			Return _magicNumberLabelText
		End Get
		Set(Value As String)
			_magicNumberLabelText = Value
		End Set
	End Property

	''' <summary>
	''' Adds this set's options under the parent returned by GetInitialProperties, then the base
	''' class appends its closing properties. The tags follow where each value is read. The size and
	''' ranges feed GenerateNewData and are tagged ExerciseSetGenerate. Clues feeds only
	''' SetSolutions and is tagged ExerciseSetUpdate. Cell size and label text feed only
	''' RefreshStructure and are tagged Refresh.
	''' </summary>
	Public Overrides Sub GetProperties(propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim o1 As PropertyEnumerator = Nothing
		Dim p1 As PropertyEnumerator = Nothing
		o1 = MyBase.GetInitialProperties(propGrid)
		p1 = propGrid.AppendProperty(o1, 1, "Square Size", Me, "SquareSize", "")
		p1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		p1.Property.Comment = "Sets the activity task."
		p1 = propGrid.AppendProperty(o1, 1, "Base Range High", Me, "BaseRangeHigh", "")
		p1.Property.Comment = "Sets the high end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
		p1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		p1 = propGrid.AppendProperty(o1, 1, "Base Range Low", Me, "BaseRangeLow", "")
		p1.Property.Comment = "Sets the low end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
		p1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		p1 = propGrid.AppendProperty(o1, 1, "Increment Range High", Me, "IncrementRangeHigh", "")
		p1.Property.Comment = "Sets the high end of the increment range which controls the size and spread of the magic square numbers. Valid values: 1 to 99"
		p1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		p1 = propGrid.AppendProperty(o1, 1, "Increment Range Low", Me, "IncrementRangeLow", "")
		p1.Property.Comment = "Sets the low end of the increment range which controls the size and spread of the magic square numbers. Valid values: 1 to 99"
		p1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		' Clues gets an up-down editor, and the validator on Hints keeps it within 1 to 8.
		p1 = propGrid.AppendProperty(o1, 4, "Clues", Me, "Hints", "")
		p1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		p1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		p1.Property.Comment = "Sets the number of clues. Valid values: 1 to 8"
		p1 = propGrid.AppendProperty(o1, 5, "Cell Size", Me, "CellSize", "")
		p1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		p1.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 100."
		p1.Property.Tag = PropertyTagEnumeration.Refresh
		p1 = propGrid.AppendProperty(o1, 1, "Magic Number Label Text", Me, "MagicNumberLabelText", "")
		p1.Property.Tag = PropertyTagEnumeration.Refresh
		p1.Property.Comment = "Sets the text for the magic number label."
		MyBase.GetFinalProperties(propGrid)
	End Sub

#End Region

#End Region

#Region "Constructor"

	''' <summary>
	''' Defaults to three exercises with no answer bank, no answer lines and no background grid. The
	''' title reuses the display name.
	''' </summary>
	Public Sub New()
		ElementName = "MagicSquares"
		Name = "Magic Squares"
		NumberOfExercises = 3

		Instructions.Text = "Find the magic number."

		Title.Text = Name

		HasAnswerBank = False
		Appearance.HasAnswerLines = False
		Appearance.HasBackgroundGrid = False
	End Sub

#End Region

#Region "Subroutines and Functions"

#Region "Standard Subs"

	''' <summary>
	''' Runs a full rebuild in dependency order. The value sets must exist before solutions and
	''' clues are set, exercises are built from the finished sets, and structure is built from those
	''' exercises before the base class runs its own step.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		SetSolutions()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' No GenerateNewData here, so the value sets read by ReadElement, with their clues, are kept.
	''' Only solutions, exercises and formatting are rebuilt from them.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(width As Integer)
		For Each mValueSet As MagicSquaresValueSet In ValueSets
			mValueSet.CalculateSolution()
		Next
		' RefreshStructure has to come after CreateStructure because it formats and measures the
		' exercises that were just created.
		CreateExercises()
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	''' <summary>
	''' Runs the base refresh first, then reformats every exercise with the current appearance,
	''' numbering, cell size and label text, and measures each one again.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	''' <summary>
	''' Keeps the existing numbers and only recomputes solutions and reapplies the clue count, so
	''' changing Clues leaves the squares as they are.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		SetSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Replaces all value sets with NumberOfExercises new ones. For each exercise it draws a base
	''' and an increment, builds a square and compares it with every set already accepted. A new
	''' square is kept at once and a repeat is retried. On the last attempt (mCount = 1000) a repeat
	''' is kept anyway and counted, so exactly one set is added per exercise and ValueSets(y) is
	''' valid for every y &lt; x.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim mValueSet As MagicSquaresValueSet
		Dim mValues As MyCollections.TCollection(Of MagicSquaresNumber)
		Dim mBase As Integer
		Dim mBaseLow As Integer = BaseRangeLow
		Dim mBaseHigh As Integer = BaseRangeHigh
		Dim mIncrement As Integer
		Dim mIncrementLow As Integer = IncrementRangeLow
		Dim mIncrementHigh As Integer = IncrementRangeHigh
		Dim mCount As Integer
		' Starts as False. For the first exercise the comparison loop does not run, so the first
		' square is never treated as a repeat.
		Dim mIsDuplicate As Boolean
		' Passes each low bound through CheckMinValue together with its high bound before any
		' number is drawn.
		mBaseLow = MyMath.Utilities.CheckMinValue(mBaseLow, mBaseHigh)
		mIncrementLow = MyMath.Utilities.CheckMinValue(mIncrementLow, mIncrementHigh)
		' DuplicateCount restarts at zero, so it counts only the forced repeats from this run.
		ValueSets.Clear()
		DuplicateCount = 0
		For x As Integer = 0 To NumberOfExercises - 1
			mCount = 0
			Do
				' Random.Next excludes its upper bound, which is why 1 is added. For example, low
				' 0 and high 9 draws values from 0 to 9.
				mBase = FormWorkspace.MyRandom.Next(mBaseLow, mBaseHigh + 1)
				mIncrement = FormWorkspace.MyRandom.Next(mIncrementLow, mIncrementHigh + 1)
				If SquareSize = MagicSquaresSizeEnumeration.ThreeXThree Then
					mValues = GetMagicSquareValues3x3(mBase, mIncrement)
				Else
					mValues = GetMagicSquareValues4x4(mBase, mIncrement)
				End If
				' Stops at the first earlier set that IsEqual reports as matching. If none
				' matches, the flag ends as False.
				For y As Integer = 0 To x - 1
					If ValueSets(y).IsEqual(mValues) Then
						mIsDuplicate = True
						Exit For
					Else
						mIsDuplicate = False
					End If
				Next
				' A new set takes the numbers and the current SquareSize, and then the Do loop
				' ends for this exercise.
				If mIsDuplicate = False Then
					mValueSet = New MagicSquaresValueSet
					mValueSet.AddNumbers(mValues)
					mValueSet.SquareSize = SquareSize
					ValueSets.Add(mValueSet)
					Exit Do
				Else
					' After 1000 rejected attempts the repeated square is accepted and counted.
					' The increment below then makes mCount 1001, which ends the loop.
					If mCount = 1000 Then
						mValueSet = New MagicSquaresValueSet
						mValueSet.AddNumbers(mValues)
						mValueSet.SquareSize = SquareSize
						ValueSets.Add(mValueSet)
						DuplicateCount = DuplicateCount + 1
					End If
				End If
				mCount = mCount + 1
			Loop While mCount <= 1000
		Next
		' Any forced repeat turns on ShowDuplicates.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Builds nine numbers from one of eight 3x3 layouts chosen at random. Each cell is (base + k)
	''' * increment for k from -4 to 4, so the shifted base is the centre factor. In Case 0 the
	''' offsets in each row, column and diagonal add to 0. Example: base 0 and increment 1 give Case
	''' 0 as 7 2 3 / 0 4 8 / 5 6 1, where every line sums to 12, three times the centre value.
	''' </summary>
	Private Function GetMagicSquareValues3x3(ByVal base As Integer, ByVal increment As Integer) As MyCollections.TCollection(Of MagicSquaresNumber)
		Dim mValues As New MyCollections.TCollection(Of MagicSquaresNumber)
		Dim mValue As MagicSquaresNumber
		For x As Integer = 0 To 8
			mValue = New MagicSquaresNumber
			mValues.Add(mValue)
		Next
		base = base + 4 'centers number around center numer
		' Next(8) returns a value from 0 to 7, one for each Case, so every cell is always
		' assigned.
		Select Case FormWorkspace.MyRandom.Next(8)
			Case 0
				mValues(0).Value = (base + 3) * increment
				mValues(1).Value = (base - 2) * increment
				mValues(2).Value = (base - 1) * increment
				mValues(3).Value = (base - 4) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base + 4) * increment
				mValues(6).Value = (base + 1) * increment
				mValues(7).Value = (base + 2) * increment
				mValues(8).Value = (base - 3) * increment
			Case 1
				mValues(0).Value = (base - 3) * increment
				mValues(1).Value = (base + 2) * increment
				mValues(2).Value = (base + 1) * increment
				mValues(3).Value = (base + 4) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base - 4) * increment
				mValues(6).Value = (base - 1) * increment
				mValues(7).Value = (base - 2) * increment
				mValues(8).Value = (base + 3) * increment
			Case 2
				mValues(0).Value = (base - 1) * increment
				mValues(1).Value = (base + 4) * increment
				mValues(2).Value = (base - 3) * increment
				mValues(3).Value = (base - 2) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base + 2) * increment
				mValues(6).Value = (base + 3) * increment
				mValues(7).Value = (base - 4) * increment
				mValues(8).Value = (base + 1) * increment
			Case 3
				mValues(0).Value = (base + 1) * increment
				mValues(1).Value = (base - 4) * increment
				mValues(2).Value = (base + 3) * increment
				mValues(3).Value = (base + 2) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base - 2) * increment
				mValues(6).Value = (base - 3) * increment
				mValues(7).Value = (base + 4) * increment
				mValues(8).Value = (base - 1) * increment
			Case 4
				mValues(0).Value = (base + 1) * increment
				mValues(1).Value = (base + 2) * increment
				mValues(2).Value = (base - 3) * increment
				mValues(3).Value = (base - 4) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base + 4) * increment
				mValues(6).Value = (base + 3) * increment
				mValues(7).Value = (base - 2) * increment
				mValues(8).Value = (base - 1) * increment
			Case 5
				mValues(0).Value = (base - 3) * increment
				mValues(1).Value = (base + 4) * increment
				mValues(2).Value = (base - 1) * increment
				mValues(3).Value = (base + 2) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base - 2) * increment
				mValues(6).Value = (base + 1) * increment
				mValues(7).Value = (base - 4) * increment
				mValues(8).Value = (base + 3) * increment
			Case 6
				mValues(0).Value = (base - 1) * increment
				mValues(1).Value = (base - 2) * increment
				mValues(2).Value = (base + 3) * increment
				mValues(3).Value = (base + 4) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base - 4) * increment
				mValues(6).Value = (base - 3) * increment
				mValues(7).Value = (base + 2) * increment
				mValues(8).Value = (base + 1) * increment
			Case 7
				mValues(0).Value = (base + 3) * increment
				mValues(1).Value = (base - 4) * increment
				mValues(2).Value = (base + 1) * increment
				mValues(3).Value = (base - 2) * increment
				mValues(4).Value = base * increment
				mValues(5).Value = (base + 2) * increment
				mValues(6).Value = (base - 1) * increment
				mValues(7).Value = (base + 4) * increment
				mValues(8).Value = (base - 3) * increment
		End Select
		Return mValues
	End Function

	''' <summary>
	''' Builds sixteen numbers from one of ten fixed 4x4 layouts, each placing the offsets 0 to 15.
	''' Every cell is offset + base * increment. Only the shift depends on the settings, so
	''' consecutive offsets always differ by 1 whatever the increment is. Example: choice 0 with
	''' base 2 and increment 3 adds 6 to every offset, so its first row 0 7 9 14 becomes 6 13 15 20,
	''' which sums to 54 (30 + 4 * 6).
	''' </summary>
	Private Function GetMagicSquareValues4x4(ByVal base As Integer, ByVal increment As Integer) As MyCollections.TCollection(Of MagicSquaresNumber)
		Dim mValues As New MyCollections.TCollection(Of MagicSquaresNumber)
		Dim mValue As MagicSquaresNumber
		Dim mChoice As Integer
		For x As Integer = 0 To 15
			mValue = New MagicSquaresNumber
			mValues.Add(mValue)
		Next
		' Next(10) returns a value from 0 to 9, one for each of the ten branches.
		mChoice = FormWorkspace.MyRandom.Next(10)
		If mChoice = 0 Then
			mValues(0).Value = 0 + (base * increment)
			' Multiplication binds tighter than addition, so these lines compute the same thing as
			' the parenthesised line above.
			mValues(1).Value = 7 + base * increment
			mValues(2).Value = 9 + base * increment
			mValues(3).Value = 14 + base * increment
			mValues(4).Value = 11 + base * increment
			mValues(5).Value = 12 + base * increment
			mValues(6).Value = 2 + base * increment
			mValues(7).Value = 5 + base * increment
			mValues(8).Value = 6 + base * increment
			mValues(9).Value = 1 + base * increment
			mValues(10).Value = 15 + base * increment
			mValues(11).Value = 8 + base * increment
			mValues(12).Value = 13 + base * increment
			mValues(13).Value = 10 + base * increment
			mValues(14).Value = 4 + base * increment
			mValues(15).Value = 3 + base * increment
		ElseIf mChoice = 1 Then
			mValues(0).Value = 2 + base * increment
			mValues(1).Value = 5 + base * increment
			mValues(2).Value = 8 + base * increment
			mValues(3).Value = 15 + base * increment
			mValues(4).Value = 12 + base * increment
			mValues(5).Value = 11 + base * increment
			mValues(6).Value = 6 + base * increment
			mValues(7).Value = 1 + base * increment
			mValues(8).Value = 7 + base * increment
			mValues(9).Value = 0 + base * increment
			mValues(10).Value = 13 + base * increment
			mValues(11).Value = 10 + base * increment
			mValues(12).Value = 9 + base * increment
			mValues(13).Value = 14 + base * increment
			mValues(14).Value = 3 + base * increment
			mValues(15).Value = 4 + base * increment
		ElseIf mChoice = 2 Then
			mValues(0).Value = 3 + base * increment
			mValues(1).Value = 13 + base * increment
			mValues(2).Value = 6 + base * increment
			mValues(3).Value = 8 + base * increment
			mValues(4).Value = 14 + base * increment
			mValues(5).Value = 0 + base * increment
			mValues(6).Value = 11 + base * increment
			mValues(7).Value = 5 + base * increment
			mValues(8).Value = 9 + base * increment
			mValues(9).Value = 7 + base * increment
			mValues(10).Value = 12 + base * increment
			mValues(11).Value = 2 + base * increment
			mValues(12).Value = 4 + base * increment
			mValues(13).Value = 10 + base * increment
			mValues(14).Value = 1 + base * increment
			mValues(15).Value = 15 + base * increment
		ElseIf mChoice = 3 Then
			mValues(0).Value = 5 + base * increment
			mValues(1).Value = 2 + base * increment
			mValues(2).Value = 15 + base * increment
			mValues(3).Value = 8 + base * increment
			mValues(4).Value = 14 + base * increment
			mValues(5).Value = 9 + base * increment
			mValues(6).Value = 4 + base * increment
			mValues(7).Value = 3 + base * increment
			mValues(8).Value = 0 + base * increment
			mValues(9).Value = 7 + base * increment
			mValues(10).Value = 10 + base * increment
			mValues(11).Value = 13 + base * increment
			mValues(12).Value = 11 + base * increment
			mValues(13).Value = 12 + base * increment
			mValues(14).Value = 1 + base * increment
			mValues(15).Value = 6 + base * increment
		ElseIf mChoice = 4 Then
			mValues(0).Value = 15 + base * increment
			mValues(1).Value = 6 + base * increment
			mValues(2).Value = 8 + base * increment
			mValues(3).Value = 1 + base * increment
			mValues(4).Value = 9 + base * increment
			mValues(5).Value = 0 + base * increment
			mValues(6).Value = 14 + base * increment
			mValues(7).Value = 7 + base * increment
			mValues(8).Value = 4 + base * increment
			mValues(9).Value = 13 + base * increment
			mValues(10).Value = 3 + base * increment
			mValues(11).Value = 10 + base * increment
			mValues(12).Value = 2 + base * increment
			mValues(13).Value = 11 + base * increment
			mValues(14).Value = 5 + base * increment
			mValues(15).Value = 12 + base * increment
		ElseIf mChoice = 5 Then
			mValues(0).Value = 6 + base * increment
			mValues(1).Value = 12 + base * increment
			mValues(2).Value = 11 + base * increment
			mValues(3).Value = 1 + base * increment
			mValues(4).Value = 3 + base * increment
			mValues(5).Value = 9 + base * increment
			mValues(6).Value = 14 + base * increment
			mValues(7).Value = 4 + base * increment
			mValues(8).Value = 13 + base * increment
			mValues(9).Value = 7 + base * increment
			mValues(10).Value = 0 + base * increment
			mValues(11).Value = 10 + base * increment
			mValues(12).Value = 8 + base * increment
			mValues(13).Value = 2 + base * increment
			mValues(14).Value = 5 + base * increment
			mValues(15).Value = 15 + base * increment
		ElseIf mChoice = 6 Then
			mValues(0).Value = 8 + base * increment
			mValues(1).Value = 1 + base * increment
			mValues(2).Value = 15 + base * increment
			mValues(3).Value = 6 + base * increment
			mValues(4).Value = 14 + base * increment
			mValues(5).Value = 7 + base * increment
			mValues(6).Value = 9 + base * increment
			mValues(7).Value = 0 + base * increment
			mValues(8).Value = 3 + base * increment
			mValues(9).Value = 10 + base * increment
			mValues(10).Value = 4 + base * increment
			mValues(11).Value = 13 + base * increment
			mValues(12).Value = 5 + base * increment
			mValues(13).Value = 12 + base * increment
			mValues(14).Value = 2 + base * increment
			mValues(15).Value = 11 + base * increment
		ElseIf mChoice = 7 Then
			mValues(0).Value = 13 + base * increment
			mValues(1).Value = 1 + base * increment
			mValues(2).Value = 10 + base * increment
			mValues(3).Value = 6 + base * increment
			mValues(4).Value = 14 + base * increment
			mValues(5).Value = 2 + base * increment
			mValues(6).Value = 9 + base * increment
			mValues(7).Value = 5 + base * increment
			mValues(8).Value = 0 + base * increment
			mValues(9).Value = 12 + base * increment
			mValues(10).Value = 7 + base * increment
			mValues(11).Value = 11 + base * increment
			mValues(12).Value = 3 + base * increment
			mValues(13).Value = 15 + base * increment
			mValues(14).Value = 4 + base * increment
			mValues(15).Value = 8 + base * increment
		ElseIf mChoice = 8 Then
			mValues(0).Value = 7 + base * increment
			mValues(1).Value = 10 + base * increment
			mValues(2).Value = 12 + base * increment
			mValues(3).Value = 1 + base * increment
			mValues(4).Value = 0 + base * increment
			mValues(5).Value = 13 + base * increment
			mValues(6).Value = 11 + base * increment
			mValues(7).Value = 6 + base * increment
			mValues(8).Value = 9 + base * increment
			mValues(9).Value = 4 + base * increment
			mValues(10).Value = 2 + base * increment
			mValues(11).Value = 15 + base * increment
			mValues(12).Value = 14 + base * increment
			mValues(13).Value = 3 + base * increment
			mValues(14).Value = 5 + base * increment
			mValues(15).Value = 8 + base * increment
		ElseIf mChoice = 9 Then
			mValues(0).Value = 9 + base * increment
			mValues(1).Value = 10 + base * increment
			mValues(2).Value = 4 + base * increment
			mValues(3).Value = 7 + base * increment
			mValues(4).Value = 14 + base * increment
			mValues(5).Value = 1 + base * increment
			mValues(6).Value = 15 + base * increment
			mValues(7).Value = 0 + base * increment
			mValues(8).Value = 5 + base * increment
			mValues(9).Value = 6 + base * increment
			mValues(10).Value = 8 + base * increment
			mValues(11).Value = 11 + base * increment
			mValues(12).Value = 2 + base * increment
			mValues(13).Value = 13 + base * increment
			mValues(14).Value = 3 + base * increment
			mValues(15).Value = 12 + base * increment
		End If
		Return mValues
	End Function

	''' <summary>
	''' For every set, recomputes the solution and then applies the current clue count. Both full
	''' generation and update call it.
	''' </summary>
	Private Sub SetSolutions()
		For Each mValueSet As MagicSquaresValueSet In ValueSets
			mValueSet.CalculateSolution()
			mValueSet.SetHints(Hints)
		Next
	End Sub

	''' <summary>
	''' Discards all current items and wraps each value set in a new exercise whose ExerciseIndex is
	''' its position, so item x starts out paired with ValueSets(x).
	''' </summary>
	Sub CreateExercises()
		Dim mExercise As MagicSquaresExercise
		Items.Clear()
		For x As Integer = 0 To ValueSets.Count - 1
			mExercise = New MagicSquaresExercise(ValueSets(x))
			mExercise.ExerciseIndex = x
			Items.Add(mExercise)
		Next
	End Sub

	''' <summary>
	''' Builds the structure of every item, so it must run after CreateExercises has refilled Items.
	''' </summary>
	Sub CreateStructure()
		For Each mItem As Exercise In Items
			mItem.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Works in two passes. All exercises are formatted and numbered first, and then all are
	''' measured, so no dimension is calculated until every exercise has its current format. The For
	''' Each casts each item to MagicSquaresExercise, so Items must hold only that type.
	''' </summary>
	Sub RefreshStructure()
		For Each mItem As MagicSquaresExercise In Items
			mItem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize, MagicNumberLabelText)
			mItem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next
		For Each mItem As MagicSquaresExercise In Items
			mItem.CalculateDimensions()
		Next
	End Sub

	''' <summary>
	''' Reorders the value sets and the items with the same scrambled index list, which keeps each
	''' exercise beside its value set. Both are copied out first because the originals are read by
	''' index while the new order is built. ExerciseIndex on each item is not changed.
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim mValueSets As New MyCollections.TCollection(Of MagicSquaresValueSet)
		Dim mExercises As New ItemCollection
		' Each index in this list is used on both collections, so Items needs at least
		' ValueSets.Count entries here.
		Dim mRandomIntegers As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
		For x As Integer = 0 To ValueSets.Count - 1
			mValueSets.Add(ValueSets(mRandomIntegers(x)))
			mExercises.Add(Items(mRandomIntegers(x)))
		Next
		ValueSets.Clear()
		Items.Clear()
		For Each mValueSet As MagicSquaresValueSet In mValueSets
			ValueSets.Add(mValueSet)
		Next
		For Each mExercise As Exercise In mExercises
			Items.Add(mExercise)
		Next
	End Sub

#End Region

#Region "Read/Write Subs"

	''' <summary>
	''' Writes one element that holds the General properties, the base class content, and a
	''' ValueSets child with one entry per value set. ReadElement reads back this same layout.
	''' </summary>
	Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each mValueSet As MagicSquaresValueSet In ValueSets
			writer = mValueSet.WriteXml(writer)
		Next
		' The first end tag closes ValueSets and the second closes the outer element opened above.
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Saves the same General properties and the base options, but no value sets.
	''' </summary>
	Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		Return writer
	End Function

	''' <summary>
	''' Mirrors WriteElement. It reads the settings and the base content, then finds the first
	''' ValueSets element (or the current node itself if it has that name) and turns each of its
	''' element children into a value set. New sets are appended to ValueSets, and SetupAfterOpen
	''' later rebuilds solutions, exercises and layout from them. A null iterator leaves everything
	''' unchanged.
	''' </summary>
	Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
		Dim mIterator As XPathNodeIterator
		If iterator Is Nothing = False Then
			XmlUtilities.ReadProperties(iterator, Me, "General", False)
			MyBase.ReadElement(iterator)

			mIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			mIterator.MoveNext()
			mIterator = mIterator.Current.SelectChildren(XPathNodeType.Element)
			If mIterator.Count > 0 Then
				Do While mIterator.MoveNext()
					Dim mValueSet As New MagicSquaresValueSet
					' Each value set reads from the element children of its own entry, not from
					' the entry node itself.
					Dim mChildIterator As XPathNodeIterator = mIterator.Current.SelectChildren(XPathNodeType.Element)
					mValueSet.ReadXml(mChildIterator)
					ValueSets.Add(mValueSet)
				Loop
			End If
		End If
	End Sub

	''' <summary>
	''' Reads back what WriteOptions saved. A null iterator is ignored.
	''' </summary>
	Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
		If iterator Is Nothing = False Then
			XmlUtilities.ReadProperties(iterator, Me, "General", False)
			MyBase.ReadOptions(iterator)
		End If
	End Sub

#End Region

#Region "Miscellaneous Functions"

	''' <summary>
	''' Returns True only when the item is an Exercise-type MagicSquaresExercise whose Edit returns
	''' True. In that case the answer bank entry at the exercise's ExerciseIndex is replaced with
	''' its string solution. A null item, any other type, or an Edit that returns False all give
	''' False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean
		Dim mExercise As MagicSquaresExercise
		If item Is Nothing = False Then
			If item.ItemType = ItemTypeEnumeration.Exercise Then
				mExercise = TryCast(item, MagicSquaresExercise)
				If mExercise Is Nothing = False Then
					If mExercise.Edit = True Then
						AnswerBank.ChangeAnswerBank(mExercise.ExerciseIndex, mExercise.AcquireStringSolution())
						Return True
					Else
						Return False
					End If
				End If
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' MemberwiseClone copies fields by reference, so the copy's value set field is replaced with
	''' the result of ValueSets.Clone before the copy is passed to the base class Clone.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim x As MagicSquares = MemberwiseClone()
		x._valueSets = ValueSets.Clone()
		x = MyBase.Clone(x)
		Return x
	End Function

#End Region

#End Region

End Class
