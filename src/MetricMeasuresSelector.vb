Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>Tree of the metric categories and their units; MetricMeasure reads the ticks back by position.</summary>
Public Class MetricMeasuresSelector

	Public Sub New(ByVal measures As TCollection(Of MetricMeasuresCategory))
		InitializeComponent()
		For Each category As MetricMeasuresCategory In measures
			Dim node As TreeNode = TreeView1.Nodes.Add(category.Name)
			node.Checked = category.Checked
			For Each unit As MetricMeasuresUnit In category.Units
				node.Nodes.Add(unit.Name).Checked = unit.Checked
			Next
			If category.IsExpanded Then node.Expand()
		Next
	End Sub

End Class
