''' <summary> One picture of an image collection, and whether it is in use. </summary>
Public Class SmallImageItem
    Implements ICloneable

    Public Property Active As Boolean = True
    Public Property MyImage As Image

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
