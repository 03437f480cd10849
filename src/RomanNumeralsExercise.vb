Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' One conversion, "question = answer", with the answer on a line that the key fills in.
''' </summary>
Public Class RomanNumeralsExercise
	Inherits GeneralExercise

	''' <summary>
	''' The value set this exercise shows. The question, the answer and the direction all come from
	''' it, and both Edit and Clone work on it.
	''' </summary>
	Friend Property ValueSet As RomanNumeralsValueSet

	Public Sub New(ByVal myValueSet As RomanNumeralsValueSet)
		ValueSet = myValueSet
	End Sub

	''' <summary>
	''' The labels are built in the order question, equals, answer. CalculateDimensions and
	''' SetLocationLeft walk Labels in this order, so the answer stays last and the answer line sits
	''' under it.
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

	Public Overrides Sub CalculateSolution()
		ValueSet.CalculateSolution()
	End Sub

	''' <summary>
	''' The texts are set before each label's CalculateDimensions runs, because a label's size
	''' depends on its text and font. Only the answer takes the key color.
	''' </summary>
	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		Labels("question").Text = ValueSet.Question
		Labels("equals").Text = My.Resources.SymbolEquivalent
		Labels("answer").Text = ValueSet.Answer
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
			' The answer takes the width of the set's widest answer, so all lines match.
			width += If(label.Key = "answer", Math.Max(label.Width, AnswerLineWidth), label.Width) + 2
			height = Math.Max(height, label.Height)
		Next
		InnerWidth = width
		InnerHeight = height
		OuterWidth = width + ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' Labels are placed left to right with 2 units between them, matching the widths summed in
	''' CalculateDimensions. The answer line spans at least AnswerLineWidth, the same widening used
	''' there.
	''' </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		Dim x As Integer = left + ExerciseNumberingAreaWidth
		For Each label As XLabel In Labels
			label.Left = x
			x += label.Width + 2
		Next
		Dim answer As XLabel = Labels("answer")
		Lines("answerLine").X1 = answer.Left
		Lines("answerLine").X2 = answer.Left + Math.Max(answer.Width, AnswerLineWidth)
	End Sub

	''' <summary>
	''' Y1 and Y2 are equal, so the answer line is drawn flat along the bottom of the answer label.
	''' </summary>
	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		For Each label As XLabel In Labels
			label.Top = top
		Next
		Lines("answerLine").Y1 = top + Labels("answer").Height
		Lines("answerLine").Y2 = Lines("answerLine").Y1
	End Sub

	''' <summary>
	''' Only the answer is recolored, so a key color change needs no new layout.
	''' </summary>
	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		Labels("answer").Color = keyColor
	End Sub

	Public Overrides Function AcquireStringSolution() As String
		Return ValueSet.Answer
	End Function

	''' <summary>
	''' The editor takes the Arabic value; question and answer follow from it in the same direction.
	''' </summary>
	Public Overrides Function Edit() As Boolean
		' Blank text on OK returns False and leaves the value set alone. Otherwise the typed
		' number is stored, and CalculateSolution rebuilds both question and answer from it.
		Using editor As New RomanNumeralsEditor
		editor.GroupBox1.Text = ExerciseNumber.Text
		editor.TextBox1.Text = CStr(ValueSet.NumericValue)
		If editor.ShowDialog() = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
			ValueSet.NumericValue = CInt(editor.TextBox1.Text)
			CalculateSolution()
			Return True
		End If
		Return False
		End Using
	End Function

	''' <summary> Attribute order is the one RomanNumerals.ReadElement reads. </summary>
	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("exercise")
		writer.WriteStartElement("valueSet")
		writer.WriteAttributeString("numericValue", ValueSet.NumericValue.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("question", ValueSet.Question)
		writer.WriteAttributeString("answer", ValueSet.Answer)
		writer.WriteAttributeString("arabicToRoman", ValueSet.ArabicToRoman.ToString(CultureInfo.InvariantCulture))
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	Public Overrides Function Clone() As Object
		' MemberwiseClone leaves the copy pointing at this exercise's value set. The copy gets its
		' own, so editing one exercise does not change the other.
		Dim exercise As RomanNumeralsExercise = DirectCast(MemberwiseClone(), RomanNumeralsExercise)
		exercise.ValueSet = DirectCast(ValueSet.Clone(), RomanNumeralsValueSet)
		Return MyBase.Clone(exercise)
	End Function

End Class

Public Class RomanNumeralsValueSet
	Implements ICloneable

	Public Property NumericValue As Integer
	Public Property Question As String = String.Empty
	Public Property Answer As String = String.Empty
	Public Property ArabicToRoman As Boolean = True

	''' <summary>
	''' ArabicToRoman decides which side shows the digits and which shows the output of
	''' Utilities.ConvertToRoman. Both texts are rebuilt from NumericValue each time, so only
	''' NumericValue and the direction need to be set beforehand.
	''' </summary>
	Public Sub CalculateSolution()
		If ArabicToRoman Then
			Question = CStr(NumericValue)
			Answer = Utilities.ConvertToRoman(NumericValue)
		Else
			Question = Utilities.ConvertToRoman(NumericValue)
			Answer = CStr(NumericValue)
		End If
	End Sub

	''' <summary>
	''' Every field is an Integer, Boolean or String, so the memberwise copy shares nothing that can
	''' be changed in place.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return MemberwiseClone()
	End Function

End Class
