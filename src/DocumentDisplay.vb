''' <summary>
''' Root of the display tree, holding the document's sections in a collection that cannot be
''' replaced. Dispose disposes that collection only once.
''' </summary>
Public Class DocumentDisplay
    Implements System.IDisposable

    Public ReadOnly Property Sections As New MyCollections.TCollection(Of DisplaySection)

    Private disposedValue As Boolean

    ''' <summary>
    ''' A repeated call finds disposedValue already True and skips the collection.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' call .Dispose() on any managed objects on the heap
                Me._sections.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
