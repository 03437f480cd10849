''' <summary>
''' Holds the layout box, base and sweep angles and color of an angle figure, and draws it on a
''' Graphics surface. Draw scales the stored box by zoom and subtracts the scroll offsets. It then
''' draws two arrow-tipped rays from the box centre, one at BaseAngle and one at BaseAngle plus
''' SweepAngle, and a small arc between them. GetPoint turns each angle into an end point, with
''' angles counterclockwise from the positive x-axis. Every field is an Integer or a Color
''' structure, so Clone's shallow copy gives an independent figure.
''' </summary>
Public Class Angle
    Implements ICloneable

#Region "Instance Variables"
    ''' <summary>
    ''' Width and Height are in unzoomed layout units; Draw multiplies them by zoom on every call.
    ''' </summary>
    Private _width As Integer = 160

    Private _height As Integer = 160

    Private _left As Integer

    Private _top As Integer

    ''' <summary>
    ''' In degrees, counterclockwise from the positive x-axis, so the default 180 makes the first
    ''' ray point left.
    ''' </summary>
    Private _baseAngle As Integer = 180

    ''' <summary>
    ''' Added to BaseAngle to place the second ray, so with the defaults the second ray sits at 225
    ''' degrees.
    ''' </summary>
    Private _sweepAngle As Integer = 45

    Private _color As Color = Color.Black
#End Region

#Region "Instance Properties"
    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Left As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property Top As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property BaseAngle As Integer
        Get
            Return _baseAngle
        End Get
        Set(ByVal value As Integer)
            _baseAngle = value
        End Set
    End Property

    Public Property SweepAngle As Integer
        Get
            Return _sweepAngle
        End Get
        Set(ByVal value As Integer)
            _sweepAngle = value
        End Set
    End Property

    Public Property Color As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New(baseAngle As Integer, sweepAngle As Integer)
        Me.BaseAngle = baseAngle
        Me.SweepAngle = sweepAngle
    End Sub

#End Region

#Region "Instance Methods"
    ''' <summary>
    ''' Only the sweep changes; the base ray stays where it was.
    ''' </summary>
    Public Sub Update(sweepAngle As Integer)
        Me.SweepAngle = sweepAngle
    End Sub

    Public Sub Draw(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim pen As Pen = New Pen(Me.Color, 1.0!)
        pen.EndCap = Drawing2D.LineCap.ArrowAnchor

        ' Only Width sets the ray length, and the halving happens before zoom: Width 161 at zoom
        ' 1.5 gives 80 * 1.5 = 120.
        Dim majorTicksRadius As Integer = CInt(((Me.Width \ 2) * zoom))
        ' A factor of 1 makes both rays end exactly on the radius, so their tips lie on one
        ' circle.
        Dim parametricRadius As Double = 1

        'center point of circle, arc
        Dim centerPointX As Integer = CInt((Me.Left * zoom + majorTicksRadius - offsetLeft))
        ' The vertical centre also adds the Width-based radius, so the rays start at the box
        ' centre only when Width equals Height.
        Dim centerPointY As Integer = CInt((Me.Top * zoom + majorTicksRadius - offsetTop))
        Dim centerPoint As Point = New Point(centerPointX, centerPointY)

        'BASE ANGLE
        Dim basePoint As Point = GetPoint(Me.BaseAngle, majorTicksRadius * parametricRadius, centerPoint)
        'I hate that I have to do it this way instead of autoscaling lines so they all end in same place, but the annotated graphics object will need them this way
        graphics.DrawLine(pen, centerPoint, basePoint)

        'SWEEP ANGLE
        Dim swingPoint As Point = GetPoint((Me.SweepAngle + Me.BaseAngle), majorTicksRadius * parametricRadius, centerPoint)
        'I hate that I have to do it this way instead of autoscaling lines so they all end in same place, but the annotated graphics object will need them this way
        graphics.DrawLine(pen, centerPoint, swingPoint)

        'now add the circle in the center
        Dim circleWidth As Integer = CInt((Me.Width * 0.3))
        ' The arc's box is 30 percent of the figure box, so Width 160 gives a 48-wide arc box.
        Dim circleHeight As Integer = CInt((Me.Height * 0.3))

        ' The arc box is centred on the figure box in unzoomed units before scaling: Left 10 and
        ' Width 160 give 10 + 80 - 24 = 66.
        Dim circleLeft As Integer = Me.Left + Me.Width \ 2 - circleWidth \ 2
        Dim circleTop As Integer = Me.Top + Me.Height \ 2 - circleHeight \ 2

        circleWidth = CInt((circleWidth * zoom))
        circleHeight = CInt((circleHeight * zoom))

        circleLeft = CInt((circleLeft * zoom)) - offsetLeft
        circleTop = CInt((circleTop * zoom)) - offsetTop

        Dim circleForDrawing As Rectangle = New Rectangle(circleLeft, circleTop, circleWidth, circleHeight)
        Dim circlePen As Pen = New Pen(Me.Color, 1.0!)
        ' GDI+ measures arc angles clockwise on the y-down screen, so negating both angles sweeps
        ' the arc counterclockwise, the same way GetPoint places the rays.
        graphics.DrawArc(circlePen, circleForDrawing, 0 - Me.BaseAngle, 0 - Me.SweepAngle)

        pen.Dispose()
        circlePen.Dispose()

    End Sub
    ''' <summary>
    ''' Example: 180 degrees, radius 120, centre (200, 200) gives cos = -1 and sin about 0, so the
    ''' point is (80, 200).
    ''' </summary>
    Private Shared Function GetPoint(degrees As Double, radius As Double, center As Point) As Point
        Dim radians As Double = (degrees * (Math.PI / 180))
        Dim newPoint As New Point
        newPoint.X = CInt((center.X + (Math.Round((radius * Math.Cos(radians))))))
        ' Screen y grows downward, so subtracting the sine puts positive angles above the centre.
        newPoint.Y = CInt((center.Y - (Math.Round((radius * Math.Sin(radians))))))
        Return newPoint
    End Function

#End Region

#Region "Cloneable Interface Implementation"
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
#End Region
End Class
