''' <summary>
''' Represents an issue found in the spellcheck/checklist.
''' </summary>
Public Class EditorChecklistItem

    Implements ICloneable

#Region "--Constructor--"
    ''' <summary>
    ''' The parameterless constructor sets nothing, so a new item starts with Value as Nothing and
    ''' Checked as False until a caller assigns them.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "--Fields--"
    Private _value As String
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal Value As Boolean)
            _checked = Value
        End Set
    End Property
#End Region

#Region "Implements ICloneable"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObject As EditorChecklistItem

        'Create new shallow-copied object
        newObject = CType(Me.MemberwiseClone, EditorChecklistItem)

        ' The result is typed As Object, so callers must cast it back to EditorChecklistItem.
        Return newObject
    End Function
#End Region

End Class
