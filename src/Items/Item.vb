' Defines the abstract base for every element placed on a laid-out page. Each item carries a
' rectangle (Left, Top, Width, Height) in unzoomed layout units, plus bookkeeping such as its
' Index in an ItemCollection. A layout pass positions items in two ways: SetLocationLeft and
' SetLocationTop place them absolutely, while AdjustLocationLeft and AdjustLocationTop shift them
' by a delta. Draw then maps the rectangle to device pixels by multiplying by zoom and subtracting
' the view offsets. The sizing and XML hooks default to doing nothing or returning 0, so
' subclasses override only what they need.
#Region " Imports "

Imports System.Drawing
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Enumerations


#End Region

#Region " Root namespace "

Namespace Items

#Region " Item base class "

  ''' <summary>
  ''' Implements ICloneable so ItemCollection.Clone can copy itself item by item, and IDisposable so
  ''' ItemCollection.Dispose can release each item it holds.
  ''' </summary>
  Public MustInherit Class Item
    Implements ICloneable
    Implements IDisposable

#Region " Private variables "

    ''' <summary>
    ''' Position of this item within its ItemCollection. Add sets it for the new item, and the
    ''' insert and remove methods renumber every element, so a value set by hand is overwritten on
    ''' the next such change.
    ''' </summary>
    Private _index As Integer
    Private _itemType As ItemTypeEnumeration
    Private _elementIndex As Integer
    Private _exerciseNumberValue As Integer
    Private _sectionIndex As Integer

    ''' <summary>
    ''' Size and position are in layout units at zoom 1; drawing code scales them by zoom and then
    ''' subtracts the view offsets.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer

    Private _pageNumber As Integer
    Private _columnNumber As Integer
    Private _visible As Boolean

#End Region

#Region " Properties "

    Public Property Index() As Integer
      Get
        Return _index
      End Get
      Set(ByVal value As Integer)
        _index = value
      End Set
    End Property

    Public Property ItemType() As ItemTypeEnumeration
      Get
        Return _itemType
      End Get
      Set(ByVal Value As ItemTypeEnumeration)
        _itemType = Value
      End Set
    End Property

    Public Property ElementIndex() As Integer
      Get
        Return _elementIndex
      End Get
      Set(ByVal Value As Integer)
        _elementIndex = Value
      End Set
    End Property

    Public Property ExerciseNumberValue() As Integer
      Get
        Return _exerciseNumberValue
      End Get
      Set(ByVal Value As Integer)
        _exerciseNumberValue = Value
      End Set
    End Property

    Public Property SectionIndex() As Integer
      Get
        Return _sectionIndex
      End Get
      Set(ByVal Value As Integer)
        _sectionIndex = Value
      End Set
    End Property


    Public Property Width() As Integer
      Get
        Return _width
      End Get
      Set(ByVal Value As Integer)
        _width = Value
      End Set
    End Property

    Public Property Height() As Integer
      Get
        Return _height
      End Get
      Set(ByVal Value As Integer)
        _height = Value
      End Set
    End Property

    Public Property Left() As Integer
      Get
        ' Assigning to the property name sets the getter's return value, the same as Return _left.
        Left = _left
      End Get
      Set(ByVal Value As Integer)
        _left = Value
      End Set
    End Property

    Public Property Top() As Integer
      Get
        Top = _top
      End Get
      Set(ByVal Value As Integer)
        _top = Value
      End Set
    End Property

    Public Property PageNumber() As Integer
      Get
        PageNumber = _pageNumber
      End Get
      Set(ByVal Value As Integer)
        _pageNumber = Value
      End Set
    End Property

    Public Property ColumnNumber() As Integer
      Get
        Return _columnNumber
      End Get
      Set(ByVal Value As Integer)
        _columnNumber = Value
      End Set
    End Property

    Public Property Visible() As Boolean
      Get
        Return _visible
      End Get
      Set(ByVal Value As Boolean)
        _visible = Value
      End Set
    End Property

#End Region

#Region " Constructor "

    Protected Sub New()

      MyBase.New()

    End Sub

#End Region

#Region " SetLocationLeft "

    ''' <summary>
    ''' Places the item's left edge at an absolute position; columnWidth is passed so a subclass can
    ''' size or align against the column.
    ''' </summary>
    Public MustOverride Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

#End Region

#Region " SetLocationTop "

    ''' <summary>
    ''' Places the top edge absolutely. Subclasses that keep their own coordinates, such as line
    ''' endpoints or an embedded label, move those here too so they stay in step with Top.
    ''' </summary>
    Public MustOverride Sub SetLocationTop(ByVal top As Integer)

#End Region

#Region " AdjustLocationLeft "

    ''' <summary>
    ''' Shifts the item horizontally by a signed delta rather than replacing its position; for
    ''' example, Left 100 with an adjustment of -20 gives 80.
    ''' </summary>
    Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

#End Region

#Region " AdjustLocationTop "

    Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)

#End Region

#Region " SetWidth "

    ''' <summary>
    ''' Hook for fitting the item to a column width; the base version leaves Width unchanged.
    ''' </summary>
    Public Overridable Sub SetWidth(ByVal columnWidth As Integer)
    End Sub

#End Region

#Region " CalculateHeight "

    ''' <summary>
    ''' The base version returns 0, meaning no computed height; a real value comes only from a
    ''' subclass that overrides it.
    ''' </summary>
    Public Overridable Function CalculateHeight() As Integer
      Return 0
    End Function

#End Region

#Region " GetAnswerWidth "

    ''' <summary>
    ''' Returns 0 unless a subclass overrides it.
    ''' </summary>
    Public Overridable Function GetAnswerWidth() As Integer
      Return 0
    End Function

