' Holds nine independent on/off flags and compares values by all nine. Equals checks the runtime
' type, then defers to the = operator, while <> tests the same pairs with the opposite result.
Namespace Structures
Public Structure ApplyFormatChange
    Public Property Exercises As Boolean
    Public Property Numbering As Boolean
    Public Property Instructions As Boolean
    Public Property AnswerBanks As Boolean
    Public Property TextBlocks As Boolean
    Public Property Quotes As Boolean
    Public Property Titles As Boolean
    Public Property DividerLines As Boolean
    Public Property LayoutTables As Boolean

    ''' <summary>
    ''' A value of another type, or Nothing, returns False here, so the DirectCast below only ever
    ''' sees this structure.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing OrElse Not Me.[GetType]().Equals(obj.[GetType]()) Then
            Return False
        End If

        Return Me = DirectCast(obj, ApplyFormatChange)
    End Function

    ''' <summary>
    ''' A constant hash keeps equal values hashing alike, but puts every value in one hash bucket.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return 0
    End Function

    Public Shared Operator =(obj1 As ApplyFormatChange, obj2 As ApplyFormatChange) As Boolean
        ' True only if all nine flags match; values differing only in Titles compare unequal.
        If obj1.Exercises = obj2.Exercises And obj1.Numbering = obj2.Numbering And obj1.Instructions = obj2.Instructions And
           obj1.AnswerBanks = obj2.AnswerBanks And obj1.TextBlocks = obj2.TextBlocks And obj1.Quotes = obj2.Quotes And
           obj1.Titles = obj2.Titles And obj1.DividerLines = obj2.DividerLines And obj1.LayoutTables = obj2.LayoutTables Then
            Return True
        Else
            Return False
        End If
    End Operator

    Public Shared Operator <>(obj1 As ApplyFormatChange, obj2 As ApplyFormatChange) As Boolean
        ' Checks the same nine pairs as =, so it always returns its opposite.
        If obj1.Exercises = obj2.Exercises AndAlso obj1.Numbering = obj2.Numbering AndAlso obj1.Instructions = obj2.Instructions AndAlso
           obj1.AnswerBanks = obj2.AnswerBanks AndAlso obj1.TextBlocks = obj2.TextBlocks AndAlso obj1.Quotes = obj2.Quotes AndAlso
           obj1.Titles = obj2.Titles AndAlso obj1.DividerLines = obj2.DividerLines AndAlso obj1.LayoutTables = obj2.LayoutTables Then
            Return False
        Else
            Return True
        End If
    End Operator

End Structure
End Namespace
