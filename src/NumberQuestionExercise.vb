Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' One question on whole numbers, with the answer on a line that the key fills in: the factors or
''' multiples of a number, prime or composite, the sign comparing two numbers, or how many pictures.
''' </summary>
Public Class NumberQuestionExercise
	Inherits GeneralExercise

	''' <summary>
	''' This is the same object held in the activity's list, so edits here change the stored set
	''' that is written to XML.
	''' </summary>
	Friend Property ValueSet As NumberQuestionValueSet

	Public Sub New(ByVal myValueSet As NumberQuestionValueSet)
		ValueSet = myValueSet
	End Sub

	''' <summary> Labels are laid out left to right in the order they are added. </summary>
	Public Overrides Sub CreateStructure()
		' For Compare the labels are question, answer, question2, so the centred sign sits between
		' the two numbers. Other kinds have question then answer, and a single answer line serves
		' every kind.
		Labels.Clear()
		Lines.Clear()
		Dim keys As String() = If(ValueSet.Kind = NumberQuestionKind.Compare, {"question", "answer", "question2"}, {"question", "answer"})
		For Each key As String In keys
			Dim label As New XLabel
			label.Alignment = If(key = "answer" AndAlso ValueSet.Kind = NumberQuestionKind.Compare, StringAlignment.Center, StringAlignment.Near)
			Labels.Add(label, key)
		Next
		Lines.Add(New XLine, "answerLine")
	End Sub

	Public Overrides Sub CalculateSolution()
		ValueSet.CalculateSolution()
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		' The texts come from the value set, so CalculateSolution must have run first. question2
		' is filled only for Compare, the only kind that has that label.
		Labels("question").Text = ValueSet.Question
		Labels("answer").Text = ValueSet.Answer
		If ValueSet.Kind = NumberQuestionKind.Compare Then Labels("question2").Text = ValueSet.Question2
		For Each label As XLabel In Labels
			label.Font = font
			' Only the answer label takes the key colour, and ApplyKeyColorChange later updates
			' that label alone.
			label.Color = If(label.Key = "answer", keyColor, color)
			label.CalculateDimensions()
		Next
		For Each line As XLine In Lines
			line.Color = color
		Next
	End Sub

	''' <summary>
	''' Each label adds its width plus a 4-pixel gap. A 60-wide question and a 20-wide answer with
	''' AnswerLineWidth 50 give 64 + 54 = 118, and OuterWidth adds the numbering area.
	''' </summary>
	Public Overrides Sub CalculateDimensions()
		Dim width, height As Integer
		For Each label As XLabel In Labels
			' The answer takes the width of the set's widest answer, so all lines match.
			width += If(label.Key = "answer", Math.Max(label.Width, AnswerLineWidth), label.Width) + 4
			height = Math.Max(height, label.Height)
		Next
		InnerWidth = width
		InnerHeight = height
		OuterWidth = width + ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' Uses the same widths as CalculateDimensions. The answer label is widened to its line, so the
	''' next label starts after the line.
	''' </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		Dim x As Integer = left + ExerciseNumberingAreaWidth
		For Each label As XLabel In Labels
			label.Left = x
			If label.Key = "answer" Then
				' The line starts at the answer's left edge and spans the wider of the label and
				' AnswerLineWidth.
				Lines("answerLine").X1 = x
				Lines("answerLine").X2 = x + Math.Max(label.Width, AnswerLineWidth)
				label.Width = Math.Max(label.Width, AnswerLineWidth)
			End If
			x += label.Width + 4
		Next
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		For Each label As XLabel In Labels
			label.Top = top
		Next
		' The line is horizontal and sits at the bottom edge of the answer label.
		Lines("answerLine").Y1 = top + Labels("answer").Height
		Lines("answerLine").Y2 = Lines("answerLine").Y1
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		Labels("answer").Color = keyColor
	End Sub

	''' <summary>
	''' This text is what EditItem puts into the answer bank.
	''' </summary>
	Public Overrides Function AcquireStringSolution() As String
		Return ValueSet.Answer
	End Function

	''' <summary>
	''' Compare shows two boxes and other kinds show one. An empty first box cancels the edit, and
	''' the second box is used only for Compare and only when it is filled.
	''' </summary>
	Public Overrides Function Edit() As Boolean
		Dim compare As Boolean = ValueSet.Kind = NumberQuestionKind.Compare
		Using editor As New NumberQuestionEditor(compare)
		editor.GroupBox1.Text = ExerciseNumber.Text
		editor.TextBox1.Text = CStr(ValueSet.Value1)
		editor.TextBox2.Text = CStr(ValueSet.Value2)
		If editor.ShowDialog() = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
			ValueSet.Value1 = CInt(editor.TextBox1.Text)
			If compare AndAlso editor.TextBox2.Text <> String.Empty Then ValueSet.Value2 = CInt(editor.TextBox2.Text)
			' Question and answer are rebuilt from the new values before the caller updates the
			' answer bank.
			CalculateSolution()
			Return True
		End If
		Return False
		End Using
	End Function

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		Return ValueSet.WriteXml(writer)
	End Function

	Public Overrides Function Clone() As Object
		Dim exercise As NumberQuestionExercise = DirectCast(MemberwiseClone(), NumberQuestionExercise)
		' The value set is cloned so that edits to the copy do not reach the original.
		exercise.ValueSet = DirectCast(ValueSet.Clone(), NumberQuestionValueSet)
		Return MyBase.Clone(exercise)
	End Function

