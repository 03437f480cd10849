' Shows a cube-stack counting exercise: the stack drawing, the answer text below it and an answer
' line under the text, placed beside the numbering area of the base Exercise. The CubesValueSet
' supplies both the stack design and the solution. RefreshStructureFormat builds the CubeStack at
' a given cube size and measures the answer label, so it must run before CalculateDimensions,
' which sizes the exercise from the built stack and the measured label. SetLocationLeft and
' SetLocationTop place each part from the exercise's origin, and the Adjust methods shift every
' part by the same delta so they stay aligned.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties

Namespace Geometry
Public Class CubesExercise
	Inherits ZallaLor.MathResourceStudio7.Items.Exercise


#Region "Private variables"

	Private m_labelAnswer As New XLabel
	Private m_lineAnswer As New XLine

	Private m_stack As New CubeStack

	Private m_valueSet As New CubesValueSet


#End Region

#Region "Construction"

	''' <summary>
	''' The value set is kept by reference, so later changes to it show here until Clone copies it.
	''' </summary>
	Public Sub New(ByVal valueSet As CubesValueSet)
		m_valueSet = valueSet
	End Sub

#End Region

	Public Overrides Sub CreateStructure()
		m_labelAnswer.Alignment = StringAlignment.Near
	End Sub

	Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cubeSize As Integer, ByVal unitLabel As String)
		' The stack must be built before CalculateDimensions, because its Width and Height drive
		' the exercise size.
		m_stack.Build(m_valueSet.StackDesign, cubeSize)
		' For Solution "24" and unitLabel "cubes" the label reads "24 cubes".
		m_labelAnswer.Text = m_valueSet.Solution + " " + unitLabel
		' The label receives its own Font object built from the caller's name, size and style, not
		' the caller's instance.
		m_labelAnswer.Font = New Font(myFont.Name, myFont.Size, myFont.Style)
		m_labelAnswer.Color = keyColor
		m_labelAnswer.CalculateDimensions()
		m_lineAnswer.Color = color
	End Sub

	Public Overrides Sub CalculateDimensions()
		CalculateInnerWidth()
		CalculateInnerHeight()
	End Sub

	Private Sub CalculateInnerWidth()
		Dim newValue As Integer
		' A stack 120 wide and a label 80 wide give InnerWidth 120 and OuterWidth 120 plus the
		' numbering width.
		If m_stack.Width > m_labelAnswer.Width Then
			newValue = m_stack.Width
		Else
			newValue = m_labelAnswer.Width
		End If
		InnerWidth = newValue
		OuterWidth = newValue + Me.ExerciseNumberingAreaWidth
	End Sub

	Private Sub CalculateInnerHeight()
		' The 2 is the gap SetLocationTop leaves between stack and label, and the line's Width is
		' its thickness; a stack 100 high, a label 18 high and a 1-wide line give 121.
		InnerHeight = m_stack.Height + 2 + m_labelAnswer.Height + m_lineAnswer.Width
	End Sub

	Public Overrides Function AcquireAnswerLabelWidth() As Integer
		Return m_labelAnswer.Width
	End Function

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		' The stack, label and line all start just right of the numbering area.
		Dim columnLeftAdjusted As Integer = left + Me.ExerciseNumberingAreaWidth
		m_stack.SetLocationLeft(columnLeftAdjusted)
		m_labelAnswer.Left = left + Me.ExerciseNumberingAreaWidth
		m_lineAnswer.X1 = left + Me.ExerciseNumberingAreaWidth
		' The answer line runs to the right edge of the column, which can be wider than the
		' exercise itself.
		m_lineAnswer.X2 = left + columnWidth
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		m_stack.SetLocationTop(top)
		' The label sits directly below the stack after the same 2-pixel gap counted in
		' CalculateInnerHeight.
		m_labelAnswer.Top = top + m_stack.Height + 2
		' Y1 and Y2 are equal, so the line is horizontal along the bottom of the label.
		m_lineAnswer.Y1 = m_labelAnswer.Top + m_labelAnswer.Height
		m_lineAnswer.Y2 = m_labelAnswer.Top + m_labelAnswer.Height
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		' Only the answer text takes the key colour; the line keeps its own colour.
		m_labelAnswer.Color = keyColor
	End Sub

	Public Overrides Function Edit() As Boolean
		Utilities.ShowNoEditorMessage()
		' After the message this always reports False, since no editor exists for this exercise.
		Return False
	End Function

	Public Overrides Function AcquireStringSolution() As String
		Return m_valueSet.Solution
	End Function

	Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
		m_lineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
		m_lineAnswer.Color = answerLineOptions.MyAnswerLineColor
		m_lineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
		' This thickness also enters CalculateInnerHeight, so dimensions should be recalculated
		' after it changes.
		m_lineAnswer.Width = answerLineOptions.MyAnswerLineWidth
	End Sub

	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)
		m_stack.AdjustLocationLeft(leftAdjustment)
		m_labelAnswer.Left += leftAdjustment
		m_lineAnswer.X1 += leftAdjustment
		m_lineAnswer.X2 += leftAdjustment
	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)
		m_stack.AdjustLocationTop(topAdjustment)
		m_labelAnswer.Top += topAdjustment
		m_lineAnswer.Y1 += topAdjustment
		m_lineAnswer.Y2 += topAdjustment
	End Sub

	''' <summary>
	''' Each owned part, including the base ExerciseNumber label, is cloned so the copy can be laid
	''' out and disposed apart from the original.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim myNewCubesExercise As CubesExercise = CType(MemberwiseClone(), CubesExercise)
		myNewCubesExercise.m_valueSet = CType(m_valueSet.Clone, CubesValueSet)
		myNewCubesExercise.m_stack = CType(m_stack.Clone, CubeStack)
		myNewCubesExercise.m_labelAnswer = CType(m_labelAnswer.Clone, XLabel)
		myNewCubesExercise.m_lineAnswer = CType(m_lineAnswer.Clone, XLine)
		myNewCubesExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
		Return myNewCubesExercise
	End Function

	Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		'Draw exercise number:
		ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		'Draw cube stack:
		m_stack.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)
		' The answer text appears only when the key is drawn; the line depends on its own Visible
		' and Active flags.
		If drawKey = True Then m_labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		If m_lineAnswer.Visible = True And m_lineAnswer.Active = True Then m_lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
	End Sub

	Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
		Return Nothing
	End Function

#Region "IDisposable Support"
	' To detect redundant calls
	Private disposedValue As Boolean

	' IDisposable
	Protected Overrides Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' Child parts are disposed only when disposing is True and no earlier call has
				' run.
				If Not m_stack Is Nothing Then m_stack.Dispose()
				If Not m_labelAnswer Is Nothing Then m_labelAnswer.Dispose()
				If Not m_lineAnswer Is Nothing Then m_lineAnswer.Dispose()
			End If
		End If
		Me.disposedValue = True
	End Sub

#End Region


End Class
End Namespace
