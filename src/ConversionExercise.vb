Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' One unit conversion, "question = answer", for the Time, Temperature and Metric conversion
''' sets. The value set brings FormattedQuestion, FormattedSolution, WriteXml and Clone. The
''' worksheet shows the answer's units on the answer line ("68 km = ____ mi").
''' </summary>
Public Class ConversionExercise
	Inherits GeneralExercise

	''' <summary>
	''' The value set is held as Object, so FormattedQuestion, FormattedSolution and WriteXml are
	''' resolved on it at run time, and Clone further requires it to implement ICloneable.
	''' </summary>
	Friend Property ValueSet As Object

	Public Sub New(ByVal myValueSet As Object)
		ValueSet = myValueSet
	End Sub

	''' <summary>
	''' The three labels are added in the order question, equals, answer. SetLocationLeft places
	''' them left to right in that order, and Draw takes the worksheet colour from Labels(0), the
	''' question label.
	''' </summary>
	Public Overrides Sub CreateStructure()
		Labels.Clear()
		Lines.Clear()
		For Each key As String In {"question", "equals", "answer"}
			Dim label As New XLabel
			label.Alignment = StringAlignment.Near
			Labels.Add(label, key)
		Next
		Lines.Add(New XLine, "answerLine")
	End Sub

	''' <summary>
	''' Each label's text and font are set before CalculateDimensions runs, so its measured size
	''' matches what is drawn. Only the answer label takes keyColor.
	''' </summary>
	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		Labels("question").Text = ValueSet.FormattedQuestion
		Labels("equals").Text = My.Resources.SymbolEquivalent
		Labels("answer").Text = ValueSet.FormattedSolution
		For Each label As XLabel In Labels
			label.Font = font
			label.Color = If(label.Key = "answer", keyColor, color)
			label.CalculateDimensions()
		Next
		For Each line As XLine In Lines
			line.Color = color
		Next
	End Sub

	''' <summary>
	''' The answer reserves at least AnswerLineWidth so its line fits even when the answer text is
	''' short. With label widths 40, 10 and 30 and an AnswerLineWidth of 50, the width is
	''' (40+2)+(10+2)+(50+2) = 106.
	''' </summary>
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

	''' <summary>
	''' Each label starts 2 pixels after the previous one ends. The answer line starts at the answer
	''' label and spans max(answer width, AnswerLineWidth), the same width CalculateDimensions
	''' reserved for it.
	''' </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		Dim x As Integer = left + ExerciseNumberingAreaWidth
		For Each label As XLabel In Labels
			label.Left = x
			x += label.Width + 2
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
		' The line sits at the bottom edge of the answer label, so the answer text rests on it.
		Lines("answerLine").Y1 = top + Labels("answer").Height
		Lines("answerLine").Y2 = Lines("answerLine").Y1
	End Sub

	''' <summary>
	''' Only the answer label is drawn in the key colour, so it is the only label updated.
	''' </summary>
	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		If Labels("answer") IsNot Nothing Then Labels("answer").Color = keyColor
	End Sub

	''' <summary>The answer as the worksheet shows it: its units, with a blank for each number.</summary>
	Friend ReadOnly Property BlankAnswer As String
		Get
			' Each run of digits, dots and commas, with an optional leading minus, becomes the
			' same number of spaces, so the units keep their places. For example, "20.5 km"
			' becomes four spaces followed by " km".
			Return System.Text.RegularExpressions.Regex.Replace(CStr(ValueSet.FormattedSolution), "-?\d[\d.,]*", Function(m) Space(m.Length))
		End Get
	End Property

	''' <summary>The key shows the answer on its line, the worksheet the answer's units.</summary>
	Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		' The clone keeps the answer label's position and font, but takes the question label's
		' colour instead of the key colour.
		MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		If drawKey OrElse Labels("answer") Is Nothing Then Return
		Dim units As XLabel = DirectCast(Labels("answer").Clone(), XLabel)
		units.Text = BlankAnswer
		units.Color = Labels(0).Color
		units.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
	End Sub

	''' <summary>
	''' EditItem passes this text to the answer bank.
	''' </summary>
	Public Overrides Function AcquireStringSolution() As String
		Return ValueSet.FormattedSolution
	End Function

	''' <summary>
	''' Returning False tells EditItem that nothing changed, so the answer bank is left alone.
	''' </summary>
	Public Overrides Function Edit() As Boolean
		Utilities.ShowNoEditorMessage()
		Return False
	End Function

	''' <summary>
	''' The value set writes its own element inside "exercise". ReadElement reads back the first
	''' child element of each exercise.
	''' </summary>
	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("exercise")
		writer = ValueSet.WriteXml(writer)
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' MemberwiseClone would leave both copies sharing one value set, so the value set is cloned as
	''' well.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim exercise As ConversionExercise = DirectCast(MemberwiseClone(), ConversionExercise)
		exercise.ValueSet = DirectCast(ValueSet, ICloneable).Clone()
		Return MyBase.Clone(exercise)
	End Function

End Class
