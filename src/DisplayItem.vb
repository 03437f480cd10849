''' <summary>
''' Wraps one Items.Item. Dispose only clears the reference and does not dispose the item.
''' </summary>
Public Class DisplayItem

    Public Property MyDataItem As Items.Item

    Public Sub New()

    End Sub

    Public Sub Dispose()
        Me.MyDataItem = Nothing
    End Sub

End Class
