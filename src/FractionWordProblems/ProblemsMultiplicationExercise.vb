' Lays out and draws one fraction multiplication word problem: a problem label, a solution label
' shown only in the answer key, and an optional answer line below the solution. The text comes
' from the value set passed to the constructor. The calls need this order: CreateStructure makes
' the two keyed labels, RefreshStructureFormat fills and measures them, ReCalculateDimensions
' wraps them to a width, and SetLocationLeft and SetLocationTop place the labels and the line. The
' adjust methods then move everything by the same offset, and Clone copies each owned part so that
' copies lay out on their own.
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Fractions.FractionUtilities
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace FractionWordProblems
	Public Class ProblemsMultiplicationExercise
		Inherits Exercise

		Private m_labels As New XRichLabelCollection
		Private m_answerLine As New XLine
		''' <summary>
		''' This instance is replaced by the value set passed to the constructor.
		''' </summary>
		Private m_valueSet As New ProblemsMultiplicationValueSet

		Public Sub New(ByVal valueSet As ProblemsMultiplicationValueSet)
			m_valueSet = valueSet
		End Sub

		Public Overrides Sub CreateStructure()
			' Clearing first means a repeated call rebuilds the same two keys instead of adding
			' them a second time.
			m_labels.Clear()

			Dim problem As New XRichLabel
			problem.Alignment = StringAlignment.Near

			Me.m_labels.Add(problem, "problem")

			problem = New XRichLabel
			problem.Alignment = StringAlignment.Near
			Me.m_labels.Add(problem, "solution")
		End Sub

		''' <summary>
		''' Needs CreateStructure to have run first, because both labels are looked up by key. The
		''' problem is drawn in myColor and the solution in the key color.
		''' </summary>
		Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal myKeyColor As Color)
			If myFont Is Nothing Then
				' With no font given, a 12-point sans-serif font is used for both labels.
				myFont = FontUtilities.GetFullStyleSansSerifFont(12)
			End If

			Me.Color = myColor
			Me.m_labels("problem").Text = m_valueSet.ProblemText
			Me.m_labels("problem").Rtf = RichTextUtilities.TextToRtf(m_valueSet.ProblemText, myFont, myColor)
			Me.m_labels("problem").Font = myFont
			Me.m_labels("problem").Color = myColor
			Me.m_labels("problem").CalculateInitialDimensions()

			Me.m_labels("solution").Text = m_valueSet.Solution
			Me.m_labels("solution").Rtf = RichTextUtilities.TextToRtf(m_valueSet.Solution, myFont, myKeyColor)
			Me.m_labels("solution").Font = myFont
			Me.m_labels("solution").Color = myKeyColor
			Me.m_labels("solution").CalculateInitialDimensions()
		End Sub

		Public Overrides Sub CalculateDimensions()
			Me.CalculateInnerWidthHorizontal()
			Me.CalculateInnerHeightHorizontal()
		End Sub

		Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
			' The labels get the width left after the numbering area, for example 400 - 30 = 370.
			Dim cw As Integer = newWidth - Me.ExerciseNumberingAreaWidth
			Me.m_labels("problem").Width = cw
			Me.m_labels("solution").Width = cw
			Me.m_labels("problem").CreateRichTextLines(cw, False, False, True, 5)
			Me.m_labels("solution").CreateRichTextLines(cw, False, True, True, 5)
			Me.CalculateInnerWidthHorizontal()
			Me.CalculateInnerHeightHorizontal()
		End Sub

		Private Sub CalculateInnerWidthHorizontal()
			' The width comes from the problem label alone. Its outer width adds the numbering
			' area back, so 370 gives 400.
			Dim cw As Integer = m_labels("problem").Width
			InnerWidth = cw
			OuterWidth = cw + Me.ExerciseNumberingAreaWidth
		End Sub

		''' <summary>
		''' Height is problem + 10 + solution, plus, if the line is visible, its width and 20% of
		''' the solution height. Example: 40 + 10 + 20 + 2 + 4 = 76. The 10 and 0.2 match the gap
		''' and the line offset used in SetLocationTop.
		''' </summary>
		Private Sub CalculateInnerHeightHorizontal()
			Me.InnerHeight = Me.m_labels("problem").Height
			Me.InnerHeight += 10
			Me.InnerHeight += Me.m_labels("solution").Height
			If Me.m_answerLine.Visible Then
				Me.InnerHeight += Me.m_answerLine.Width + CInt(Me.m_labels("solution").Height * 0.2)
			End If
		End Sub

		Public Overrides Function AcquireAnswerLabelWidth() As Integer
			Return Me.m_labels("solution").Width
		End Function

		Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
			MyBase.SetLocationLeft(left, columnWidth)
			Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth
			m_labels("problem").SetLocationLeft(labelLeft)
			m_labels("solution").SetLocationLeft(labelLeft)
			' The line starts at the solution's left and spans the column minus the numbering
			' area. With left 100, numbering 30 and column 300, X1 is 130 and X2 is 130 + 300 - 30
			' = 400.
			Me.m_answerLine.X1 = Me.m_labels("solution").Left
			Me.m_answerLine.X2 = Me.m_labels("solution").Left + columnWidth - Me.ExerciseNumberingAreaWidth
		End Sub

		Public Overrides Sub SetLocationTop(ByVal top As Integer)
			MyBase.SetLocationTop(top)
			Me.m_labels("problem").SetLocationTop(top)
			Me.m_labels("solution").SetLocationTop(top + m_labels("problem").Height + 10)
			' The line sits 1.2 solution heights below the solution's top, 20% below its bottom.
			' With top 50 and height 20, both Y values are 74.
			Me.m_answerLine.Y1 = Me.m_labels("solution").Top + CInt(Me.m_labels("solution").Height * 1.2)
			Me.m_answerLine.Y2 = Me.m_labels("solution").Top + CInt(Me.m_labels("solution").Height * 1.2)
		End Sub

		Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
			Me.m_labels("solution").Color = keyColor
		End Sub

		Public Overrides Function Edit() As Boolean
			Utilities.ShowNoEditorMessage()
			Return False
		End Function

		Public Overrides Function AcquireStringSolution() As String
			' The plain-text answer is the solution text with its braces and spacing markers
			' removed.
			Return FractionUtilities.StripBracesAndSpacingMarker(Me.m_valueSet.Solution)
		End Function

		Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
			Me.m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
			Me.m_answerLine.Color = answerLineOptions.MyAnswerLineColor
			Me.m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
			Me.m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
		End Sub

		Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			MyBase.AdjustLocationLeft(leftAdjustment)

			' Every label and both line ends move by the same amount, so the layout set by
			' SetLocationLeft keeps its shape.
			For Each label As XRichLabel In m_labels
				label.AdjustLocationLeft(leftAdjustment)
			Next
			Me.m_answerLine.X1 += leftAdjustment
			Me.m_answerLine.X2 += leftAdjustment
		End Sub

		Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			MyBase.AdjustLocationTop(topAdjustment)

			For Each label As XRichLabel In m_labels
				label.AdjustLocationTop(topAdjustment)
			Next
			Me.m_answerLine.Y1 += topAdjustment
			Me.m_answerLine.Y2 += topAdjustment
		End Sub

		Public Overrides Function Clone() As Object
			' MemberwiseClone shares references, so the value set, labels, answer line and number
			' label are each replaced with their own clones.
			Dim exercise As ProblemsMultiplicationExercise = DirectCast(Me.MemberwiseClone(), ProblemsMultiplicationExercise)
			exercise.m_valueSet = DirectCast(Me.m_valueSet.Clone(), ProblemsMultiplicationValueSet)
			exercise.m_labels = DirectCast(Me.m_labels.Clone(), XRichLabelCollection)

			exercise.m_answerLine = DirectCast(Me.m_answerLine.Clone(), XLine)
			exercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)

			Return exercise
		End Function

		Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
			Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
			For Each label As XRichLabel In m_labels
				' The solution label is drawn only for the key. The answer line below depends only
				' on its own visibility, not on drawKey.
				If label.Key = "solution" Then
					If drawKey Then
						label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
					End If
				Else
					label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
				End If
			Next

			If Me.m_answerLine.Visible Then
				Me.m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
			End If
		End Sub

		Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
			Return Nothing
		End Function

	End Class
End Namespace
