' Builds a new collection of five default data labels, in the order Peaches, Apples, Pears,
' Oranges, Plums, each time it is called.
Namespace MakeABarGraph

    Module MakeBarGraphUtilities

        Public Function GetDefaultItems() As MyCollections.TCollection(Of DataLabel)
            Dim defaults = New MyCollections.TCollection(Of DataLabel)
            Dim d = New DataLabel
            d.Name = "Peaches"
            defaults.Add(d)

            ' d is pointed at a fresh DataLabel before each add, so every entry is a separate
            ' object.
            d = New DataLabel
            d.Name = "Apples"
            defaults.Add(d)

            d = New DataLabel
            d.Name = "Pears"
            defaults.Add(d)

            d = New DataLabel
            d.Name = "Oranges"
            defaults.Add(d)

            d = New DataLabel
            d.Name = "Plums"
            defaults.Add(d)

            Return defaults
        End Function

    End Module

End Namespace
