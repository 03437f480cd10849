''' <summary>
''' Sets the tab order of a form's controls from where they lie: across each line first, or down
''' each column first, container by container.
''' </summary>
Public Class TabOrderManager

    Public Enum TabScheme
        None
        AcrossFirst
        DownFirst
    End Enum

    Private ReadOnly _container As Control

    Public Sub New(container As Control)
        _container = container
    End Sub

    Public Sub SetTabOrder(scheme As TabScheme)
        If scheme = TabScheme.None Then Return
        SetTabOrder(_container, scheme)
    End Sub

    Private Shared Sub SetTabOrder(container As Control, scheme As TabScheme)
        Dim children As New List(Of Control)(container.Controls.Cast(Of Control)())
        If scheme = TabScheme.AcrossFirst Then
            children.Sort(Function(a, b) If(a.Top <> b.Top, a.Top.CompareTo(b.Top), a.Left.CompareTo(b.Left)))
        Else
            children.Sort(Function(a, b) If(a.Left <> b.Left, a.Left.CompareTo(b.Left), a.Top.CompareTo(b.Top)))
        End If
        For i As Integer = 0 To children.Count - 1
            children(i).TabIndex = i
            If children(i).HasChildren Then SetTabOrder(children(i), scheme)
        Next
    End Sub

End Class
