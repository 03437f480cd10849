Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items

''' <summary>
''' Base of the activities whose exercises derive from GeneralExercise: value sets are made by
''' GenerateNewData, exercises are built from them by CreateExercises.
''' </summary>
Public MustInherit Class GeneralOperations
	Inherits ExerciseSet

	Public MustOverride Sub CreateExercises()

	Public Overrides Sub ExerciseSetGenerate()
		Me.GenerateNewData()
		Me.CreateExercises()
		Me.CreateStructure()
		Me.CalculateSolutions()
		MyBase.ExerciseSetGenerate()
	End Sub

	Public Overrides Sub SetupAfterOpen(width As Integer)
		' The value sets read from the file are kept; only the exercises are rebuilt.
		Me.CreateExercises()
		Me.CreateStructure()
		Me.RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Refresh()
		MyBase.Refresh()
		Me.RefreshStructure()
	End Sub

	Public Overridable Sub CreateStructure()
		For Each myExercise As Exercise In Items
			myExercise.CreateStructure()
		Next
	End Sub

	Public Sub CalculateSolutions()
		For Each myExercise As Exercise In Items
			myExercise.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' Formats every exercise, gives all of them the widest answer's line width, then measures them.
	''' </summary>
	Public Sub RefreshStructure()
		Dim lineWidth As Integer
		For Each myExercise As GeneralExercise In Items
			myExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			myExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			lineWidth = Math.Max(lineWidth, myExercise.AcquireAnswerLabelWidth())
		Next
		For Each myExercise As GeneralExercise In Items
			myExercise.AnswerLineWidth = lineWidth
			myExercise.SetAnswerLineOptions(Appearance.AnswerLines)
			myExercise.CalculateDimensions()
		Next
	End Sub

End Class
