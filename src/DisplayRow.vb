' This block collects the display information for a row. A row is a vertical display block.
' For DataGrid rendering, a column is, in effect, a mini-row.
' For Outline rendering, a column is an area intended for matching with another concurrent column.


Public Class DisplayRow

    ''' <summary>
    ''' Created with the row and never replaced. AcquireActualRowHeight and Dispose both walk this
    ''' same collection.
    ''' </summary>
    Public ReadOnly Property MyItems As New Items.ItemCollection

    Private _sectionIndex As Integer
    Public Property SectionIndex As Integer
        Get
            Return _sectionIndex
        End Get
        Set(ByVal value As Integer)
            _sectionIndex = value
        End Set
    End Property

    Private _width As Integer
    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Private _height As Integer
    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Private _left As Integer
    Public Property Left As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Private _currentLeft As Integer
    Public Property CurrentLeft As Integer
        Get
            Return _currentLeft
        End Get
        Set(ByVal value As Integer)
            _currentLeft = value
        End Set
    End Property

    Private _currentTop As Integer
    Public Property CurrentTop As Integer
        Get
            Return _currentTop
        End Get
        Set(ByVal value As Integer)
            _currentTop = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Starts the horizontal cursor at the row's left edge. For example, New(300, 40) gives Width
    ''' 300, Left 40 and CurrentLeft 40, while CurrentTop stays 0.
    ''' </summary>
    Public Sub New(ByVal width As Integer, ByVal left As Integer)
        Me.Width = width
        Me.Left = left
        Me.CurrentLeft = left
    End Sub

    ''' <summary>
    ''' The row is as tall as its tallest item, and the result is stored in Height as well as
    ''' returned. For example, items of height 12, 20 and 15 give 20. An empty row, or items no
    ''' taller than 0, give 0.
    ''' </summary>
    Public Function AcquireActualRowHeight() As Integer
        Dim hgt As Integer
        For Each MyItem As Items.Item In MyItems
            If MyItem.Height > hgt Then hgt = MyItem.Height
        Next
        Me.Height = hgt
        Return Me.Height
    End Function

    Public Sub Dispose()
        ' Each item is disposed in turn. MyItems itself is not cleared here, so the disposed items
        ' stay in the collection.
        For Each MyItem As Items.Item In MyItems
            MyItem.Dispose()
            MyItem = Nothing
        Next
    End Sub

End Class