#End Region

#Region " CreateStructure "

    ''' <summary>
    ''' Hooks for building the item's internal layout, with or without an orientation; both base
    ''' versions do nothing.
    ''' </summary>
    Public Overridable Sub CreateStructure()
    End Sub

    Public Overridable Sub CreateStructure(ByVal orientation As OrientationEnumeration)
    End Sub

#End Region

#Region " ReadXml "

    ''' <summary>
    ''' The base version ignores the iterator, so an item that does not override it keeps its
    ''' constructed values after loading.
    ''' </summary>
    Public Overridable Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
    End Sub

#End Region

#Region " WriteXml "

    ''' <summary>
    ''' Subclasses write their own XML and return the same writer, so calls can be chained.
    ''' </summary>
    Public MustOverride Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

#End Region

#Region " Edit "

    Public MustOverride Function Edit() As Boolean

#End Region

#Region " Clone "

    ''' <summary>
    ''' Each subclass decides how deep the copy goes; ItemCollection.Clone relies on it to produce
    ''' the items of its copy.
    ''' </summary>
    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

#End Region

#Region " Draw "

    ''' <summary>
    ''' offsetLeft and offsetTop are in pixels after zoom: the subclasses compute pixel =
    ''' layoutValue * zoom - offset. drawKey and toPrinter are passed through for subclasses that
    ''' render differently.
    ''' </summary>
    Public Overloads MustOverride Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

#End Region

#Region " DrawBackgroundGrid "

    ''' <summary>
    ''' Draws a light grid of 20-pixel squares over the item's bounds. The spacing applies after
    ''' zoom, so the squares stay 20 pixels on screen at any zoom, and the number of cells changes
    ''' instead.
    ''' </summary>
    Private Sub DrawBackgroundGrid(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

      Dim myPen As Pen
      Dim myPoint1, myPoint2 As PointF

      Dim myLeft As Single = Me.Left * zoom - offsetLeft
      Dim myTop As Single = Me.Top * zoom - offsetTop
      Dim myWidth As Single = Me.Width * zoom
      Dim myHeight As Single = Me.Height * zoom

      Dim mySpacing As Single = 20.0F
      ' Fix truncates, so only whole cells are drawn; for example, a zoomed width of 110 gives 5
      ' columns (100 pixels), and a height of 50 gives 2 rows (40 pixels).
      Dim myColumnCount As Integer = CInt(Fix(myWidth / mySpacing))
      Dim myRowCount As Integer = CInt(Fix(myHeight / mySpacing))

      myPen = New Pen(Color.Silver)

      Dim myHeightInPixels As Single = myRowCount * mySpacing
      Dim myWidthInPixels As Single = myColumnCount * mySpacing
      ' The leftover width is split evenly on both sides to centre the grid horizontally, (110 -
      ' 100) / 2 = 5. Vertically the grid stays anchored at the top, with any remainder left
      ' below.
      Dim myExtraMargin As Single = (myWidth - myWidthInPixels) / 2
      Dim myExtraTop As Single = myTop

      Dim myItemLeft As Single = myLeft + myExtraMargin
      Dim myItemTop As Single = myExtraTop

      Dim myLastItemLeft As Single = myItemLeft
      Dim myLastItemTop As Single = myItemTop

      ' The inclusive upper bound draws columnCount + 1 vertical lines so both outer edges are
      ' closed; 5 columns give 6 lines at +5, +25, ... +105.
      For counter As Integer = 0 To myColumnCount

        myPoint1 = New PointF(myLastItemLeft, myExtraTop)
        myPoint2 = New PointF(myLastItemLeft, myExtraTop + myHeightInPixels)
        myGraphics.DrawLine(myPen, myPoint1, myPoint2)

        myLastItemLeft += mySpacing

      Next

      ' Likewise draws rowCount + 1 horizontal lines, each spanning only the whole-cell width from
      ' the centred left edge.
      For counter As Integer = 0 To myRowCount

        myPoint1 = New PointF(myItemLeft, myLastItemTop)
        myPoint2 = New PointF(myItemLeft + myWidthInPixels, myLastItemTop)
        myGraphics.DrawLine(myPen, myPoint1, myPoint2)

        myLastItemTop += mySpacing

      Next

      ' A Pen wraps a GDI+ handle, so it is released here rather than left to the finalizer.
      If myPen IsNot Nothing Then

        myPen.Dispose()
        myPen = Nothing

      End If

    End Sub

#End Region

#Region " Dispose "

    'Dispose() calls Dispose(True)
    Public Sub Dispose() Implements IDisposable.Dispose

      ' Passing True marks this as an explicit call, letting overrides release managed resources;
      ' SuppressFinalize then skips finalization.
      Dispose(True)

      GC.SuppressFinalize(Me) 'this object and its finalizer is suppressed

    End Sub

    'IDisposable

    ' To detect redundant calls to dispose
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

      ' The flag makes repeated calls harmless. The base holds nothing to release, so any cleanup
      ' belongs in an override's disposing branch.
      If Not Me.disposedValue Then

        If disposing Then

        End If

      End If

      disposedValue = True

    End Sub

#End Region

  End Class

#End Region

End Namespace

#End Region
