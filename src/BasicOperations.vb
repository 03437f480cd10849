Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Abstract base for exercise sets whose exercises have two values and an answer, one of which is
''' hidden per exercise. Derived classes build the exercises in CreateExercises; the base decides
''' which part each one hides and sets layout widths.
''' </summary>
Public MustInherit Class BasicOperations
	Inherits ExerciseSet

	'Public Properties
	Private _hiddenValues As New TCollection(Of Integer)
	Private _hiddenValue As HiddenValueEnumeration = HiddenValueEnumeration.Answer
	''' <summary>
	''' When False, GetSecondaryProperties leaves the hidden value and style entries out of the
	''' grid.
	''' </summary>
	Private _hasHiddenValue As Boolean = True
	Private _hiddenValueStyle As HiddenStyleEnumeration = HiddenStyleEnumeration.Line
	Private _numberSet As New NumberSet

	Public MustOverride Sub CreateExercises()

	Public ReadOnly Property HiddenValues As TCollection(Of Integer)
		Get
			Return _hiddenValues
		End Get
	End Property

	<PropertyValueDisplayedAs("Value 1", "Value 2", "Answer", "Random All",
		"Random Value 1 or Value 2", "Random Value 1 or Answer", "Random Value 2 or Answer")>
	<System.ComponentModel.Browsable(True)>
	Public Property HiddenValue As HiddenValueEnumeration
		Get
			Return _hiddenValue
		End Get
		Set
			_hiddenValue = Value
		End Set
	End Property

	Public Property HasHiddenValue As Boolean
		Get
			Return _hasHiddenValue
		End Get
		Set
			_hasHiddenValue = Value
		End Set
	End Property

	<PropertyValueDisplayedAs("Line", "Box", "Blank")>
	<System.ComponentModel.Browsable(True)>
	Public Property HiddenValueStyle As HiddenStyleEnumeration
		Get
			Return _hiddenValueStyle
		End Get
		Set
			_hiddenValueStyle = Value
		End Set
	End Property

	Public Property NumberSet As NumberSet
		Get
			Return _numberSet
		End Get
		Set
			_numberSet = Value
		End Set
	End Property


	Protected Sub New()

		Me.HasAnswerBank = True
		Me.HasOrderableAnswerBank = True

	End Sub

	''' <summary>
	''' Builds on the base class's initial grid entries and appends orientation and hidden value
	''' editors only when the set supports them.
	''' </summary>
	Public Function GetSecondaryProperties(propGrid As PropertyGrid) As PropertyEnumerator

		If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

		Const listFeelId = "list"
		Const radiobuttonFeelId = "radiobutton"


		Dim values As PropertyEnumerator = Nothing
		Dim enumerator As PropertyEnumerator = Nothing


		values = MyBase.GetInitialProperties(propGrid)

		If Me.HasOrientation = True Then
			enumerator = propGrid.AppendProperty(values, 3, "Exercise Orientation", Me, "Orientation", "")
			enumerator.Property.Feel = propGrid.GetRegisteredFeel(radiobuttonFeelId)
			Dim radioButtonLook = New PropertyRadioButtonLook()
			enumerator.Property.Value.Look = radioButtonLook
			' Makes the radio button row as tall as the number of choices, so each option gets its
			' own line.
			enumerator.Property.HeightMultiplier = enumerator.Property.Value.GetDisplayedValues.Length
			enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
			enumerator.Property.Comment = "Sets the exercise orientation."
		End If

		If Me.HasHiddenValue = True Then
			enumerator = propGrid.AppendProperty(values, 1, "Hidden Value", Me, "HiddenValue", "")
			enumerator.Property.Feel = propGrid.GetRegisteredFeel(listFeelId)
			enumerator.Property.Comment = "Sets the hidden values in the questions."
			enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
			enumerator = propGrid.AppendProperty(values, 1, "Hidden Value Style", Me, "HiddenValueStyle", "")
			enumerator.Property.Feel = propGrid.GetRegisteredFeel(listFeelId)
			enumerator.Property.Comment = "Sets the display style of the hidden values."
			enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		End If

		Return values

	End Function

	''' <summary>
	''' Order matters: numbers are reset and formatted before CreateExercises uses them, and hidden
	''' values are drawn only after Items exists, because one is drawn per exercise; structure is
	''' built last so it sees the hidden parts.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()

		Me.GenerateNewData()

		Me.SetRounding()
		Me.SetFormatting()
		Me.CreateExercises()

		Me.GenerateHiddenValues()
		Me.SetHiddenValues()

		Me.CreateStructure()

		MyBase.ExerciseSetGenerate()

	End Sub

	''' <summary>
	''' Same pipeline as ExerciseSetGenerate but keeps the current numbers, so only hidden choices
	''' are redrawn, and it recomputes solutions afterwards.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()

		Me.SetRounding()
		Me.SetFormatting()
		Me.CreateExercises()

		Me.GenerateHiddenValues()
		Me.SetHiddenValues()

		Me.CreateStructure()

		Me.CalculateSolutions()
		MyBase.ExerciseSetUpdate()

	End Sub

	''' <summary>
	''' Skips GenerateHiddenValues, so exercises get whatever is already in HiddenValues;
	''' RefreshStructure then applies fonts and widths before the base setup runs.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(width As Integer)

		Me.SetRounding()
		Me.SetFormatting()
		Me.CreateExercises()
		Me.SetHiddenValues()
		Me.CreateStructure()
		Me.RefreshStructure()

		MyBase.SetupAfterOpen(width)

	End Sub

	Public Overridable Sub CreateStructure()

		For Each EXERCISE As Exercise In Items

			EXERCISE.CreateStructure(Orientation)

		Next EXERCISE

	End Sub

	Public Overrides Sub Refresh()

		MyBase.Refresh()

		Me.RefreshStructure()

	End Sub

	''' <summary>
	''' Rebuilds the list with one index per item; for mixed modes each exercise draws its own.
	''' Next(2) yields 0 or 1 and Next(3) yields 0 to 2.
	''' </summary>
	Private Sub GenerateHiddenValues()

		Dim HV As Integer

		HiddenValues.Clear()

		For I = 0 To Items.Count - 1
			Select Case Me.HiddenValue
				Case HiddenValueEnumeration.Value1AndValue2
					HV = FormWorkspace.MyRandom.Next(2)
					HiddenValues.Add(HV)
				Case HiddenValueEnumeration.Value1AndAnswer
					HV = FormWorkspace.MyRandom.Next(2)
					If HV = 0 Then
						HiddenValues.Add(0)
					Else
						' A draw of 1 is remapped to 2, so this mode hides only the first value or
						' the answer.
						HiddenValues.Add(2)
					End If
				Case HiddenValueEnumeration.Value2AndAnswer
					HV = FormWorkspace.MyRandom.Next(2)
					If HV = 0 Then
						HiddenValues.Add(1)
					Else
						HiddenValues.Add(2)
					End If
				Case HiddenValueEnumeration.Random
					HV = FormWorkspace.MyRandom.Next(3)
					HiddenValues.Add(HV)
				Case Else
					' For single-value modes the enumeration's integer value is stored directly,
					' which relies on those members matching indices 0, 1 and 2.
					HV = Me.HiddenValue
					HiddenValues.Add(HV)
			End Select
		Next

	End Sub

	Private Sub SetHiddenValues()

		Dim I As Integer
		Dim hVal As Integer

		For Each EXERCISE As BasicOperationsExercise In Items
			EXERCISE.HiddenValueStyle = HiddenValueStyle
			If HiddenValues.Count > I Then
				hVal = HiddenValues(I)
			Else
				' If there are fewer stored indices than exercises, the remaining exercises hide
				' the answer.
				hVal = 2
			End If
			EXERCISE.HiddenValue = hVal
			I += 1
		Next

	End Sub

	''' <summary>
	''' Resets every number to its generated value and marks it unrounded; overrides can apply real
	''' rounding instead.
	''' </summary>
	Public Overridable Sub SetRounding()

		For Each GRP As NumberGroup In Me.NumberSet.Groups
			For Each NUM As Number In GRP.Numbers
				NUM.ModifiedValue = NUM.GeneratedValue
				NUM.Rounded = False
			Next
		Next

	End Sub

	''' <summary>
	''' Default formatting pads decimals and turns off currency before each number formats itself.
	''' </summary>
	Public Overridable Sub SetFormatting()

		For Each GRP As NumberGroup In Me.NumberSet.Groups
			For Each NUM As Number In GRP.Numbers
				NUM.DecimalPadding = True
				NUM.Currency = False
				NUM.SetDecimalFormatting()
			Next
		Next

	End Sub

	Public Sub CalculateSolutions()

		For Each EXERCISE As Exercise In Me.Items
			EXERCISE.CalculateSolution()
		Next EXERCISE

	End Sub

	''' <summary>
	''' Label widths are set before CalculateDimensions, so each exercise's size reflects the shared
	''' width.
	''' </summary>
	Public Sub RefreshStructure()

		For Each EXERCISE As BasicOperationsExercise In Me.Items
			EXERCISE.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			EXERCISE.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			EXERCISE.SetAnswerLineOptions(Appearance.AnswerLines)
		Next

		SetHiddenValueLabelWidths()

		Dim HiddenValueIsAnswerOnly As Boolean
		' True only for Answer mode; the random modes count as mixed even if every draw happened
		' to hide the answer.
		If Me.HiddenValue = HiddenValueEnumeration.Answer Then
			HiddenValueIsAnswerOnly = True
		End If

		For Each EXERCISE As BasicOperationsExercise In Me.Items
			EXERCISE.HiddenValueIsAnswerOnly = HiddenValueIsAnswerOnly
			EXERCISE.CalculateDimensions()
		Next


	End Sub

	''' <summary>
	''' Gives every hidden slot the same width so blanks line up across exercises: if the widest
	''' label is 30, each slot gets 34.
	''' </summary>
	Public Sub SetHiddenValueLabelWidths()

		Dim MAXWIDTH As Integer

		For Each EXERCISE As BasicOperationsExercise In Me.Items
			If EXERCISE.WidestLabel > MAXWIDTH Then
				MAXWIDTH = EXERCISE.WidestLabel
			End If
		Next

		MAXWIDTH += 4

		For Each EXERCISE As BasicOperationsExercise In Me.Items
			' An index outside 0 to 2 matches no case, and that exercise keeps its current widths.
			Select Case EXERCISE.AcquireHiddenValue
				Case 0
					EXERCISE.SetValue1LabelWidth(MAXWIDTH)
				Case 1
					EXERCISE.SetValue2LabelWidth(MAXWIDTH)
				Case 2
					If Me.Orientation = OrientationEnumeration.Vertical Then
						' In vertical layout, an answer shown as a line keeps the exercise's own
						' widest label width instead of the shared padded width.
						If EXERCISE.HiddenValueStyle = HiddenStyleEnumeration.Line Then
							EXERCISE.SetAnswerLabelWidth(EXERCISE.WidestLabel)
						Else
							EXERCISE.SetAnswerLabelWidth(MAXWIDTH)
						End If
					Else
						EXERCISE.SetAnswerLabelWidth(MAXWIDTH)
					End If
			End Select
		Next


	End Sub

End Class
