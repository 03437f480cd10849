''' <summary>
''' Read-only, borderless, centered text box for one table-drill cell, limited to three characters
''' and remembering the column, row and cell index given to its constructor.
''' </summary>
Public Class TableDrillTextBox
	Inherits TextBox

	Public Sub New(column As Integer, row As Integer, cell As Integer)
		Dim tablePadding As New Padding(0, 4, 0, 0)
		Dock = DockStyle.Fill
		Margin = tablePadding
		TextAlign = HorizontalAlignment.Center
		BorderStyle = BorderStyle.None
		MaxLength = 3
		BackColor = Color.White
		ForeColor = Color.Red
		Me.ReadOnly = True  'Locked by default.
		TabStop = False
		Me.Column = column
		Me.Row = row
		Me.Cell = cell
	End Sub


	Public Property Column As Integer
	Public Property Row As Integer
	Public Property Cell As Integer

End Class
