Namespace Components
''' <summary>
''' Labels of an item, looked up by index or by key (the first label with that key).
''' </summary>
Public Class XLabelCollection
    Inherits ObjectModel.Collection(Of XLabel)
    Implements IDisposable, ICloneable

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As New XLabelCollection
        For Each label As XLabel In Me
            copy.Add(DirectCast(label.Clone, XLabel))
        Next
        Return copy
    End Function

    Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String)
        If item Is Nothing Then Throw New ArgumentNullException("item")
        item.Key = key
        MyBase.Add(item)
    End Sub

    ''' <summary> The type is kept in the label's Tag1. </summary>
    Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String, ByVal type As String)
        Add(item, key)
        item.Tag1 = type
    End Sub

    ''' <summary> A missing key returns Nothing. </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLabel
        Get
            For Each label As XLabel In Me
                If label.Key = key Then Return label
            Next
            Return Nothing
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each label As XLabel In Me
            If label IsNot Nothing Then label.Dispose()
        Next
        Me.Clear()
    End Sub

End Class

''' <summary>
''' Lines of an item, looked up by index or by key (the first line with that key).
''' </summary>
Public Class XLineCollection
    Inherits ObjectModel.Collection(Of XLine)
    Implements IDisposable, ICloneable

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As New XLineCollection
        For Each line As XLine In Me
            copy.Add(DirectCast(line.Clone, XLine))
        Next
        Return copy
    End Function

    Public Overloads Sub Add(ByVal item As XLine, ByVal key As String)
        If item Is Nothing Then Throw New ArgumentNullException("item")
        item.Key = key
        MyBase.Add(item)
    End Sub

    ''' <summary> A missing key returns Nothing. </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLine
        Get
            For Each line As XLine In Me
                If line.Key = key Then Return line
            Next
            Return Nothing
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each line As XLine In Me
            If line IsNot Nothing Then line.Dispose()
        Next
        Me.Clear()
    End Sub

End Class
End Namespace
