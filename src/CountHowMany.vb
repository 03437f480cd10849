Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Counts the pictures shown and writes how many.
''' </summary>
Public Class CountHowMany
	Inherits NumberQuestionActivity

	''' <summary>
	''' Both limits are held to 1 to 50 in the grid, the same top used for the range appended in
	''' GetProperties.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50), Browsable(True)>
	Public Property RangeHigh As Integer = 20

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50), Browsable(True)>
	Public Property RangeLow As Integer = 1

	Public Sub New()
		ElementName = "CountHowMany"
		Name = "Count How Many"
		Instructions.Text = "Count the pictures. Write how many."
		Title.Text = Name
		HasAnswerBank = True
		HasExercisesPerRowLimited2 = True
	End Sub

	Protected Overrides ReadOnly Property Kind As NumberQuestionKind
		Get
			Return NumberQuestionKind.Count
		End Get
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		NumerationProperties.AppendRange(propGrid, pec, Me, 50)
		GetFinalProperties(propGrid)
	End Sub

	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		' The larger of the two limits becomes the top, so limits entered in reverse order, such
		' as low 20 and high 5, still give a top of 20.
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		GenerateValueSets(Sub(vs) vs.Value1 = Utilities.GetRandomInteger(low, high + 1))
	End Sub

	Public Overrides Sub CreateExercises()
		' One picture is chosen per generation and shared by every exercise, so all exercises show
		' the same image.
		Dim picture As Image = ImageSelectorUtilities.GetSafetyImageItem().MyImage
		' Old exercises are dropped first so that rebuilding does not add a second copy of each
		' one.
		Items.Clear()
		For i As Integer = 0 To _valueSets.Count - 1
			Dim exercise As New CountHowManyExercise(_valueSets(i)) With {.Picture = picture}
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

End Class

''' <summary>
''' The pictures, ten to a row, above "How many?" and its answer line.
''' </summary>
Public Class CountHowManyExercise
	Inherits NumberQuestionExercise

	Private Const PicturesPerRow As Integer = 10
	Private Const PictureGap As Integer = 2

	Public Property Picture As Image
	Public Property PictureSize As Integer = 16

	Public Sub New(ByVal myValueSet As NumberQuestionValueSet)
		MyBase.New(myValueSet)
	End Sub

	Private ReadOnly Property PicturesHeight As Integer
		Get
			' Rows are the count divided by ten and rounded up, each 18 pixels at the default
			' size, plus a 2-pixel margin: 23 pictures give 3 rows, so 3 * 18 + 2 = 56; a count of
			' 0 still reserves 2.
			Return CInt(Math.Ceiling(Math.Max(ValueSet.Value1, 0) / PicturesPerRow)) * (PictureSize + PictureGap) + PictureGap
		End Get
	End Property

	Public Overrides Sub CalculateDimensions()
		MyBase.CalculateDimensions()
		' The width covers at most one row of ten: 7 pictures need 7 * 18 = 126 and 23 need 180.
		' It only widens the width the base already set.
		Dim picturesWidth As Integer = Math.Min(PicturesPerRow, ValueSet.Value1) * (PictureSize + PictureGap)
		If picturesWidth > InnerWidth Then
			InnerWidth = picturesWidth
			OuterWidth = picturesWidth + ExerciseNumberingAreaWidth
		End If
		InnerHeight += PicturesHeight
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		' The base places its text and answer line PicturesHeight lower; Top and the number are
		' then moved back up so the pictures fill the band above.
		MyBase.SetLocationTop(top + PicturesHeight)
		Me.Top = top
		ExerciseNumber.Top = top
	End Sub

	Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		If Picture Is Nothing Then Exit Sub
		For i As Integer = 0 To ValueSet.Value1 - 1
			' Picture i sits in column i mod 10 and row i \ 10, so picture 13 is in column 3, row
			' 1: 54 pixels right of the numbering area and 18 pixels down.
			Dim x As Integer = Left + ExerciseNumberingAreaWidth + (i Mod PicturesPerRow) * (PictureSize + PictureGap)
			Dim y As Integer = Top + (i \ PicturesPerRow) * (PictureSize + PictureGap)
			' Page positions are scaled by zoom before the view offset is subtracted.
			graphics.DrawImage(Picture, x * zoom - offsetLeft, y * zoom - offsetTop, PictureSize * zoom, PictureSize * zoom)
		Next
	End Sub

End Class
