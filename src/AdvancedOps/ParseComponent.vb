' Holds one token of a pattern or equation: its kind, its Value and DisplayValue text, and Group,
' Level and operator flags.
Namespace AdvancedOps

    Public Class ParseComponent
        Implements ICloneable

        Public Property ParseType As AdvancedOpsComponentTypeEnumeration
        Public Property Symbol As Boolean
        Public Property Value As String = String.Empty
        Public Property DisplayValue As String = String.Empty
        Public Property Group As Int32
        Public Property Level As Int32
        Public Property IsOperator As Boolean
        Public Property IsHiddenOperator As Boolean

        Public Sub New()

        End Sub

        Public Sub New(ByVal type As AdvancedOpsComponentTypeEnumeration, ByVal value As String)
            ParseType = type
            Me.Value = value
        End Sub

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy; since every property is a string, enum, integer or
        ''' Boolean, the copy shares no mutable state.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim item As ParseComponent = Me.MemberwiseClone
            Return item
        End Function
    End Class

End Namespace
