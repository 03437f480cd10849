' Holds the layout state of one column during rendering: its elements, owning section index, size,
' left edge, a top/left placement cursor and a background color that starts as white. Other code
' sets the size and the cursor, because the class only stores them and never computes them.
' Disposing the column disposes its element collection through the standard dispose pattern. The
' disposedValue flag makes sure that disposal happens only on the first call.
Imports System.Drawing

Public Class DisplayColumn
    Implements System.IDisposable

    ''' <summary>
    ''' The collection is created with the column and cannot be replaced, only filled. Dispose
    ''' reaches it through its backing field _elements.
    ''' </summary>
    Public ReadOnly Property Elements As New MyCollections.TCollection(Of DisplayElement)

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

    Private _currentTop As Integer
    ''' <summary>
    ''' CurrentTop and CurrentLeft are plain stored values, not tied to Left or Width. Nothing in
    ''' this class moves them forward, so the caller must update them as it places elements.
    ''' </summary>
    Public Property CurrentTop As Integer
        Get
            Return _currentTop
        End Get
        Set(ByVal value As Integer)
            _currentTop = value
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

    Private _backgroundColor As Color = Color.White
    Public Property BackgroundColor As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Color)
            _backgroundColor = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Private disposedValue As Boolean

    ''' <summary>
    ''' When disposing is False, or the column is already disposed, the element collection is left
    ''' untouched.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' call .Dispose() on any managed objects on the heap
                Me._elements.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        ' Cleanup is complete at this point, so the runtime is told not to finalize this object.
        GC.SuppressFinalize(Me)
    End Sub

End Class
