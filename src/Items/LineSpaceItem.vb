' Represents blank space of a given size in the layout, painted as a filled rectangle in
' BackgroundColor, which is white by default. Its location methods only move the inherited
' rectangle, and Draw scales that rectangle by zoom, subtracts the view offsets and fills it.
#Region " Imports "

Imports System.Drawing

#End Region

#Region " Root namespace "

Namespace Items

#Region " LineSpaceItem class "

  Public Class LineSpaceItem
    Inherits Item

#Region " Private variables "

    Private _backgroundColor As Color = Color.White

#End Region

#Region " Properties "

    Public Property BackgroundColor() As Color
      Get
        Return _backgroundColor
      End Get
      Set(ByVal Value As Color)
        _backgroundColor = Value
      End Set
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Sets only the size; the position comes later from the location methods, and ItemType is not
    ''' assigned here, unlike in the other item types.
    ''' </summary>
    Public Sub New(ByVal height As Integer, ByVal width As Integer)

      MyBase.New()

      Me.Height = height
      Me.Width = width

    End Sub

#End Region


#Region " SetLocationLeft "

    ''' <summary>
    ''' columnWidth is not consulted; the space keeps the Width given to the constructor.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

      Me.Left = left

    End Sub

#End Region

#Region " AdjustLocationLeft "

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      ' this method adds a horizontal adjustment to the current horizontal position
      Me.Left = Me.Left + leftAdjustment

    End Sub

#End Region

#Region " SetLocationTop "

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

      Me.Top = top

    End Sub

#End Region

#Region " AdjustLocationTop "

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      ' this method adds a vertical adjustment to the current vertical position
      Me.Top = Me.Top + topAdjustment

    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' A shallow copy is enough since Color and all the inherited fields are value types.
    ''' </summary>
    Public Overrides Function Clone() As Object

      Dim myItem As LineSpaceItem

      myItem = CType(MemberwiseClone(), LineSpaceItem)

      Return myItem

    End Function

#End Region

#Region " Draw "

    Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim myBrush As SolidBrush
      Dim leftInPixels, topInPixels As Single
      Dim widthInPixels, heightInPixels As Single
      Dim bounds As RectangleF

      myBrush = New SolidBrush(BackgroundColor)

      ' Same layout-to-pixel conversion as the other items: for example, Left 30 at zoom 1.5 with
      ' offsetLeft 10 gives 35 pixels.
      leftInPixels = Left * zoom - offsetLeft
      topInPixels = Top * zoom - offsetTop
      widthInPixels = Width * zoom
      heightInPixels = Height * zoom

      bounds = New RectangleF(leftInPixels, topInPixels, widthInPixels, heightInPixels)
      ' Filling with the background colour covers whatever was drawn beneath it, so the drawing
      ' order decides whether this space hides other items.
      graphics.FillRectangle(myBrush, bounds)

      ' The brush holds a GDI+ handle and is released once the fill is done.
      myBrush.Dispose()

    End Sub

#End Region

#Region " Edit "

    Public Overrides Function Edit() As Boolean

      Return False

    End Function

#End Region

#Region " WriteXml "

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

      Return writer

    End Function

#End Region

  End Class

#End Region

End Namespace

#End Region
