' Builds Secret Trails puzzle sets. Options edited in the property grid drive GenerateNewData,
' which fills ValueSets with random values, a trail from a fixed list and a calculated solution
' for each exercise. CreateExercises wraps each value set in a SecretTrailsExercise in Items,
' CreateStructure loads the values into each exercise, and RefreshStructure applies fonts, colors
' and cell size before sizing. ValueSets and Items stay index-aligned: Shuffle reorders both with
' one permutation, and SetupAfterOpen rebuilds Items from the value sets that ReadElement loaded.
' WriteOptions and ReadOptions carry the options alone, while WriteElement and ReadElement also
' carry the value sets.
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.DocData

Namespace Puzzles

Public Class SecretTrails
	Inherits ExerciseSet

#Region " Public Properties "

	''' <summary>
	''' Generated or loaded puzzle data, one entry per exercise; Items is rebuilt from it in order,
	''' so index i here matches exercise i.
	''' </summary>
	Private _valueSets As New TCollection(Of SecretTrailsValueSet)
	Public ReadOnly Property ValueSets() As TCollection(Of SecretTrailsValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	Private _operation As SecretTrailsOperationEnumeration = SecretTrailsOperationEnumeration.Addition
	<Browsable(True), PropertyValueDisplayedAs(New String() {"Addition", "Subtraction"})>
	Public Property Operation() As SecretTrailsOperationEnumeration
		Get
			Return _operation
		End Get
		Set(ByVal value As SecretTrailsOperationEnumeration)
			_operation = value
		End Set
	End Property

	Private _trailSize As SecretTrailsTrailSizeEnumeration = SecretTrailsTrailSizeEnumeration.ThreeXThree
	<Browsable(True), PropertyValueDisplayedAs(New String() {"3 x 3", "4 x 4"})>
	Public Property TrailSize() As SecretTrailsTrailSizeEnumeration
		Get
			Return _trailSize
		End Get
		Set(ByVal value As SecretTrailsTrailSizeEnumeration)
			_trailSize = value
		End Set
	End Property

	Private _rangeHigh As Integer = 10
	''' <summary>
	''' These validator bounds match the range text shown in the grid comment built in
	''' GetProperties.
	''' </summary>
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
	Public Property RangeHigh() As Integer
		Get
			Return _rangeHigh
		End Get
		Set(ByVal value As Integer)
			_rangeHigh = value
		End Set
	End Property

	Private _rangeLow As Integer = 1
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
	Public Property RangeLow() As Integer
		Get
			Return _rangeLow
		End Get
		Set(ByVal value As Integer)
			_rangeLow = value
		End Set
	End Property

	Private _decimalPlaces As String = 0
	<Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))>
	Public Property DecimalPlaces() As String
		Get
			Return _decimalPlaces
		End Get
		Set(ByVal value As String)
			_decimalPlaces = value
		End Set
	End Property

	''' <summary>
	''' Only RefreshStructure reads CellSize and GenerateNewData never does, which is why its grid
	''' entry is tagged Refresh rather than ExerciseSetGenerate.
	''' </summary>
	Private _cellSize As Integer = 40
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
	Public Property CellSize() As Integer
		Get
			Return _cellSize
		End Get
		Set(ByVal value As Integer)
			_cellSize = value
		End Set
	End Property

#End Region


