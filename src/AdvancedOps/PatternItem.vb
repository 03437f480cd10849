' Holds one pattern string with an Active flag; Clone returns a shallow memberwise copy.
Namespace AdvancedOps


#Region "CLASS PatternItem"
    Public Class PatternItem
        Implements ICloneable

        Public Property Value As String
        Public Property Active As Boolean

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim item As PatternItem = Me.MemberwiseClone
            Return item
        End Function
    End Class
#End Region

End Namespace
