' Holds the layout state of one column in a section: fixed geometry set when the section is built,
' a running position that grows as content is placed, and the element segments placed in it, which
' it draws in collection order.
Imports ZallaLor.MathResourceStudio7.MyCollections

Public Class PageSectionColumn
    Public Property Index As Integer
    Public Property PageNumber As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property RollbackHeight As Integer
    Public Property MaxHeight As Integer
    Public Property MaxUsableSpace As Integer
    Public Property Left As Integer
    Public Property AbsoluteTop As Integer
    Public Property IncrementedAbsoluteTop As Integer
    Public Property Top As Integer
    Public Property CurrentTop As Integer
    Public Property PageInitialTop As Integer
    Public Property SpaceRemaining As Integer
    Public Property SoftSpaceRemaining As Integer
    Public ReadOnly Property ElementSegments As New TCollection(Of PageElementSegment)
    Public Property CurrentElementSegment As PageElementSegment

    ''' <summary>
    ''' Advances every running measure by one amount. For example, an increment of 20 on a column
    ''' with 500 remaining leaves 480 and raises Height by 20.
    ''' </summary>
    Public Sub IncrementVerticalPositioning(increment As Integer)
        Me.CurrentTop += increment
        Me.IncrementedAbsoluteTop += increment
        Me.SpaceRemaining -= increment
        Me.SoftSpaceRemaining -= increment
        Me.Height += increment
    End Sub

    ''' <summary>
    ''' Returns the column to its own top with the full MaxHeight free and zero height, undoing
    ''' every earlier increment.
    ''' </summary>
    Public Sub ResetVerticalPositioning()
        Me.CurrentTop = Me.Top
        Me.IncrementedAbsoluteTop = Me.AbsoluteTop
        Me.SpaceRemaining = Me.MaxHeight
        Me.SoftSpaceRemaining = Me.MaxHeight
        Me.Height = 0
    End Sub

    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        For Each segment In Me.ElementSegments
            segment.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub

End Class
