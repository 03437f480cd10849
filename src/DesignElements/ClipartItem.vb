' Holds one clipart entry's thumbnail, file name, path and index; the name strings start empty.
Namespace DesignElements
Public Class ClipartItem
    Public Property Thumbnail As Image
    Public Property FileName As String = String.Empty
    Public Property FilePath As String = String.Empty
    Public Property ImageIndex As Integer

End Class
End Namespace
