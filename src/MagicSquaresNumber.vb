''' <summary>
''' Holds one cell's integer value and whether it is a shown hint.
''' </summary>
Public Class MagicSquaresNumber

    Public Property Value As Integer
    Public Property IsHint As Boolean

End Class
