Namespace Probability

    ''' <summary>One slice of a spinner: its angle, its label and whether the pointer stops on it.</summary>
    Public Class SpinnerSector
        Implements ICloneable

        Public Property SweepAngle As Single
        Public Property Text As String = String.Empty
        Public Property IsHit As Boolean

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

End Namespace
