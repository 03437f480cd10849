' Draws an analog clock for a worksheet. A clock-face metafile is scaled into a square at Left/Top
' with side Diameter, and hands are drawn for the stored Hour, Minutes and Seconds. For the
' 24-hour clock type, an AM/PM label is added below the centre. Draw turns each time value into an
' angle with the Get…Degrees helpers, and GetPoint turns that angle and a hand length into an end
' point. Refresh must run after Hour or ClockType change, because DrawAmPM paints whatever text
' Refresh last stored.
Imports System.Drawing.Drawing2D

Public Class AnalogClock
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Hand lengths are fractions of the radius. Diameter 160 at zoom 1 gives radius 80, so the
    ''' hands are 48, 64 and 68 long. HourHandLength also sets the vertical position of the AM/PM
    ''' label.
    ''' </summary>
    Const SecondHandLength As Double = 0.85
    Const MinuteHandLength As Double = 0.8
    Const HourHandLength As Double = 0.6

#Region " Properties "

    ''' <summary>
    ''' Values 0 to 3 pick one of four embedded metafiles in GetClockFaceImage, and any other value
    ''' falls back to the same file as 0.
    ''' </summary>
    Public Property ClockFace As Integer
    Public Property ClockType As TimeClockEnumeration
    Public Property AmPM As String
    Public Property Active As Boolean
    Public Property Diameter As Integer = 160

    Public Property Left As Integer
    Public Property Top As Integer

    Public Property Seconds As Integer = 15
    Public Property Minutes As Integer = 15
    Public Property Hour As Integer = 10

    Public Property Font As Font

    Public Property Color As Color = Drawing.Color.Black
    Public Property KeyColor As Color = Drawing.Color.Black
    Public Property ShowSeconds As Boolean
#End Region

    Sub New(minutes As Integer, hour As Integer, seconds As Integer)
        Me.Font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Seconds = seconds
        Me.Minutes = minutes
        Me.Hour = hour
    End Sub

    ''' <summary>
    ''' Parameters run minutes, hour, seconds, as in the constructor. This only stores the time, so
    ''' the AM/PM text changes only on the next Refresh.
    ''' </summary>
    Public Sub Update(minutes As Integer, hour As Integer, seconds As Integer)
        Me.Seconds = seconds
        Me.Minutes = minutes
        Me.Hour = hour
    End Sub

    ''' <summary>
    ''' Hours 0 to 11 give the AM resource, and 12 and above give PM, so Hour 13 shows PM. For any
    ''' other clock type, AmPM is left as it was.
    ''' </summary>
    Public Sub Refresh()
        If ClockType = TimeClockEnumeration.Hour24 Then
            If Hour < 12 Then
                AmPM = My.Resources.TimeAm
            Else
                AmPM = My.Resources.TimePm
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each call loads a fresh metafile, and Draw disposes it after use, so the result must not be
    ''' kept.
    ''' </summary>
    Private Function GetClockFaceImage() As Drawing.Imaging.Metafile
        Select Case ClockFace
            Case 0
                Return Utilities.GetMetaImageFromAssembly("clockstandard2.wmf")
            Case 1
                Return Utilities.GetMetaImageFromAssembly("clockminimal2.wmf")
            Case 2
                Return Utilities.GetMetaImageFromAssembly("clockroman2.wmf")
            Case 3
                Return Utilities.GetMetaImageFromAssembly("clocknominutes2.wmf")
            Case Else
                Return Utilities.GetMetaImageFromAssembly("clockstandard2.wmf")
        End Select
    End Function

    Public Sub Draw(myGraphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
        'Draw the clock face (including the minute and hour markers)
        Dim trgRect As RectangleF
        ' This is the square target in zoomed, offset coordinates. Left 10, Top 20 and Diameter
        ' 160 at zoom 1.5 with zero offsets give (15, 30, 240, 240).
        Dim xFloat As Single = CType(Left * zoom, Single) - offsetLeft
        Dim yFloat As Single = CType(Me.Top * zoom, Single) - offsetTop
        Dim widthFloat As Single = CType(Me.Diameter * zoom, Single)
        Dim heightFloat As Single = CType(Me.Diameter * zoom, Single)
        trgRect = New RectangleF(xFloat, yFloat, widthFloat, heightFloat)
        Dim theFace As Drawing.Imaging.Metafile = GetClockFaceImage()
        Try
            ' Face drawing errors are swallowed so the hands and label are still drawn.
            myGraphics.DrawImage(theFace, trgRect)
        Catch ex As System.Runtime.InteropServices.ExternalException
        Catch ex As ArgumentException
        End Try
        'Draw the hands
        Dim myPen As Pen = New Pen(Color.Black)
        Dim myPenHour As Pen = New Pen(Color.Black)
        Dim myPenSeconds As Pen = New Pen(Color.Red)
        myPen.EndCap = LineCap.ArrowAnchor
        myPen.StartCap = LineCap.RoundAnchor
        myPenHour.EndCap = LineCap.ArrowAnchor
        myPenHour.StartCap = LineCap.RoundAnchor
        myPenSeconds.EndCap = LineCap.ArrowAnchor
        myPenSeconds.StartCap = LineCap.RoundAnchor
        If Active OrElse drawKey Then  'note the only cases we draw when showing the key is when "key" = true
            ' Diameter is halved with integer division before zooming, so Diameter 161 at zoom 1
            ' gives radius 80. The centre is the top-left corner plus the radius.
            Dim radius As Integer = CType(((Me.Diameter \ 2) * zoom), Integer)
            Dim x As Integer = CType((Left * zoom) + (radius) - offsetLeft, Integer)
            Dim y As Integer = CType((Top * zoom) + (radius) - offsetTop, Integer)
            Dim center As New Point(x, y)
            ' In key mode, the hands use KeyColor and the second hand gets a lightened shade of
            ' it. Otherwise the hands use Color and the second hand stays red.
            If drawKey = True Then
                myPenSeconds.Color = Utilities.LightenColor(KeyColor, 0.2)
                myPen.Color = KeyColor
                myPenHour.Color = KeyColor
            Else
                myPenSeconds.Color = Color.Red
                myPen.Color = Color
                myPenHour.Color = Color
            End If
            ' Widths follow the radius so thickness scales with zoom. Radius 80 gives widths of 2,
            ' about 2.67 and 4.
            myPenSeconds.Width = CType((radius / 40), Single)
            myPen.Width = CType((radius / 30), Single)
            myPenHour.Width = CType((radius / 20), Single)
            Dim point As Point
            'Draw the hour hand:
            Dim x2 As Integer = Hour
            Dim degree As Double = GetHourDegrees()
            point = GetPoint(degree, (radius * HourHandLength), center)

            myGraphics.DrawLine(myPenHour, center, point)

            'Draw the minute hand:
            point = GetPoint(GetMinuteDegrees, (radius * MinuteHandLength), center)
            myGraphics.DrawLine(myPen, center, point)

            If ShowSeconds = True Then
                'Draw the second hand:
                point = GetPoint(GetSecondDegrees, (radius * SecondHandLength), center)
                myGraphics.DrawLine(myPenSeconds, center, point)
            End If

            If Me.ClockType = TimeClockEnumeration.Hour24 Then
                DrawAmPM(myGraphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
            End If
        End If
        myPen.Dispose()
        myPenHour.Dispose()
        myPenSeconds.Dispose()
        If theFace IsNot Nothing Then theFace.Dispose()
    End Sub

    ''' <summary>
    ''' Centres the AmPM text horizontally on the clock, with its top at Top plus 0.6 of Diameter.
    ''' With Left 0, Top 0, Diameter 160, zoom 1 and no offsets, the box starts at y 96. The box is
    ''' measured with the unzoomed Font and then multiplied by zoom, and the text is painted with a
    ''' zoomed copy of the font.
    ''' </summary>
    Public Sub DrawAmPM(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
        Dim solidbrush As SolidBrush
        If drawKey = True Then
            solidbrush = New SolidBrush(KeyColor)
        Else
            solidbrush = New SolidBrush(Color)
        End If
        Dim zoomedFont As System.Drawing.Font = New System.Drawing.Font(Font.Name, CType(Font.Size * zoom, Single), Font.Style)

        Dim aRectangle As Rectangle
        Dim myLeft, myTop, myWidth, myHeight As Integer
        ' The StringFormat is cloned so the caller's alignment is untouched. The clone, the brush
        ' and the zoomed font are all disposed at the end.
        Dim stringFormat As StringFormat = CType(myStringFormat.Clone, StringFormat)
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Center

        myWidth = CType(Utilities.GetStringWidth(AmPM, Font) * zoom, Integer)
        myHeight = CType(Utilities.GetStringHeight(AmPM, Font, myWidth) * zoom, Integer)

        myLeft = CType(((Left) + (Diameter \ 2)) * zoom - (myWidth \ 2) - offsetLeft, Integer)

        myTop = CType(((Top) + (Diameter * HourHandLength)) * zoom - offsetTop, Integer)

        aRectangle = New Rectangle(myLeft, myTop, myWidth, myHeight)
        graphics.DrawString(AmPM, zoomedFont, solidbrush, aRectangle, stringFormat)
        solidbrush.Dispose()
        zoomedFont.Dispose()
        stringFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Converts an angle, in degrees counterclockwise from the 3 o'clock direction, plus a length
    ''' into a screen point. Y is subtracted because screen Y grows downward. For example, 90
    ''' degrees and length 64 from (80, 80) gives (80, 16), straight up.
    ''' </summary>
    Private Overloads Shared Function GetPoint(Degrees As Double, Radius As Double, Center As Point) As Point
        Dim pt As New Point
        Dim x As Integer
        Dim y As Integer
        Dim RadiansOfDegrees As Double
        RadiansOfDegrees = Math.PI / 180 * Degrees 'converts degrees to radians
        x = CType(Center.X + System.Math.Round(Radius * System.Math.Cos(RadiansOfDegrees)), Integer)
        y = CType(Center.Y - System.Math.Round(Radius * System.Math.Sin(RadiansOfDegrees)), Integer)
        pt.X = x
        pt.Y = y
        Return pt
    End Function

    ''' <summary>
    ''' Each hour is 30 degrees clockwise from 12, and minutes add a fraction of an hour. For 10:15,
    ''' 10.25 / 3 * 90 = 307.5, and 90 - 307.5 = -217.5, which points up-left just past the 10. Hour
    ''' 13 gives the same direction as 1.
    ''' </summary>
    Private Function GetHourDegrees() As Double
        Dim tmpDegree As Double
        Dim tmpHourDegree As Double
        Dim tmphour As Double
        tmphour = Hour + (Minutes / 60)
        tmpDegree = (tmphour / 3)
        tmpHourDegree = tmpDegree * 90
        Return 90 - tmpHourDegree
    End Function

    ''' <summary>
    ''' Each minute is 6 degrees. Minutes 15 gives 90 - 90 = 0, pointing at 3 o'clock.
    ''' </summary>
    Private Function GetMinuteDegrees() As Double
        Dim tmpDegree As Double
        Dim tmpMinuteDegree As Double
        Try
            tmpDegree = (Me.Minutes / 15)
            tmpMinuteDegree = tmpDegree * 90
            Return 90 - tmpMinuteDegree
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Uses the same formula as minutes, so Seconds 30 gives -90, straight down.
    ''' </summary>
    Private Function GetSecondDegrees() As Double
        Dim tmpDegree As Double
        Dim tmpSecondDegree As Double
        Try
            tmpDegree = (Me.Seconds / 15)
            tmpSecondDegree = tmpDegree * 90
            Return 90 - tmpSecondDegree
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' This is a shallow copy: value properties are independent, but the Font object is shared with
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim result As AnalogClock
        result = CType(MyBase.MemberwiseClone, AnalogClock)
        Return result
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