#Region " Public Methods "

	''' <summary>
	''' Appends this set's own options after the base properties from GetInitialProperties and
	''' finishes with GetFinalProperties. Each entry binds by property name string, so these names
	''' must match the public properties above. Entries tagged ExerciseSetGenerate are the options
	''' that GenerateNewData reads.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		'Read the base properties.
		Dim dummy As PropertyEnumerator = Nothing
		Dim enumerator As PropertyEnumerator = GetInitialProperties(propGrid)

		dummy = propGrid.AppendProperty(enumerator, 3, "Operation", Me, "Operation", "")
		dummy.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		dummy.Property.Value.Look = New PropertyRadioButtonLook
		' One row per radio option, so Operation with Addition and Subtraction gets two rows.
		dummy.Property.HeightMultiplier = dummy.Property.Value.GetDisplayedValues.Length
		dummy.Property.Comment = "Sets the operation for the secret trails."
		dummy.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		dummy = propGrid.AppendProperty(enumerator, 3, "Trail Size", Me, "TrailSize", "")
		dummy.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		dummy.Property.Value.Look = New PropertyRadioButtonLook
		dummy.Property.HeightMultiplier = dummy.Property.Value.GetDisplayedValues.Length
		dummy.Property.Comment = "Sets the size of the secret trails."
		dummy.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' Built from the same -999 and 999 bounds as the RangeHigh and RangeLow validators,
		' formatted with the current culture's number style.
		Dim range As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		dummy = propGrid.AppendProperty(enumerator, 1, "Range High", Me, "RangeHigh", "")
		dummy.Property.Comment = "Sets the high end of the value range. Valid values: " & range
		dummy.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		dummy = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, "RangeLow", "")
		dummy.Property.Comment = "Sets the low end of the value range. Valid values: " & range
		dummy.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		dummy = propGrid.AppendProperty(enumerator, 8001, "Decimals", Me, "DecimalPlaces", "")
		dummy.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		dummy.Property.Comment = "Sets the number of decimal places."

		dummy = propGrid.AppendProperty(enumerator, 5, "Cell Size", Me, "CellSize", "")
		dummy.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		dummy.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
		' A new cell size only changes layout in RefreshStructure, so this option asks for a
		' refresh instead of new data.
		dummy.Property.Tag = PropertyTagEnumeration.Refresh

		Me.GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' Defaults for a new set: three exercises, no answer bank, and no answer lines or background
	''' grid.
	''' </summary>
	Sub New()
		Me.ElementName = "Puzzles.SecretTrails"
		Me.Name = "Secret Trails"
		Me.NumberOfExercises = 3

		Me.Instructions.Text = "Find the secret trail."
		Me.Title.Text = Me.Name

		Me.HasAnswerBank = False

		Me.Appearance.HasAnswerLines = False
		Me.Appearance.HasBackgroundGrid = False

	End Sub

	''' <summary>
	''' Removes all value sets.
	''' Creates new values set(s).
	''' Creates new exercise(s).
	''' Creates new exercise item(s).
	''' </summary>
	''' <remarks>New values sets may not be created for some exercises when duplicates are supressed.</remarks>
	Public Overrides Sub ExerciseSetGenerate()
		' Order matters: exercises are built from the freshly generated ValueSets, and structures
		' can only be created once Items holds those exercises.
		Me.GenerateNewData()
		CreateExercises()

		Me.CreateStructure()

		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Does not remove existing value sets.
	''' Creates new exercise(s) from the existing value sets.
	''' Creates new exercise item(s).
	''' </summary>
	''' <param name="width">The width of items.</param>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		' No new data here: exercises come from the ValueSets already read by ReadElement, then
		' are filled, formatted and sized before the base setup runs.
		CreateExercises()

		Me.CreateStructure()

		Me.RefreshStructure()

		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Refresh()
		MyBase.Refresh()

		' Runs after the base refresh and reapplies the current appearance and CellSize, then
		' recomputes exercise sizes.
		Me.RefreshStructure()
	End Sub

	Public Overrides Sub ExerciseSetUpdate()
		' Brings format and dimensions up to date before the base update runs.
		Me.RefreshStructure()

		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Removes all value sets.
	''' Creates new values set(s).
	''' </summary>
	'''<remarks>
	''' New values sets may not be created for some exercises when duplicates are supressed.
	''' Does not remove math items.
	'''</remarks>
	Public Overrides Sub GenerateNewData()
		Dim valueSet As SecretTrailsValueSet
		Dim attempt As Integer
		Dim value As Decimal

		Dim low As Integer = RangeLow
		Dim high As Integer = RangeHigh
		' Low is passed through Utilities.CheckMinValue together with high before any value is
		' drawn, and the result bounds every draw below.
		low = Utilities.CheckMinValue(low, high)

		' Holds 100 multipliers built from DecimalPlaces; each value picks one entry at random
		' through GetRandomCounter100.
		Dim multipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Me.DecimalPlaces, 100)

		Dim numbers As Integer

		' Values per set: 10 for a 3 x 3 trail and 17 for 4 x 4. Any other TrailSize leaves
		' numbers at 0, so the sets get no values.
		Select Case TrailSize
			Case SecretTrailsTrailSizeEnumeration.ThreeXThree
				numbers = 10
			Case SecretTrailsTrailSizeEnumeration.FourXFour
				numbers = 17
		End Select

		' Clearing first means IsDuplicate only compares against sets made during this run.
		Me.ValueSets.Clear()
		Me.DuplicateCount = 0

		' Every exercise receives exactly one set: either the first non-duplicate, or the
		' duplicate drawn on attempt 1000 after 1000 rejected ones.
		For valueSetIndex As Integer = 0 To Me.NumberOfExercises - 1
			attempt = 0

			Do
				'Create the value set.
				valueSet = New SecretTrailsValueSet

				For numberIndex As Integer = 0 To numbers - 1
					'Acquire the next value.
					value = CDec(FormWorkspace.MyRandom.Next(low, high + 1))
					' An integer drawn with high + 1 as the upper bound passed to Next, then
					' scaled by a random multiplier; for example, a draw of 7 with a picked
					' multiplier of 0.1 gives 0.7.
					value = value * multipliers(Utilities.GetRandomCounter100())
					valueSet.Values.Add(value)
				Next

				'Add the operator.
				valueSet.Operation = Me.Operation

				'Add the trail size.
				valueSet.TrailSize = Me.TrailSize

				'Add the trail.
				If TrailSize = SecretTrailsTrailSizeEnumeration.ThreeXThree Then
					' The trail list is chosen by size; the 4 x 4 branch also takes any TrailSize
					' other than ThreeXThree.
					valueSet.AddTrail(GetTrailArray3x3())
				Else
					valueSet.AddTrail(GetTrailArray4x4())
				End If

				' The solution must exist before the duplicate check, because that check compares
				' solutions only.
				valueSet.CalculateSolution()

				'Add the value set.
				If IsDuplicate(valueSet) = False Then
					ValueSets.Add(valueSet)
					Exit Do
				Else
					' Attempts 0 to 999 discard a duplicate and retry. On attempt 1000 the
					' duplicate is kept and counted, and the increment to 1001 ends the loop at
					' the next check.
					If attempt = 1000 Then
						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If
				End If

				attempt += 1
				If attempt > 1000 Then Exit Do
			Loop
		Next

		' ShowDuplicates is only ever set to True here, never reset to False.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Two sets count as duplicates when their Solution values are equal, whatever their values or
	''' trails. It scans every set added so far in this run.
	''' </summary>
	Private Function IsDuplicate(ByVal valueSet As SecretTrailsValueSet) As Boolean
		For valueSetIndex As Integer = 0 To ValueSets.Count - 1
			If ValueSets(valueSetIndex).Solution = valueSet.Solution Then
				Return True
			End If
		Next

		Return False
	End Function

	'No guarantee on what element is first/last, dependent on secret trail options.
	Private Shared Function GetTrailArray3x3() As Integer()
		' Picks one of 32 fixed index sequences. A random result outside 0 to 31 falls to Case
		' Else and yields Nothing, which AddTrail then receives. As written, each list starts at
		' 0, 3 or 6 and ends at 11.
		Dim listSize As Integer = 32

		Select Case Utilities.GetRandomInteger(0, listSize)
			Case 0
				Dim result() As Integer = {0, 3, 6, 7, 8, 11}
				Return result
			Case 1
				Dim result() As Integer = {0, 1, 2, 5, 8, 11}
				Return result
			Case 2
				Dim result() As Integer = {0, 1, 4, 5, 8, 11}
				Return result
			Case 3
				Dim result() As Integer = {0, 3, 4, 7, 8, 11}
				Return result
			Case 4
				Dim result() As Integer = {0, 1, 2, 5, 4, 7, 8, 11}
				Return result
			Case 5
				Dim result() As Integer = {0, 3, 4, 1, 2, 5, 8, 11}
				Return result
			Case 6
				Dim result() As Integer = {0, 3, 4, 5, 8, 11}
				Return result
			Case 7
				Dim result() As Integer = {0, 1, 4, 7, 8, 11}
				Return result
			Case 8
				Dim result() As Integer = {6, 3, 4, 5, 8, 11}
				Return result
			Case 9
				Dim result() As Integer = {6, 7, 4, 5, 8, 11}
				Return result
			Case 10
				Dim result() As Integer = {6, 3, 4, 7, 8, 11}
				Return result
			Case 11
				Dim result() As Integer = {6, 7, 8, 11}
				Return result
			Case 12
				Dim result() As Integer = {6, 3, 0, 1, 2, 5, 8, 11}
				Return result
			Case 13
				Dim result() As Integer = {6, 3, 0, 1, 4, 7, 8, 11}
				Return result
			Case 14
				Dim result() As Integer = {6, 3, 4, 1, 2, 5, 8, 11}
				Return result
			Case 15
				Dim result() As Integer = {6, 3, 0, 1, 4, 5, 8, 11}
				Return result
			Case 16
				Dim result() As Integer = {3, 0, 1, 2, 5, 8, 11}
				Return result
			Case 17
				Dim result() As Integer = {3, 4, 7, 8, 11}
				Return result
			Case 18
				Dim result() As Integer = {3, 6, 7, 8, 11}
				Return result
			Case 19
				Dim result() As Integer = {3, 4, 5, 8, 11}
				Return result
			Case 20
				Dim result() As Integer = {3, 4, 1, 2, 5, 8, 11}
				Return result
			Case 21
				Dim result() As Integer = {3, 6, 7, 4, 5, 8, 11}
				Return result
			Case 22
				Dim result() As Integer = {3, 0, 1, 4, 7, 8, 11}
				Return result
			Case 23
				Dim result() As Integer = {3, 6, 7, 4, 5, 8, 11}
				Return result
			Case 24
				Dim result() As Integer = {3, 0, 1, 2, 5, 8, 11}
				Return result
			Case 25
				Dim result() As Integer = {3, 4, 7, 8, 11}
				Return result
			Case 26
				Dim result() As Integer = {3, 6, 7, 8, 11}
				Return result
			Case 27
				Dim result() As Integer = {3, 4, 5, 8, 11}
				Return result
			Case 28
				Dim result() As Integer = {3, 4, 1, 2, 5, 8, 11}
				Return result
			Case 29
				Dim result() As Integer = {3, 6, 7, 4, 5, 8, 11}
				Return result
			Case 30
				Dim result() As Integer = {3, 0, 1, 4, 7, 8, 11}
				Return result
			Case 31
				Dim result() As Integer = {3, 6, 7, 4, 5, 8, 11}
				Return result
			Case Else
				Return Nothing
		End Select
	End Function

	'No guarantee on what element is first/last, dependent on secret trail options.
	Private Shared Function GetTrailArray4x4() As Integer()
		' Same selection scheme as the 3 x 3 version with 32 sequences; as written, each list
		' starts at 0, 4, 8 or 12 and ends at 19.
		Dim listSize As Integer = 32

		Select Case Utilities.GetRandomInteger(0, listSize)
			Case 0
				Dim result() As Integer = {8, 4, 5, 6, 2, 3, 7, 11, 15, 19}
				Return result
			Case 1
				Dim result() As Integer = {8, 12, 13, 9, 5, 6, 10, 14, 15, 19}
				Return result
			Case 2
				Dim result() As Integer = {8, 9, 13, 14, 10, 11, 15, 19}
				Return result
			Case 3
				Dim result() As Integer = {8, 4, 5, 9, 13, 14, 10, 11, 15, 19}
				Return result
			Case 4
				Dim result() As Integer = {8, 4, 0, 1, 2, 3, 7, 11, 15, 19}
				Return result
			Case 5
				Dim result() As Integer = {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
				Return result
			Case 6
				Dim result() As Integer = {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
				Return result
			Case 7
				Dim result() As Integer = {8, 9, 10, 6, 2, 3, 7, 11, 15, 19}
				Return result
			Case 8
				Dim result() As Integer = {0, 4, 5, 9, 10, 14, 15, 19}
				Return result
			Case 9
				Dim result() As Integer = {0, 1, 2, 6, 10, 14, 15, 19}
				Return result
			Case 10
				Dim result() As Integer = {0, 4, 8, 12, 13, 9, 10, 11, 15, 19}
				Return result
			Case 11
				Dim result() As Integer = {0, 4, 8, 12, 13, 14, 15, 19}
				Return result
			Case 12
				Dim result() As Integer = {0, 1, 2, 3, 7, 6, 10, 14, 15, 19}
				Return result
			Case 13
				Dim result() As Integer = {0, 4, 8, 9, 5, 6, 10, 14, 15, 19}
				Return result
			Case 14
				Dim result() As Integer = {0, 1, 5, 9, 10, 11, 15, 19}
				Return result
			Case 15
				Dim result() As Integer = {0, 1, 2, 6, 10, 14, 15, 19}
				Return result
			Case 16
				Dim result() As Integer = {4, 5, 6, 10, 9, 13, 14, 15, 19}
				Return result
			Case 17
				Dim result() As Integer = {4, 0, 1, 5, 9, 10, 11, 15, 19}
				Return result
			Case 18
				Dim result() As Integer = {4, 8, 9, 10, 14, 15, 19}
				Return result
			Case 19
				Dim result() As Integer = {4, 5, 6, 10, 14, 15, 19}
				Return result
			Case 20
				Dim result() As Integer = {4, 8, 12, 13, 14, 10, 11, 15, 19}
				Return result
			Case 21
				Dim result() As Integer = {4, 5, 6, 2, 3, 7, 11, 15, 19}
				Return result
			Case 22
				Dim result() As Integer = {4, 8, 9, 5, 6, 10, 11, 15, 19}
				Return result
			Case 23
				Dim result() As Integer = {4, 0, 1, 5, 9, 13, 14, 10, 11, 15, 19}
				Return result
			Case 24
				Dim result() As Integer = {12, 13, 9, 5, 6, 7, 11, 15, 19}
				Return result
			Case 25
				Dim result() As Integer = {12, 8, 4, 5, 1, 2, 6, 7, 11, 15, 19}
				Return result
			Case 26
				Dim result() As Integer = {12, 8, 9, 10, 11, 15, 19}
				Return result
			Case 27
				Dim result() As Integer = {12, 13, 9, 10, 14, 15, 19}
				Return result
			Case 28
				Dim result() As Integer = {12, 8, 9, 10, 6, 7, 11, 15, 19}
				Return result
			Case 29
				Dim result() As Integer = {12, 8, 4, 5, 9, 10, 14, 15, 19}
				Return result
			Case 30
				Dim result() As Integer = {12, 13, 14, 10, 6, 2, 3, 7, 11, 15, 19}
				Return result
			Case 31
				Dim result() As Integer = {12, 8, 4, 5, 6, 7, 11, 15, 19}
				Return result
			Case Else
				Return Nothing
		End Select
	End Function

	''' <summary>
	''' Removes all exercises.
	''' Creates new exercise(s).
	''' </summary>
	Public Sub CreateExercises()
		' Items is rebuilt from scratch, so the exercises always mirror the current ValueSets
		' order.
		Me.Items.Clear()

		Dim counter As Integer
		Dim trailExercise As SecretTrailsExercise

		For counter = 0 To ValueSets.Count - 1
			trailExercise = New SecretTrailsExercise(ValueSets(counter))
			' ExerciseIndex records the position in ValueSets; EditItem passes it to the answer
			' bank.
			trailExercise.ExerciseIndex = counter
			Me.Items.Add(trailExercise)
		Next
	End Sub

	Public Sub CreateStructure()
		' Each exercise loads its own value set into its table; this runs after CreateExercises
		' and before RefreshStructure.
		For Each currentExercise As Exercise In Me.Items
			'Create the exercise structure.
			currentExercise.CreateStructure()
		Next
	End Sub

	Public Sub RefreshStructure()
		' The cast expects Items to hold only SecretTrailsExercise objects, which is what
		' CreateExercises and Shuffle produce.
		For Each trailExercise As SecretTrailsExercise In Me.Items
			'Create the exercise format.
			trailExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.CellSize)

			'Create the exercise numbering.
			trailExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
		Next

		' Sizes are taken only after every table has been formatted with the current cell size,
		' because CalculateDimensions reads each table's width and height.
		For Each trailExercise As SecretTrailsExercise In Me.Items
			'Calculate exercise dimensions.
			trailExercise.CalculateDimensions()
		Next
	End Sub

	Public Overrides Sub Shuffle()
		Dim scrambledValueSets As New TCollection(Of SecretTrailsValueSet)
		Dim scrambledExercises As New ItemCollection
		' One scrambled index list drives both collections so value set i and exercise i stay
		' paired; for example, the order {2, 0, 1} moves the third set and its exercise to the
		' front.
		Dim itemOrder As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

		For index As Integer = 0 To ValueSets.Count - 1
			scrambledValueSets.Add(ValueSets(itemOrder(index)))
			scrambledExercises.Add(Me.Items(itemOrder(index)))
		Next

		' The reordered entries are gathered in temporaries first because the originals are still
		' read by index while the new order is built.
		Me.ValueSets.Clear()
		Me.Items.Clear()

		For Each valueSet As SecretTrailsValueSet In scrambledValueSets
			Me.ValueSets.Add(valueSet)
		Next

		For Each currentExercise As Exercise In scrambledExercises
			Me.Items.Add(currentExercise)
		Next
	End Sub

	Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' The root element is named from ElementName, and ReadElement looks up ValueSets in this
		' same XML namespace.
		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)

		' Value sets are written last, wrapped in one ValueSets element, with each set writing its
		' own child element.
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each valueSet As SecretTrailsValueSet In Me.ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()

		Return writer
	End Function

	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' Writes options only and no value sets, so applying saved options carries no puzzle data.
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function


	Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		'Return if no data.
		If iterator Is Nothing Then Exit Sub

		XmlUtilities.ReadProperties(iterator, Me, "General", False)

		MyBase.ReadElement(iterator)

		' Takes the first ValueSets descendant. Each of its child elements becomes one
		' SecretTrailsValueSet read from that child's own elements and is added in document order
		' to whatever ValueSets already holds.
		Dim iterator2 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		iterator2.MoveNext()
		iterator2 = iterator2.Current.SelectChildren(XPathNodeType.Element)
		If iterator2.Count > 0 Then
			While iterator2.MoveNext
				Dim valueSet As New SecretTrailsValueSet
				Dim iterator3 As XPathNodeIterator = iterator2.Current.SelectChildren(XPathNodeType.Element)
				valueSet.ReadXml(iterator3)
				Me.ValueSets.Add(valueSet)
			End While
		End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub

		XmlUtilities.ReadProperties(iterator, Me, "General", False)

		MyBase.ReadOptions(iterator)
	End Sub

	Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio7.Items.Item) As Boolean
		' Returns True only when the exercise's own Edit reports a change.
		' SecretTrailsExercise.Edit returns False, so the answer-bank update is not reached for
		' these exercises.
		If item Is Nothing Then Return False
		If item.ItemType = ItemTypeEnumeration.Exercise Then
			Dim trailExercise As SecretTrailsExercise = TryCast(item, SecretTrailsExercise)
			If trailExercise Is Nothing = False Then
				If trailExercise.Edit() Then
					Me.AnswerBank.ChangeAnswerBank(trailExercise.ExerciseIndex, trailExercise.AcquireStringSolution())
					Return True
				End If
			End If
		End If
		Return False
	End Function

	Public Overrides Function Clone() As Object
		' MemberwiseClone would leave the clone sharing _valueSets, so the collection is replaced
		' by its own clone before the base Clone overload finishes the copy.
		Dim clonedSet As SecretTrails = CType(Me.MemberwiseClone, SecretTrails)

		clonedSet._valueSets = CType(Me.ValueSets.Clone, TCollection(Of SecretTrailsValueSet))

		clonedSet = CType(Me.Clone(clonedSet), SecretTrails)

		Return clonedSet
	End Function

#End Region

End Class

End Namespace
