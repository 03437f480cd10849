''' <summary>
''' Wraps a MeanMedianModeValueSet as a worksheet exercise and hands its layout, formatting and
''' drawing to a MeanMedianModeTable. CreateStructure must run before CalculateDimensions, because
''' the sizes are copied from the table after Build fills it. Every positioning call moves both the
''' base exercise and the table, so the two stay aligned. The table always sits to the right of the
''' numbering area. Edit only shows a message and returns False, and WriteXml returns Nothing.
''' </summary>
Public Class MeanMedianModeExercise
	Inherits Items.Exercise
	Private m_valueSet As MeanMedianModeValueSet
	Private m_Table As MeanMedianModeTable = New MeanMedianModeTable()

	Public Sub New(ByVal valueSet As MeanMedianModeValueSet)

		m_valueSet = valueSet
	End Sub

	Public Overrides Sub CreateStructure()
		m_Table.Build(m_valueSet)
	End Sub

	Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		m_Table.Refresh(font, color, keyColor)
	End Sub

	Public Overrides Sub CalculateDimensions()
		InnerHeight = m_Table.Height
		InnerWidth = m_Table.Width
		' The outer width adds the numbering area, so column layout leaves room for the exercise
		' number. The inner sizes cover the table alone.
		OuterWidth = m_Table.Width + ExerciseNumberingAreaWidth
	End Sub

	Public Overrides Function AcquireAnswerLabelWidth() As Integer
		Return 0
	End Function

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		' For example, left 50 with a numbering width of 30 puts the table at 80.
		m_Table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		m_Table.SetLocationTop(top)
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		m_Table.ApplyKeyColorChange(keyColor)
	End Sub

	Public Overrides Function Edit() As Boolean
		Utilities.ShowNoEditorMessage()
		Return False
	End Function

	Public Overrides Function AcquireStringSolution() As String
		Dim mySolution As String = String.Empty
		' Builds "label value" pairs joined by a comma and two spaces, with no separator after the
		' last pair. An empty set gives an empty string.
		For i = 0 To m_valueSet.Elements.Count - 1
			mySolution += m_valueSet.Elements(i).Label
			mySolution += " "
			mySolution += m_valueSet.Elements(i).Value
			If i < m_valueSet.Elements.Count - 1 Then
				mySolution += ",  "
			End If
		Next
		Return mySolution
	End Function

	Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
		m_Table.SetAnswerLineVisibility(answerLineOptions.MyAnswerLineVisibility)
	End Sub

	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)
		m_Table.AdjustLocationLeft(leftAdjustment)
	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)
		m_Table.AdjustLocationTop(topAdjustment)
	End Sub

	Public Overrides Function Clone() As Object
		' MemberwiseClone copies only references, so the value set, table and number are cloned
		' separately and are not shared with this instance.
		Dim clonedItem As MeanMedianModeExercise = MemberwiseClone()
		clonedItem.m_valueSet = m_valueSet.Clone()
		clonedItem.m_Table = m_Table.Clone()
		clonedItem.ExerciseNumber = ExerciseNumber.Clone()
		Return clonedItem
	End Function

	Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		' The number and the table get the same offsets and zoom, and their own left positions
		' keep them apart.
		ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		m_Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
	End Sub

	Public Overrides Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
		Return Nothing
	End Function
End Class
