' Represents a straight line on the page. Besides the inherited rectangle, it stores endpoints
' X1/Y1 and X2/Y2, which the location methods keep in step with Left and Top. SetLocationLeft lays
' the line across Width starting at Left, SetLocationTop puts both ends at Top, and the Adjust
' methods shift the endpoints and the rectangle by the same delta. Draw converts the endpoints to
' pixels and strokes them with the stored color, width and dash style.
#Region " Imports "

Imports System.Drawing
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Enumerations

#End Region

#Region " Root namespace "

Namespace Items

#Region " LineItem class "

  Public Class LineItem
    Inherits Item

#Region " Private variables "

    ''' <summary>
    ''' Endpoints in layout units, the same space as Left and Top.
    ''' </summary>
    Private _x1 As Integer
    Private _x2 As Integer
    Private _y1 As Integer
    Private _y2 As Integer

    Private _color As Color = Color.Black
    ''' <summary>
    ''' Stroke thickness in layout units; the second constructor also uses it as the item's Height.
    ''' </summary>
    Private _lineWidth As Integer = 1
    Private _dashstyle As Drawing2D.DashStyle = DashStyle.Solid

#End Region

#Region " Properties "

    Public Property X1() As Integer
      Get
        Return _x1
      End Get
      Set(ByVal Value As Integer)
        _x1 = Value
      End Set
    End Property

    Public Property X2() As Integer
      Get
        Return _x2
      End Get
      Set(ByVal Value As Integer)
        _x2 = Value
      End Set
    End Property

    Public Property Y1() As Integer
      Get
        Return _y1
      End Get
      Set(ByVal Value As Integer)
        _y1 = Value
      End Set
    End Property

    Public Property Y2() As Integer
      Get
        Return _y2
      End Get
      Set(ByVal Value As Integer)
        _y2 = Value
      End Set
    End Property

    Public Property Color() As Color
      Get
        Return _color
      End Get
      Set(ByVal Value As Color)
        _color = Value
      End Set
    End Property

    Public Property LineWidth() As Integer
      Get
        Return _lineWidth
      End Get
      Set(ByVal Value As Integer)
        _lineWidth = Value
      End Set
    End Property

    Public Property DashStyle() As DashStyle
      Get
        Return _dashstyle
      End Get
      Set(ByVal Value As DashStyle)
        _dashstyle = Value
      End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()

      MyBase.New()

      ItemType = ItemTypeEnumeration.Line

    End Sub

    ''' <summary>
    ''' width is the line's horizontal extent, and Height equals lineWidth so the layout reserves
    ''' exactly the stroke's thickness.
    ''' </summary>
    Public Sub New(ByVal color As Color, ByVal width As Integer, ByVal lineWidth As Integer)

      MyBase.New()

      ItemType = ItemTypeEnumeration.Line
      Me.Color = color
      Me.Width = width
      Me.LineWidth = lineWidth
      Me.Height = lineWidth

    End Sub

#End Region

#Region " SetLocationLeft "

    ''' <summary>
    ''' X2 is derived from Width, so Width must be set before this call; for example, left 50 with
    ''' Width 200 gives X1 50 and X2 250.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

      Me.Left = left
      X1 = Me.Left
      X2 = Me.Left + Me.Width

    End Sub

#End Region

#Region " AdjustLocationLeft "

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      ' this method adds a horizontal adjustment to the current horizontal position

      Me.Left = Me.Left + leftAdjustment

      X1 = X1 + leftAdjustment
      X2 = X2 + leftAdjustment

    End Sub

#End Region

#Region " SetLocationTop "

    ''' <summary>
    ''' Both ends take the same Y, which makes the line horizontal along the item's top.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

      Me.Top = top

      Y1 = Me.Top
      Y2 = Me.Top

    End Sub

#End Region

#Region " AdjustLocationTop "

    ''' <summary>
    ''' Moves the endpoints by the same delta as Top rather than resetting them from Top, so a line
    ''' whose Y values were set separately keeps its slope.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      ' this method adds a vertical adjustment to the current vertical position

      Me.Top = Me.Top + topAdjustment

      Y1 = Y1 + topAdjustment
      Y2 = Y2 + topAdjustment

    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone is enough because every field here and in the base is a value type:
    ''' integers, Color, DashStyle and Boolean.
    ''' </summary>
    Public Overrides Function Clone() As Object

      Dim myItem As LineItem

      myItem = CType(MemberwiseClone(), LineItem)

      Return myItem

    End Function

#End Region

#Region " Draw "

    Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim myPen As Pen
      Dim myLine, myPeriod As Single
      Dim myHalfLine As Integer
      Dim x1InPixels, x2InPixels As Single
      Dim y1InPixels, y2InPixels As Single

      ' The pen width scales with zoom, but the half-line offset below is computed in layout units
      ' before scaling.
      myLine = LineWidth * zoom
      ' CInt rounds halves to even, so LineWidth 1 gives 0, 3 gives 2 (1.5 rounds up) and 5 gives
      ' 2 (2.5 rounds down).
      myHalfLine = CInt(LineWidth / 2)

      x1InPixels = X1 * zoom - offsetLeft
      x2InPixels = X2 * zoom - offsetLeft

      ' GDI+ centres the pen on the line path, so moving the path down by half the width makes the
      ' stroke hang below Top instead of straddling it. For example, Y1 100, LineWidth 4, zoom 2
      ' and offsetTop 0 give y 204 with an 8-pixel stroke covering 200 to 208.
      y1InPixels = (Y1 + myHalfLine) * zoom - offsetTop
      y2InPixels = (Y2 + myHalfLine) * zoom - offsetTop

      myPen = New Pen(Color, myLine)

      ' DashPattern values are multiples of the pen width: Dot gives a 1-width dash and a 3-width
      ' gap, and Dash gives an equal 3-width dash and gap. Any other style leaves the pen solid.
      If DashStyle = DashStyle.Dot Then
        myPeriod = 1
        myPen.DashPattern = New Single() {myPeriod, myPeriod * 3}
      ElseIf DashStyle = DashStyle.Dash Then
        myPeriod = 3
        myPen.DashPattern = New Single() {myPeriod, myPeriod}
      End If

      graphics.DrawLine(myPen, x1InPixels, y1InPixels, x2InPixels, y2InPixels)

      myPen.Dispose()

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
