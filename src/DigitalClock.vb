''' <summary>
''' Models a digital clock readout. It keeps hour, minute and second values along with layout and
''' colour settings, builds the display string and its height in Refresh, and paints a box holding
''' that string in Draw. Update changes only the numbers, so Refresh has to run after Update, or
''' after a change to ClockType, Format24Hour, ShowSeconds, Font or Width, before Draw shows the new
''' text and height. Draw scales the stored unzoomed layout by a zoom factor, and each call creates
''' and disposes its own pen, brush, font and format.
''' </summary>
Public Class DigitalClock
    Implements ICloneable

#Region "Properties"

    ''' <summary>
    ''' Draw writes the time text only when this is True or when the answer key is drawn. The box
    ''' outline is drawn either way.
    ''' </summary>
    Private _active As Boolean
    Public Shadows Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Private _clockType As TimeClockEnumeration
    Public Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Private _format24Hour As TimeFormat24HourEnumeration
    Public Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    ''' <summary>
    ''' Layout width, which Refresh uses to measure text height. Height is normally set by Refresh,
    ''' not by callers.
    ''' </summary>
    Private _width As Integer
    Public Shadows Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Private _height As Integer
    Public Shadows Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Private _left As Integer
    Public Shadows Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    Public Shadows Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Private _seconds As Integer = 15
    Public Shadows Property Seconds() As Integer
        Get
            Return _seconds
        End Get
        Set(ByVal value As Integer)
            _seconds = value
        End Set
    End Property

    Private _minutes As Integer = 15
    Public Shadows Property Minutes() As Integer
        Get
            Return _minutes
        End Get
        Set(ByVal value As Integer)
            _minutes = value
        End Set
    End Property

    Private _hour As Integer = 10
    Public Shadows Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    ''' <summary>
    ''' Stays as this text until the first Refresh, even though the constructor sets different time
    ''' values.
    ''' </summary>
    Private _time As String = "10:10"
    Public Shadows Property Time() As String
        Get
            Return _time
        End Get
        Set(ByVal value As String)
            _time = value
        End Set
    End Property

    Private _font As Font
    Public Shadows Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property
    Private _color As Color = Color.Black
    Public Shadows Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property
    ''' <summary>
    ''' Brush colour that replaces Color when Draw is called with drawKey True.
    ''' </summary>
    Private _keyColor As Color = Color.Black
    Public Shadows Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal value As Color)
            _keyColor = value
        End Set
    End Property
    Private _showSeconds As Boolean
    Public Property ShowSeconds() As Boolean
        Get
            Return _showSeconds
        End Get
        Set
            _showSeconds = Value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Arguments come in the order minutes, hour, seconds; Update takes the same order.
    ''' </summary>
    Public Sub New(ByVal minutes As Integer, ByVal hour As Integer, seconds As Integer)
        Me.Font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Minutes = minutes
        Me.Hour = hour
        Me.Seconds = seconds
    End Sub

    Public Sub Update(ByVal minutes As Integer, ByVal hour As Integer, seconds As Integer)
        Me.Minutes = minutes
        Me.Hour = hour
        Me.Seconds = seconds
    End Sub

    Public Sub Refresh()
        Dim secondsStr As String = String.Empty
        Dim minutesStr As String = String.Empty
        Dim hourStr As String = String.Empty
        ' Concatenating 0 with a value below 10 pads it to two digits, so 7 becomes "07".
        If Seconds < 10 Then secondsStr = 0 & Seconds Else secondsStr = CStr(Seconds)
        If Minutes < 10 Then minutesStr = 0 & Minutes Else minutesStr = CStr(Minutes)
        ' Only a 24-hour hour is padded: hour 9 gives "09" there but "9" on a 12-hour clock.
        If ClockType = TimeClockEnumeration.Hour24 Then
            If Hour < 10 Then hourStr = 0 & Hour Else hourStr = CStr(Hour)
        Else
            hourStr = CStr(Hour)
        End If
        ' The colon is dropped only for a 24-hour clock with NoColon: 9:05 becomes "0905", or
        ' "090530" with ShowSeconds. Otherwise a 24-hour clock gives "09:05" and a 12-hour clock
        ' "9:05".
        If ClockType = TimeClockEnumeration.Hour24 And Format24Hour = TimeFormat24HourEnumeration.NoColon Then
            If ShowSeconds Then Me.Time = hourStr & minutesStr & secondsStr Else Me.Time = hourStr & minutesStr
        Else
            If ShowSeconds Then Me.Time = hourStr & ":" & minutesStr & ":" & secondsStr Else Me.Time = hourStr & ":" & minutesStr
        End If
        'note: there is additional height added to make sure the full text will fit
        'due to fuzziness in graphics font height 
        Me.Height = Utilities.GetStringHeight(Time, Me.Font, Width)
        ' Adds ten percent of the measured height, so 40 becomes 44.
        Me.Height += CInt(Me.Height * 0.1)
    End Sub

    ''' <summary>
    ''' Throws ArgumentNullException for a null graphics or format. The caller's StringFormat is
    ''' cloned, so forcing centre alignment leaves the caller's object untouched.
    ''' </summary>
    Public Overloads Sub Draw(graphics As Graphics, zoom As Single,
                              offsetLeft As Integer, offsetTop As Integer,
                              myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim pen As New Pen(Me.Color, 1S)
        Dim brush As SolidBrush
        If drawKey Then brush = New SolidBrush(Me.KeyColor) Else brush = New SolidBrush(Me.Color)
        Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        Dim StringFormat As StringFormat
        StringFormat = myStringFormat.Clone
        StringFormat.Alignment = StringAlignment.Center
        StringFormat.LineAlignment = StringAlignment.Center
        Dim left As Integer
        Dim top As Integer
        Dim width As Integer
        Dim height As Integer
        ' Stored coordinates are unzoomed: Left 100 at zoom 1.5 with offsetLeft 20 gives 130. The
        ' Single results are converted implicitly to Integer.
        left = Me.Left * zoom - offsetLeft
        top = Me.Top * zoom - offsetTop
        width = Me.Width * zoom
        height = Me.Height * zoom
        Dim rect As Rectangle = New Rectangle(left, top, width, height)
        graphics.DrawRectangle(pen, rect)
        If Me.Active Or drawKey Then graphics.DrawString(Me.Time, font, brush, rect, StringFormat)
        brush.Dispose()
        pen.Dispose()
        font.Dispose()
        StringFormat.Dispose()
    End Sub

#End Region

#Region "ICloneable"

    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares the same Font object. The value-type fields
    ''' and the immutable Time string behave as independent copies.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim myDigitalClock As DigitalClock
        myDigitalClock = DirectCast(MemberwiseClone(), DigitalClock)
        Return myDigitalClock
    End Function

#End Region

End Class
