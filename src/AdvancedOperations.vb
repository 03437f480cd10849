Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Base of the advanced operation sets: one NumberGroup per exercise, with decimal places,
''' rounding and formatting set on the numbers before the exercises are made from them.
''' </summary>
Public MustInherit Class AdvancedOperations
	Inherits ExerciseSet

	''' <summary>
	''' Holds one group per exercise. GenerateNewData fills it, the subclasses' ReadElement appends
	''' to it, and CreateExercises builds the items from it.
	''' </summary>
	Private _numberSet As New NumberSet

	Public MustOverride Sub CreateExercises()

	Public Property NumberSet As NumberSet
		Get
			Return _numberSet
		End Get
		Set
			_numberSet = Value
		End Set
	End Property

	''' <summary>
	''' Every advanced set starts with an answer bank that can be reordered.
	''' </summary>
	Protected Sub New()
		Me.HasAnswerBank = True
		Me.HasOrderableAnswerBank = True
	End Sub

	Public Function GetSecondaryProperties(propGrid As PropertyGrid) As PropertyEnumerator

		If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

		Dim values As PropertyEnumerator = MyBase.GetInitialProperties(propGrid)

		' The radio-button row gets one height unit per displayed value, so every choice shows.
		If Me.HasOrientation = True Then
			Dim enumerator As PropertyEnumerator = propGrid.AppendProperty(values, 3, "Exercise Orientation", Me, "Orientation", "")
			enumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			enumerator.Property.Value.Look = New PropertyRadioButtonLook()
			enumerator.Property.HeightMultiplier = enumerator.Property.Value.GetDisplayedValues.Length
			enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
			enumerator.Property.Comment = "Sets the exercise orientation."
		End If

		Return values

	End Function

	''' <summary>
	''' Draws new data first, then sets places, rounding, formatting, exercises and layout, before
	''' the base step runs.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()

		Me.GenerateNewData()
		Me.ApplyNumberSettings()
		MyBase.ExerciseSetGenerate()

	End Sub

	''' <summary>
	''' Keeps the generated values; only places, rounding, formatting and layout are made again.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()

		Me.ApplyNumberSettings()
		MyBase.ExerciseSetUpdate()

	End Sub

	Public Overrides Sub SetupAfterOpen(width As Integer)

		' The decimal places read with the document are kept.
		Me.SetRounding()
		Me.SetFormatting()
		Me.CreateExercises()
		Me.CreateStructure()
		Me.RefreshStructure()

		MyBase.SetupAfterOpen(width)

	End Sub

	''' <summary>
	''' Order matters. Rounding and formatting act on the numbers before CreateExercises computes
	''' solutions from them. CreateStructure needs those items, and RefreshStructure fills and
	''' measures the labels that CreateStructure made.
	''' </summary>
	Private Sub ApplyNumberSettings()

		Me.SetDecimalPlaces()
		Me.SetRounding()
		Me.SetFormatting()
		Me.CreateExercises()
		Me.CreateStructure()
		Me.RefreshStructure()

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
	''' The defaults make every number whole, unrounded and not currency. Subclasses override them
	''' per index.
	''' </summary>
	Public Overridable Sub SetDecimalPlaces()

		For Each GRP As NumberGroup In Me.NumberSet.Groups
			For Each NUM As Number In GRP.Numbers
				NUM.DecimalPlaces = 0
			Next
		Next

	End Sub

	Public Overridable Sub SetRounding()

		For Each GRP As NumberGroup In Me.NumberSet.Groups
			For Each NUM As Number In GRP.Numbers
				NUM.ModifiedValue = NUM.GeneratedValue
				NUM.Rounded = False
			Next
		Next

	End Sub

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
	''' Label text and sizes are set before CalculateDimensions reads them. Each item is cast to
	''' AdvancedOperationsExercise.
	''' </summary>
	Public Sub RefreshStructure()

		For Each EXERCISE As AdvancedOperationsExercise In Me.Items
			EXERCISE.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			EXERCISE.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			EXERCISE.SetAnswerLineOptions(Appearance.AnswerLines)
			EXERCISE.CalculateDimensions()
		Next

	End Sub

End Class
