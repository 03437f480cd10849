' Holds an ordered list of page items together with set-level data: a name, title, letter, a
' no-answers flag, a height and a page number. It keeps each item's Index equal to its position in
' the list. Add assigns the new last index directly, while RemoveItemAt, InsertBefore and
' InsertAfter change the list first and then renumber every element through ResetIndexing. Clone
' builds a copy by cloning each item, and Dispose disposes every item before emptying the list.
#Region " Imports "

Imports System.Drawing
Imports System.Data.OleDb
Imports ZallaLor.MathResourceStudio7.Enumerations

#End Region

#Region " Root namespace "

Namespace Items

#Region " ItemCollection class "

  Public Class ItemCollection
    Inherits ObjectModel.Collection(Of Item)
    Implements ICloneable
    Implements IDisposable

#Region " Private variables "

    Private _height As Integer
    Private _pageNumber As Integer
    Private _setName As String = String.Empty
    Private _setTitle As String = String.Empty
    Private _setLetter As String = String.Empty
    Private _noAnswers As Boolean

#End Region

#Region " Properties "

    Public Property Height() As Integer
      Get
        Return _height
      End Get
      Set(ByVal Value As Integer)
        _height = Value
      End Set
    End Property

    Public Property PageNumber() As Integer
      Get
        Return _pageNumber
      End Get
      Set(ByVal Value As Integer)
        _pageNumber = Value
      End Set
    End Property

    Public Property SetName() As String
      Get
        Return _setName
      End Get
      Set(ByVal Value As String)
        _setName = Value
      End Set
    End Property

    Public Property SetTitle() As String
      Get
        Return _setTitle
      End Get
      Set(ByVal Value As String)
        _setTitle = Value
      End Set
    End Property

    Public Property SetLetter() As String
      Get
        Return _setLetter
      End Get
      Set(ByVal Value As String)
        _setLetter = Value
      End Set
    End Property

    Public Property HasNoAnswers() As Boolean
      Get
        Return _noAnswers
      End Get
      Set(ByVal value As Boolean)
        _noAnswers = value
      End Set
    End Property

#End Region

#Region " Clone "

    ''' <summary>
    ''' Copies the set-level fields, then clones each item in order and adds it through Add, so the
    ''' copy's indices run from 0 to Count - 1 whatever the source's values were.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

      Dim myItem As Item
      Dim myItems As New ItemCollection
      myItems._height = _height
      myItems._pageNumber = _pageNumber
      myItems._setName = _setName
      myItems._setTitle = _setTitle
      myItems._setLetter = _setLetter
      myItems._noAnswers = _noAnswers

      For counter As Integer = 0 To Me.Count - 1

        myItem = Items(counter)
        myItems.Add(CType(myItem.Clone, Item))

      Next

      Return myItems

    End Function

#End Region

#Region " Add "

    ''' <summary>
    ''' Overloads hides Collection.Add only for calls made through an ItemCollection reference;
    ''' through a Collection(Of Item) variable the base Add runs and Index is not set. Index is
    ''' assigned after the base add, so Count - 1 is the new slot: adding to an empty collection
    ''' gives Index 0.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As Item)

      If item Is Nothing Then Throw New ArgumentNullException("item")
      MyBase.Add(item)
      item.Index = Count - 1

    End Sub

#End Region

#Region " RemoveItemAt "

    ''' <summary>
    ''' Removing shifts every later element down by one, so all indices are rewritten afterwards;
    ''' for example, removing position 1 of 4 turns the old index 3 into 2.
    ''' </summary>
    Public Sub RemoveItemAt(ByVal index As Integer)

      MyBase.RemoveItem(index)
      ResetIndexing()

    End Sub

#End Region

#Region " InsertBefore "

    ''' <summary>
    ''' The item passed must not be Nothing, since ResetIndexing sets Index on every element.
    ''' </summary>
    Public Sub InsertBefore(ByVal index As Integer, ByVal item As Item)

      MyBase.InsertItem(index, item)
      ResetIndexing()

    End Sub

#End Region

#Region " InsertAfter "

    ''' <summary>
    ''' Inserts at index + 1. With items 0 to 2, InsertAfter(1, x) puts x at 2 and moves the old
    ''' item 2 to 3 before renumbering.
    ''' </summary>
    Public Sub InsertAfter(ByVal index As Integer, ByVal item As Item)

      Me.Insert(index + 1, item)
      ResetIndexing()

    End Sub

#End Region

#Region " ResetIndexing "

    ''' <summary>
    ''' Takes time linear in Count and runs after each structural change, so Index always mirrors
    ''' the item's position.
    ''' </summary>
    Private Sub ResetIndexing()

      For counter As Integer = 0 To Me.Count - 1

        Items(counter).Index = counter

      Next
    End Sub

#End Region

#Region " Dispose "

    'Dispose() calls Dispose(True)
    Public Sub Dispose() Implements IDisposable.Dispose

      Dispose(True)

      GC.SuppressFinalize(Me) 'this object and its finalizer is suppressed

    End Sub

    'IDisposable

    ' To detect redundant calls to dispose
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

      If Not Me.disposedValue Then

        If disposing Then

          ' Each contained item is disposed, then the list is cleared so the collection no longer
          ' references them. A second Dispose call finds the flag set and does nothing.
          For Each currentItem As Item In Items

            currentItem.Dispose()

          Next

          Items.Clear()

        End If

      End If

      disposedValue = True

    End Sub

#End Region

  End Class

#End Region

End Namespace

#End Region
