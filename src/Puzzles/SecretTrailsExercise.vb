' Represents one Secret Trails puzzle on the page by pairing a value set with a SecretTrailsTable
' that holds its layout. The owning set calls CreateStructure to load the values into the table,
' then RefreshStructureFormat to style it, then CalculateDimensions. Positioning and drawing pass
' through to the table, shifted right by the numbering area. The exercise has no editor and no
' text solution; its answer is the table drawn as an image.
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Puzzles
	Public Class SecretTrailsExercise
		Inherits Exercise

#Region " Public Properties "

		''' <summary>
		''' The puzzle's visual table; every size, position and drawing call here is delegated to
		''' it.
		''' </summary>
		Private m_table As New SecretTrailsTable

		Private _valueSet As New SecretTrailsValueSet

#End Region

#Region " Public Methods "

		''' <summary>
		''' Replaces the default value set with the given one; the table shows nothing from it until
		''' CreateStructure runs.
		''' </summary>
		Sub New(ByVal valueSet As SecretTrailsValueSet)
			_valueSet = valueSet
		End Sub

		Public Overrides Sub CreateStructure()
			m_table.ApplyValues(_valueSet)
		End Sub

		Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
			m_table.Refresh(font, color, keyColor, cellSize, _valueSet)
		End Sub

		Public Overrides Sub CalculateDimensions()
			Me.InnerHeight = m_table.Height
			Me.InnerWidth = m_table.Width
			' The outer width adds the numbering column that sits left of the table.
			Me.OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
		End Sub

		Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
			MyBase.SetLocationLeft(left, columnWidth)
			' The table starts after the numbering area so the number and the table do not
			' overlap.
			m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
		End Sub

		Public Overrides Sub SetLocationTop(ByVal top As Integer)
			MyBase.SetLocationTop(top)
			' Reads Me.Top after the base call, so the table follows the top the base settled on.
			m_table.SetLocationTop(Me.Top)
		End Sub

		Public Overrides Function Edit() As Boolean
			' Always declines editing after showing a message, so callers never see a change.
			Utilities.ShowNoEditorMessage()
			Return False
		End Function

		Public Overrides Function AcquireStringSolution() As String
			Return String.Empty
		End Function

		Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
			m_table.ApplyKeyColorChange(keyColor)
		End Sub

		Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			MyBase.AdjustLocationLeft(leftAdjustment)

			m_table.AdjustLocationLeft(leftAdjustment)
		End Sub

		Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			MyBase.AdjustLocationTop(topAdjustment)

			m_table.AdjustLocationTop(topAdjustment)
		End Sub

		Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
			' Moves the table to the origin because AcquireImageSolution draws it with zero
			' offsets; the width and height then get small fixed margins.
			m_table.SetLocationLeft(0)
			m_table.SetLocationTop(0)

			Dim myWidth As Integer = m_table.Width + 6
			Dim myHeight As Integer = m_table.Height + 2

			Dim answerBlockSizingInfo As New CumulativeAnswerBlockSizingInfo(myWidth, myHeight, True, 0, False)
			Return answerBlockSizingInfo
		End Function

		Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
			Using myStringFormat As New StringFormat()
				' Drawn at zoom 1 with the key shown and not for a printer.
				m_table.Draw(myGraphics, 0, 0, 1.0!, myStringFormat, True, False)
			End Using
		End Sub

		Public Overrides Function Clone() As Object
			' The value set, table and number label are each cloned so the copy does not share
			' them with the original.
			Dim clonedExercise As SecretTrailsExercise = CType(Me.MemberwiseClone, SecretTrailsExercise)

			clonedExercise._valueSet = CType(_valueSet.Clone, SecretTrailsValueSet)

			'icky but a rather quick fix
			clonedExercise.m_table = CType(Me.m_table.Clone, SecretTrailsTable)

			clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

			Return clonedExercise
		End Function

		Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
			'Draw the exercise number.
			Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

			'Draw the table.
			m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		End Sub

		Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
			Return Nothing
		End Function

#End Region
	End Class
End Namespace
