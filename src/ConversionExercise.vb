Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' One unit conversion, "question = answer", for the Time, Temperature and Metric conversion
''' sets. The value set brings FormattedQuestion, FormattedSolution, WriteXml and Clone. The
''' worksheet names the answer's units after the answer line ("68 km = ____ mi").
''' </summary>
Public Class ConversionExercise
	Inherits GeneralExercise

	Friend Property ValueSet As Object

	Public Sub New(ByVal myValueSet As Object)
		ValueSet = myValueSet
	End Sub

	Public Overrides Sub CreateStructure()
		Labels.Clear()
		Lines.Clear()
		For Each key As String In {"question", "equals", "answer", "unit"}
			Dim label As New XLabel
			label.Alignment = StringAlignment.Near
			Labels.Add(label, key)
		Next
		Lines.Add(New XLine, "answerLine")
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		Labels("question").Text = ValueSet.FormattedQuestion
		Labels("equals").Text = My.Resources.SymbolEquivalent
		Labels("answer").Text = ValueSet.FormattedSolution
		Labels("unit").Text = System.Text.RegularExpressions.Regex.Replace(CStr(ValueSet.FormattedSolution), "^\S+ ?|-?\d[\d.,]*", Function(m) If(m.Index = 0, "", "____"))
		For Each label As XLabel In Labels
			label.Font = font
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
			width += If(label.Key = "answer", Math.Max(label.Width, AnswerLineWidth), label.Width) + 2
			height = Math.Max(height, label.Height)
		Next
		InnerWidth = width
		InnerHeight = height
		OuterWidth = width + ExerciseNumberingAreaWidth
	End Sub

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		Dim x As Integer = left + ExerciseNumberingAreaWidth
		For Each label As XLabel In Labels
			label.Left = x
			x += If(label.Key = "answer", Math.Max(label.Width, AnswerLineWidth), label.Width) + 2
		Next
		Dim answer As XLabel = Labels("answer")
		If answer Is Nothing Then Return ' a thermometer to shade has no answer
		Lines("answerLine").X1 = answer.Left
		Lines("answerLine").X2 = answer.Left + Math.Max(answer.Width, AnswerLineWidth)
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		For Each label As XLabel In Labels
			label.Top = top
		Next
		If Labels("answer") Is Nothing Then Return
		Lines("answerLine").Y1 = top + Labels("answer").Height
		Lines("answerLine").Y2 = Lines("answerLine").Y1
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		If Labels("answer") IsNot Nothing Then Labels("answer").Color = keyColor
	End Sub

	''' <summary>The units show on the worksheet only; the key shows the whole answer.</summary>
	Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		If Labels("unit") IsNot Nothing Then Labels("unit").Visible = Not drawKey
		MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
	End Sub

	Public Overrides Function AcquireStringSolution() As String
		Return ValueSet.FormattedSolution
	End Function

	Public Overrides Function Edit() As Boolean
		Utilities.ShowNoEditorMessage()
		Return False
	End Function

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("exercise")
		writer = ValueSet.WriteXml(writer)
		writer.WriteEndElement()
		Return writer
	End Function

	Public Overrides Function Clone() As Object
		Dim exercise As ConversionExercise = DirectCast(MemberwiseClone(), ConversionExercise)
		exercise.ValueSet = DirectCast(ValueSet, ICloneable).Clone()
		Return MyBase.Clone(exercise)
	End Function

End Class
