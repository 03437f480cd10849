' Shows a counting exercise as a grid. Cell values from the values table are formatted into the
' flex table, and two corner cells chosen by the counting direction are flagged as answers unless
' first and last are shown; then the table is redrawn. CreateStructure must run before
' RefreshStructureFormat so the flex table has cells to fill. Edit changes the counting values
' through a dialog, WriteXml saves them with the hints, and Clone gives each copy its own grid.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Globalization

Public Class CountingTableExercise
	Inherits TableExercise

	''' <summary>
	''' The direction is kept so later edits and refreshes reuse it; showFirstLast can be changed
	''' afterwards through ApplyShowFirstLast.
	''' </summary>
	Public Sub New(ByVal valuesTable As ValuesTable, ByVal showFirstLast As Boolean, ByVal countingDirection As CountingDirectionEnumeration)
		Name = "CountingTable"
		MyValuesTable = valuesTable
		m_showFirstLast = showFirstLast
		m_countingDirection = countingDirection
	End Sub

	Public Overrides Sub CreateStructure()
		MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
		Dim v As String = String.Empty
		For i = 0 To MyValuesTable.Cells.Count - 1
			' Group separator with at least one digit, so 1234 shows as 1,234 in an English
			' culture and 0 shows as 0.
			v = MyValuesTable.Cells(i).Value.ToString("###,##0", System.Globalization.CultureInfo.CurrentCulture)
			MyFlexTable.Cells(i).Text = v
		Next
		Dim columns As Integer = MyFlexTable.Columns.Count
		Dim rows As Integer = MyFlexTable.Rows.Count
		Dim index As Integer
		' The indexes assume columns * rows cells. With 4 columns and 3 rows, TopLeft and
		' BottomRight mark cells 0 and 11, while TopRight and BottomLeft mark cells 3 and 8.
		Select Case m_countingDirection
			Case CountingDirectionEnumeration.TopLeft
				MyFlexTable.Cells(0).Answer = Not m_showFirstLast  'Value used to hide the first and last.
				MyFlexTable.Cells(MyFlexTable.Cells.Count - 1).Answer = Not m_showFirstLast
			Case CountingDirectionEnumeration.TopRight
				index = columns - 1
				MyFlexTable.Cells(index).Answer = Not m_showFirstLast
				index = MyFlexTable.Cells.Count - columns
				MyFlexTable.Cells(index).Answer = Not m_showFirstLast
			Case CountingDirectionEnumeration.BottomLeft
				index = columns - 1
				MyFlexTable.Cells(index).Answer = Not m_showFirstLast
				index = (columns * rows) - columns
				MyFlexTable.Cells(index).Answer = Not m_showFirstLast
			Case CountingDirectionEnumeration.BottomRight
				index = (columns * rows) - 1
				MyFlexTable.Cells(index).Answer = Not m_showFirstLast
				index = 0
				MyFlexTable.Cells(index).Answer = Not m_showFirstLast
		End Select
		MyFlexTable.Refresh(font, color, keyColor, cellSize, MyValuesTable.Instructions)
	End Sub

	''' <summary>
	''' Only stores the flag; the grid changes on the next RefreshStructureFormat.
	''' </summary>
	Public Sub ApplyShowFirstLast(ByVal showFirstLast As Boolean)
		m_showFirstLast = showFirstLast
	End Sub

	Public Overrides Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
		If writer IsNot Nothing Then
			'Exercise root.
			writer.WriteStartElement("Exercise")

			'ValuesTable.
			writer = MyValuesTable.WriteDataToXml(writer)

			'Hints.
			writer = MyHintsCollection.WriteDataToXml(writer)

			writer.WriteEndElement()  'End Exercise root.

		End If
		Return writer
	End Function

	''' <summary>
	''' Edit the components of this exercise.
	''' </summary>
	Public Overrides Function Edit() As Boolean
		Using tableEditor As New CountingTableEditor
		tableEditor.GroupBox1.Text = ExerciseNumber.Text
		tableEditor.TextBox1.Text = CStr(MyValuesTable.CountFrom)
		tableEditor.TextBox2.Text = CStr(MyValuesTable.CountBy)
		tableEditor.TextBox3.Text = MyValuesTable.Instructions
		Dim diag As DialogResult = tableEditor.ShowDialog()
		If diag = Windows.Forms.DialogResult.OK Then
			' An empty first box leaves the values untouched and returns False; non-numeric text
			' in either number box makes CInt throw.
			If tableEditor.TextBox1.Text <> String.Empty Then
				Dim x As Integer = CInt(tableEditor.TextBox1.Text.Trim)
				Dim y As Integer = CInt(tableEditor.TextBox2.Text.Trim)
				Dim z As String = tableEditor.TextBox3.Text.Trim
				MyValuesTable.SetCountingValues(x, y, z, m_countingDirection)
				Return True
			End If
		End If
		End Using
		Return False
	End Function

	Public Overrides Function Clone() As Object
		' MemberwiseClone shares every reference, so the grid, hints and number label are cloned
		' separately; the values table stays shared between the copies.
		Dim cloned As CountingTableExercise = DirectCast(MemberwiseClone(), CountingTableExercise)
		cloned.MyFlexTable = DirectCast(MyFlexTable.Clone, FlexTable)
		cloned.MyHintsCollection = DirectCast(MyHintsCollection.Clone, MySystem.Hints)
		cloned.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
		Return cloned
	End Function

#Region "Fields"

	Private m_showFirstLast As Boolean
	Private m_countingDirection As CountingDirectionEnumeration

#End Region

End Class
