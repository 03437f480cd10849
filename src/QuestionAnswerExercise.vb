Imports ZallaLor.MathResourceStudio7.Components

''' <summary>
''' A one-line exercise of the number concept sets: its labels are laid out left to right in the
''' order of LabelKeys, and the "answer" label sits on the answer line that the key fills in.
''' </summary>
Public MustInherit Class QuestionAnswerExercise
	Inherits GeneralExercise

	''' <summary>
	''' Each key names one label, and the labels are laid out in this array's order. The code below
	''' looks up Labels("answer"), so the array must contain "answer".
	''' </summary>
	Protected MustOverride ReadOnly Property LabelKeys As String()
	''' <summary>
	''' Gives each label's text by its key. For "answer" this text is also the solution string that
	''' AcquireStringSolution returns.
	''' </summary>
	Protected MustOverride Function LabelText(key As String) As String

	''' <summary> Writes 2 and -3 as ² and ⁻³, for powers shown on one line. </summary>
	Public Shared Function Superscript(value As Integer) As String
		Const digits As String = "⁰¹²³⁴⁵⁶⁷⁸⁹"
		Dim text As String = String.Empty
		For Each c As Char In CStr(Math.Abs(value))
			' The character code minus that of "0" is the digit's index into the superscript
			' digits, so -23 gives "⁻" and then "²³".
			text &= digits(AscW(c) - AscW("0"c))
		Next
		Return If(value < 0, "⁻", String.Empty) & text
	End Function

	Public Overrides Sub CreateStructure()
		' Both collections are emptied first, so calling this again rebuilds the labels from
		' LabelKeys instead of adding to them.
		Labels.Clear()
		Lines.Clear()
		For Each key As String In LabelKeys
			Labels.Add(New XLabel With {.Alignment = StringAlignment.Near}, key)
		Next
		Lines.Add(New XLine, "answerLine")
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		For Each label As XLabel In Labels
			label.Text = LabelText(label.Key)
			label.Font = font
			label.Color = If(label.Key = "answer", keyColor, color)
			label.CalculateDimensions()
		Next
		For Each line As XLine In Lines
			line.Color = color
		Next
	End Sub

	Private Function SlotWidth(label As XLabel) As Integer
		' The answer slot is at least AnswerLineWidth wide, so the line has room when the answer
		' is short or hidden. Every slot adds a 2-unit gap: with a 10-wide answer and an
		' AnswerLineWidth of 40, the slot is 42.
		Return If(label.Key = "answer", Math.Max(label.Width, AnswerLineWidth), label.Width) + 2
	End Function

	Public Overrides Sub CalculateDimensions()
		Dim width, height As Integer
		For Each label As XLabel In Labels
			' Uses the same slot widths as SetLocationLeft, so the total width matches where the
			' labels are placed.
			width += SlotWidth(label)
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
			x += SlotWidth(label)
		Next
		Dim answer As XLabel = Labels("answer")
		Lines("answerLine").X1 = answer.Left
		' The line spans the answer slot without its 2-unit gap.
		Lines("answerLine").X2 = answer.Left + Math.Max(answer.Width, AnswerLineWidth)
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		For Each label As XLabel In Labels
			label.Top = top
		Next
		' The line sits at the bottom of the answer label so its text rests on it, and equal Y
		' values make it horizontal.
		Lines("answerLine").Y1 = top + Labels("answer").Height
		Lines("answerLine").Y2 = Lines("answerLine").Y1
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		Labels("answer").Color = keyColor
	End Sub

	Public Overrides Function AcquireStringSolution() As String
		Return LabelText("answer")
	End Function

	Public Overrides Function Edit() As Boolean
		Utilities.ShowNoEditorMessage()
		Return False
	End Function

End Class
