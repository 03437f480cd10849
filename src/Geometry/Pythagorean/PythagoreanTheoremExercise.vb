' Lays out and draws one Pythagorean exercise: a triangle shape, then below it a label and the
' missing-side answer, then an answer line. The constructor picks the shape from the value set's
' ShapeType and takes the answer from that shape. After that, RefreshStructureFormat,
' CalculateDimensions, SetLocationLeft and SetLocationTop must run in that order, since each needs
' sizes or positions from the step before. The Adjust methods then move every part by the same
' offset.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Geometry.Pythagorean
Public Class PythagoreanTheoremExercise
	Inherits Items.Exercise


	Private m_valueSet As New PythagoreanTheoremValueSet
	''' <summary>
	''' Assigned only by the constructor that takes a value set. Every layout, drawing and cloning
	''' method dereferences it.
	''' </summary>
	Private m_shape As Shape

	Private m_fractionAnswer As New XFractionLabel
	Private m_labelAnswer As New XLabel
	Private m_lineAnswer As New XLine

	Public Sub New()
	End Sub

	Public Sub New(valueSet As PythagoreanTheoremValueSet)
		m_valueSet = valueSet
		Select Case m_valueSet.ShapeType
			Case PythagoreanTheoremValueSet.ShapeTypeEnumeration.Default
				m_shape = New ShapeTriangleRight
			Case PythagoreanTheoremValueSet.ShapeTypeEnumeration.Alternate
				m_shape = New ShapeTriangleRightFlip
		End Select
		m_shape.SetValues(m_valueSet)
		' The answer comes from the shape after SetValues, so it reflects the side that the shape
		' leaves unlabeled.
		m_fractionAnswer = m_shape.AcquireValueForMissingSide
	End Sub

	Public Overrides Sub CreateStructure()
		m_labelAnswer.Alignment = System.Drawing.StringAlignment.Center
	End Sub

	''' <summary>
	''' The answer label and fraction use the key color because they appear only when the key is
	''' drawn. The shape gets the line color separately.
	''' </summary>
	Public Sub RefreshStructureFormat(font As System.Drawing.Font, reducedFont As System.Drawing.Font, color As System.Drawing.Color, keyColor As System.Drawing.Color, lineColor As System.Drawing.Color)
		m_shape.RefreshStructureFormat(font, reducedFont, color, keyColor, lineColor)
		m_shape.SetMeasurementUnit(m_valueSet.MeasurementUnit)
		m_fractionAnswer.Update(font, reducedFont, keyColor, keyColor)
		m_fractionAnswer.Unit.Text = m_valueSet.MeasurementUnit

		m_labelAnswer.Text = My.Resources.LabelSide
		m_labelAnswer.Font = font
		m_labelAnswer.Color = keyColor

		m_lineAnswer.Color = color
	End Sub

	Public Overrides Sub CalculateDimensions()
		m_shape.CalculateDimensions()
		m_fractionAnswer.CalculateDimensions()
		m_labelAnswer.CalculateDimensions()

		CalculateInnerWidth()
		CalculateInnerHeight()
	End Sub
	Private Sub CalculateInnerWidth()
		Dim workWidth As Integer = m_shape.Width
		Me.InnerWidth = workWidth
		Me.OuterWidth = workWidth + Me.ExerciseNumberingAreaWidth
	End Sub
	Private Sub CalculateInnerHeight()
		' Height stacks the shape, the answer row and the answer line's thickness, plus 2. For
		' example, 150 + 20 + 1 + 2 = 173.
		Me.InnerHeight = m_shape.Height + m_fractionAnswer.Height + m_lineAnswer.Width + 2
	End Sub

	''' <summary>
	''' Everything starts right of the numbering area. The fraction sits 2 units past the label's
	''' exact width. The answer line runs to the column's right edge; for example, with left 100,
	''' numbering width 30 and column width 250, X1 = 130 and X2 = 350.
	''' </summary>
	Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)

		Dim workingLeft As Integer = left + Me.ExerciseNumberingAreaWidth

		m_shape.SetLocationLeft(workingLeft)
		m_labelAnswer.Left = workingLeft
		m_fractionAnswer.SetHorizontalLeft(workingLeft + m_labelAnswer.ExactWidth + 2)

		m_lineAnswer.X1 = left + Me.ExerciseNumberingAreaWidth
		m_lineAnswer.X2 = left + columnWidth
	End Sub
	''' <summary>
	''' The answer row sits 4 units below the shape. The label's top is aligned with the fraction's
	''' cardinal number, and the line is placed 4 units below the label's bottom.
	''' </summary>
	Public Overrides Sub SetLocationTop(top As Integer)
		MyBase.SetLocationTop(top)

		m_shape.SetLocationTop(top)

		m_fractionAnswer.SetLocationTop(top + m_shape.Height + 4)

		m_labelAnswer.Top = m_fractionAnswer.CardinalNumber.Top
		m_lineAnswer.Y1 = m_labelAnswer.Top + m_labelAnswer.Height + 4
		m_lineAnswer.Y2 = m_lineAnswer.Y1
	End Sub

	''' <summary>
	''' Only the answer parts are recolored; the shape keeps the colors from RefreshStructureFormat.
	''' </summary>
	Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
		m_fractionAnswer.SetColor(keyColor)
		m_labelAnswer.Color = keyColor
	End Sub


	Public Overrides Function Edit() As Boolean
		Utilities.ShowNoEditorMessage()
		Return False
	End Function

	''' <summary>
	''' Produces the answer-bank text: "S=" followed by the fraction's string form.
	''' </summary>
	Public Overrides Function AcquireStringSolution() As String
		Dim answer As String
		answer = "S=" & m_fractionAnswer.ToString
		Return answer
	End Function

	Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
		m_lineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
		m_lineAnswer.Color = answerLineOptions.MyAnswerLineColor
		m_lineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
		m_lineAnswer.Width = answerLineOptions.MyAnswerLineWidth
	End Sub

	Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)

		m_shape.AdjustLocationLeft(leftAdjustment)
		m_fractionAnswer.AdjustLocationLeft(leftAdjustment)
		m_labelAnswer.Left += leftAdjustment
		m_lineAnswer.X1 += leftAdjustment
		m_lineAnswer.X2 += leftAdjustment
	End Sub

	Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)

		m_shape.AdjustLocationTop(topAdjustment)
		m_fractionAnswer.AdjustLocationTop(topAdjustment)
		m_labelAnswer.Top += topAdjustment
		m_lineAnswer.Y1 += topAdjustment
		m_lineAnswer.Y2 += topAdjustment
	End Sub

	''' <summary>
	''' Every drawable part is cloned, so the copy can be repositioned or recolored without moving
	''' the original.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim obj As PythagoreanTheoremExercise = DirectCast(MyBase.MemberwiseClone, PythagoreanTheoremExercise)
		obj.m_valueSet = DirectCast(m_valueSet.Clone, PythagoreanTheoremValueSet)
		obj.m_shape = DirectCast(m_shape.Clone, Shape)
		obj.m_fractionAnswer = DirectCast(m_fractionAnswer.Clone, XFractionLabel)
		obj.m_labelAnswer = DirectCast(m_labelAnswer.Clone, XLabel)
		obj.m_lineAnswer = DirectCast(m_lineAnswer.Clone, XLine)
		obj.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
		Return obj
	End Function

	''' <summary>
	''' The label and answer are drawn only for the key. The shape, number and answer line, when
	''' visible, appear on both student and key pages.
	''' </summary>
	Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
		Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		m_shape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

		If drawKey = True Then
			m_labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
			m_fractionAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		End If

		If m_lineAnswer.Visible Then
			m_lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
		End If
	End Sub

	''' <summary>
	''' Returns Nothing without writing. The set's WriteElement saves the value sets, and exercises
	''' are rebuilt from them after opening.
	''' </summary>
	Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
		Return Nothing
	End Function

End Class
End Namespace
