''' <summary>
''' The epigraph editor's grid.
''' </summary>
Public Class MyDataGridView
    Inherits DataGridView
End Class
