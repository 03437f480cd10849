' Supplies the default data labels for a new line graph: a fresh collection of twelve DataLabel
' entries named January through December in calendar order.
Namespace MakeALineGraph
Module MakeLineGraphUtilities
    Public Function GetDefaultItems() As MyCollections.TCollection(Of DataLabel)
        Dim dataLabels As New MyCollections.TCollection(Of DataLabel)
        Dim dataLabel As New DataLabel
        dataLabel.Name = "January"
        dataLabels.Add(dataLabel)
        ' A new DataLabel is created before each name is set; reusing the first object would add
        ' the same instance twelve times, all ending up named December.
        dataLabel = New DataLabel()
        dataLabel.Name = "February"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel
        dataLabel.Name = "March"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel
        dataLabel.Name = "April"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "May"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "June"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "July"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "August"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "September"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "October"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "November"
        dataLabels.Add(dataLabel)
        dataLabel = New DataLabel()
        dataLabel.Name = "December"
        dataLabels.Add(dataLabel)
        ' Each call builds and returns a new collection, so a caller can change it without
        ' affecting later defaults.
        Return dataLabels
    End Function
End Module
End Namespace