End Class

''' <summary>
''' Kind selects the question and answer text in CalculateSolution and the label layout in the
''' exercise.
''' </summary>
Public Enum NumberQuestionKind
	Factors
	Multiples
	Prime
	Compare
	Count
End Enum

Public Class NumberQuestionValueSet
	Implements ICloneable

	Public Property Kind As NumberQuestionKind
	Public Property Value1 As Integer
	Public Property Value2 As Integer
	''' <summary> Factors: 1 when 1 and the number are listed. Multiples: how many are listed. </summary>
	Public Property Count As Integer
	Public Property Question As String = String.Empty
	Public Property Question2 As String = String.Empty
	Public Property Answer As String = String.Empty

	''' <summary>
	''' Sets Question, Answer and, for Compare, Question2 from Value1, Value2 and Count, with
	''' numbers formatted for the current culture.
	''' </summary>
	Public Sub CalculateSolution()
		Dim number As String = Utilities.NumberToCurrentCultureFormat(Value1)
		Select Case Kind
			Case NumberQuestionKind.Factors
				Question = "Factors of " & number & ":"
				Answer = Utilities.GetFactors(Value1, Count <> 0)
			Case NumberQuestionKind.Multiples
				Question = "Multiples of " & number & ":"
				Answer = Utilities.GetMultiples(Value1, Count)
			Case NumberQuestionKind.Prime
				Question = number & ":"
				' Values below 2 (0, 1 or negatives) give "neither" without calling IsNumberPrime.
				Answer = If(Value1 < 2, "neither", If(Utilities.IsNumberPrime(Value1), "prime", "composite"))
			Case NumberQuestionKind.Compare
				Question = number
				Question2 = Utilities.NumberToCurrentCultureFormat(Value2)
				' For example, 7 and 12 give "<", 12 and 7 give ">", and equal values give "=".
				Answer = If(Value1 > Value2, ">", If(Value1 < Value2, "<", "="))
			Case NumberQuestionKind.Count
				Question = "How many?"
				' The number to count is the answer, formatted for the current culture.
				Answer = number
		End Select
	End Sub

	''' <summary>
	''' Only the values and the count are saved, in invariant form. The texts are rebuilt by
	''' CalculateSolution after opening, and Kind comes from the activity.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("valueSet")
		writer.WriteAttributeString("value1", Value1.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("value2", Value2.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("count", Count.ToString(CultureInfo.InvariantCulture))
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary> Reads the attributes of the node the iterator stands on; Kind is the activity's. </summary>
	Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
		Dim node As XPathNavigator = iterator.Current
		Value1 = Utilities.IntegerStringToInvariantInteger(node.GetAttribute("value1", String.Empty))
		Value2 = Utilities.IntegerStringToInvariantInteger(node.GetAttribute("value2", String.Empty))
		Count = Utilities.IntegerStringToInvariantInteger(node.GetAttribute("count", String.Empty))
	End Sub

	Public Function Clone() As Object Implements ICloneable.Clone
		' Every field is a value type or a string, so a memberwise copy is independent of the
		' original.
		Return MemberwiseClone()
	End Function

End Class

Public Class NumberQuestionEditor
	Inherits ValuesEditor
	Public Sub New(ByVal twoValues As Boolean)
		If twoValues Then
			ShowBoxes(2, "Value 1:", "Value 2:")
		Else
			ShowBoxes(1, "Value:")
		End If
	End Sub
End Class
