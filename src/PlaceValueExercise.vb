Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components

''' <summary>
''' A number written digit by digit with one digit underlined; the answer names its place value.
''' </summary>
Public Class PlaceValueExercise
	Inherits GeneralExercise

	''' <summary>
	''' The same object held in PlaceValue's collection, so an edit here changes what PlaceValue
	''' saves and writes.
	''' </summary>
	Friend Property ValueSet As PlaceValueValueSet

	Public Sub New(ByVal myValueSet As PlaceValueValueSet)
		ValueSet = myValueSet
	End Sub

	Public Overrides Sub CreateStructure()
		Labels.Clear()
		Lines.Clear()
		' One centred label per digit, in digit order, then the answer label; the later methods
		' rely on this order to pair labels with digits.
		For Each myDigit As MyMath.Digit In ValueSet.DigitizedNumber.Digits
			Labels.Add(New XLabel With {.Alignment = StringAlignment.Center}, "digit")
		Next
		Labels.Add(New XLabel With {.Alignment = StringAlignment.Near}, "answer")
		Lines.Add(New XLine With {.Width = 2}, "underline")
		Lines.Add(New XLine, "answerLine")
	End Sub

	Public Overrides Sub CalculateSolution()
		ValueSet.SelectPlaceValue()
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		Dim index As Integer
		For Each label As XLabel In Labels
			If label.Key = "digit" Then
				' The counter advances only on digit labels, so the n-th digit label gets the n-th
				' digit.
				label.Text = ValueSet.DigitizedNumber.Digits(index).StringValue
				index += 1
			Else
				label.Text = ValueSet.Solution
			End If
			label.Font = font
			' Only the answer uses the key color.
			label.Color = If(label.Key = "answer", keyColor, color)
			label.CalculateDimensions()
		Next
		For Each line As XLine In Lines
			line.Color = color
		Next
	End Sub

	Public Overrides Sub CalculateDimensions()
		Dim width, height As Integer
		For Each label As XLabel In Labels
			' The answer takes at least the answer line width plus the 12 units of space that
			' SetLocationLeft puts before it.
			width += If(label.Key = "answer", Math.Max(label.Width, AnswerLineWidth) + 12, label.Width)
			height = Math.Max(height, label.Height)
		Next
		InnerWidth = width
		' Two extra units leave room for the lines drawn at the bottom of the labels.
		InnerHeight = height + 2
		OuterWidth = width + ExerciseNumberingAreaWidth
	End Sub

	''' <summary> The digits stand side by side; the underline sits below the selected one. </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		Dim x As Integer = left + ExerciseNumberingAreaWidth
		Dim index As Integer
		For Each label As XLabel In Labels
			If label.Key = "digit" Then
				label.Left = x
				' If the selected index matches no digit, the underline is not moved.
				If index = ValueSet.SelectedDigitIndex Then
					Lines("underline").X1 = x
					Lines("underline").X2 = x + label.Width
				End If
				index += 1
				x += label.Width
			Else
				' The same 12-unit gap counted in CalculateDimensions.
				x += 12
				label.Left = x
				Lines("answerLine").X1 = x
				Lines("answerLine").X2 = x + Math.Max(label.Width, AnswerLineWidth)
			End If
		Next
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		For Each label As XLabel In Labels
			label.Top = top
		Next
		For Each line As XLine In Lines
			' Both lines share one height, just below the answer label, which also serves for the
			' underlined digit.
			line.Y1 = top + Labels("answer").Height
			line.Y2 = line.Y1
		Next
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		Labels("answer").Color = keyColor
	End Sub

	Public Overrides Function AcquireStringSolution() As String
		Return ValueSet.Solution
	End Function

	''' <summary> A new value gets a new digit to name. </summary>
	Public Overrides Function Edit() As Boolean
		Using editor As New PlaceValueEditor
		editor.GroupBox1.Text = ExerciseNumber.Text
		editor.TextBox1.Text = CStr(ValueSet.DecimalValue)
		If editor.ShowDialog() = DialogResult.OK Then
			ValueSet.DecimalValue = CDec(editor.TextBox1.Text)
			' The digits must be rebuilt before a new digit is picked, and the solution worked out
			' before the labels are created.
			ValueSet.ValueToDigits()
			ValueSet.DetermineSelectedDigitIndex()
			CalculateSolution()
			CreateStructure()
			Return True
		End If
		Return False
		End Using
	End Function

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		Return ValueSet.WriteXml(writer)
	End Function

	Public Overrides Function Clone() As Object
		Dim exercise As PlaceValueExercise = DirectCast(MemberwiseClone(), PlaceValueExercise)
		' The copy gets its own value set, so editing it leaves the original exercise unchanged.
		exercise.ValueSet = DirectCast(ValueSet.Clone(), PlaceValueValueSet)
		Return MyBase.Clone(exercise)
	End Function

End Class
