''' <summary>
''' Sets the tab order of a form's controls from where they stand: across each row first, or down
''' each column first; the controls inside a container follow it.
''' </summary>
Public Class TabOrderManager

    Public Enum TabScheme
        None
        AcrossFirst
        DownFirst
    End Enum

    Private ReadOnly m_container As Control

    Public Sub New(container As Control)
        m_container = container
    End Sub

    Public Sub SetTabOrder(scheme As TabScheme)
        If scheme <> TabScheme.None Then SetTabOrder(m_container, scheme)
    End Sub

    Private Shared Sub SetTabOrder(parent As Control, scheme As TabScheme)
        Dim ordered = parent.Controls.Cast(Of Control)().
            OrderBy(Function(c) If(scheme = TabScheme.AcrossFirst, c.Top, c.Left)).
            ThenBy(Function(c) If(scheme = TabScheme.AcrossFirst, c.Left, c.Top)).ToList()
        For index As Integer = 0 To ordered.Count - 1
            ordered(index).TabIndex = index
            SetTabOrder(ordered(index), scheme)
        Next
    End Sub

End Class
