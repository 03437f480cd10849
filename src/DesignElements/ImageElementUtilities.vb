' Holds one clipart collection shared within the assembly; the property hands out that same
' instance.
Namespace DesignElements
Friend Module ImageElementUtilities
    Private _clipartItems As New MyCollections.TCollection(Of ClipartItem)
    Public ReadOnly Property ClipartItems As MyCollections.TCollection(Of ClipartItem)
        Get
            Return (_clipartItems)
        End Get
    End Property
End Module
End Namespace
