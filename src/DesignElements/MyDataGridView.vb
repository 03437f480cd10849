''' <summary>
''' The epigraph editor's grid.
''' </summary>
Public Class MyDataGridView
    Inherits DataGridView
    Public Property SelectAllSignVisible As Boolean = True
    Public Property HighlightSelectedColumnHeaders As Boolean = True
End Class
