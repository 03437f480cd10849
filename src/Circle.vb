''' <summary>
''' Holds a circle's layout box, font, color, value text and a choice of diameter or radius, and
''' draws the circle with a horizontal line through its middle and the value text centred above that
''' line. Draw scales the box by zoom and subtracts the scroll offsets. It builds a zoomed copy of
''' the stored font and disposes that copy, the pen and the brush when it is done. Dispose releases
''' the stored font. Clone copies the Font reference, so a clone and its original share one font
''' object.
''' </summary>
Public Class Circle
    Implements ICloneable, IDisposable

#Region "Instance Variables"

    Private _width As Integer = 160

    Private _height As Integer = 160

    Private _left As Integer

    Private _top As Integer

    Private _radius As Integer = 5

    ''' <summary>
    ''' Owned by this instance and released in Dispose; Draw reads only its name, size and style.
    ''' </summary>
    Private _font As Drawing.Font = New Font(FontFamily.GenericSansSerif, 12.0!)

    Private _color As Color = Color.Black

    Private _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Diameter

    ''' <summary>
    ''' The text drawn above the diameter or radius line.
    ''' </summary>
    Private _value As String = String.Empty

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

    Public Property Radius As Integer
        Get
            Return _radius
        End Get
        Set(ByVal value As Integer)
            _radius = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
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

    Public Property DisplayedValue As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValue
        End Get
        Set(ByVal value As CirclesDisplayedValuesEnumeration)
            _displayedValue = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property
#End Region

#Region "Instance Methods"
    Public Sub Draw(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer, myStringFormat As StringFormat)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim circle As Rectangle
        Dim circlePen As Pen = New Pen(Me.Color, 1.0!)
        ' A scaled copy is built for each draw and disposed at the end, so the stored font keeps
        ' its unzoomed size.
        Dim circleFont As Font = New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        ' Example: Left 20, zoom 2, offsetLeft 10 gives 20 * 2 - 10 = 30.
        Dim circleLeft As Integer = CInt(((Me.Left * zoom) - offsetLeft))
        Dim circleTop As Integer = CInt(((Me.Top * zoom) - offsetTop))
        Dim circleWidth As Integer = CInt((Me.Width * zoom))
        Dim circleHeight As Integer = CInt((Me.Height * zoom))

        circle = New Drawing.Rectangle(circleLeft, circleTop, circleWidth, circleHeight)

        'draw the circle
        graphics.DrawEllipse(circlePen, circle)

        'draw the line representing the diameter or radius and return the length for adjustments
        Dim stringMeasurementWidth1 As Integer = CInt(Utilities.GetStringWidth(Me.Value, Me.Font) * zoom)
        Dim diameterX1 As Integer
        Dim diameterY1 As Integer
        Dim diameterX2 As Integer
        Dim diameterY2 As Integer

        Select Case Me.DisplayedValue
            Case CirclesDisplayedValuesEnumeration.Diameter
                ' The diameter runs across the full width at the vertical middle.
                diameterX1 = circleLeft
                diameterY1 = circleTop + circleHeight \ 2
                diameterX2 = circleLeft + circleWidth
                diameterY2 = circleTop + circleHeight \ 2
                ' Example: circleWidth 320 and text width 50 make the text box 320 wide.
                If circleWidth > stringMeasurementWidth1 Then stringMeasurementWidth1 = circleWidth
            Case CirclesDisplayedValuesEnumeration.Radius
                diameterX1 = circleLeft
                diameterY1 = circleTop + circleHeight \ 2
                ' The radius runs from the left edge to the centre, so the text box is at least
                ' half the width.
                diameterX2 = circleLeft + circleWidth \ 2
                diameterY2 = circleTop + circleHeight \ 2
                If circleWidth \ 2 > stringMeasurementWidth1 Then stringMeasurementWidth1 = circleWidth \ 2
        End Select

        graphics.DrawLine(circlePen, diameterX1, diameterY1, diameterX2, diameterY2)

        Dim myBrush As SolidBrush = New SolidBrush(Me.Color)

        'draw the length of the line over top of top point
        Dim stringMeasurementHeight1 As Integer = Utilities.GetStringHeight(Me.Value, circleFont, circleWidth)
        ' The box is as tall as the text in the zoomed font (under Mono taller than zoom times the
        ' font's), and its bottom edge is the line's y, so the text sits directly on top of the line.
        Dim stringRect1 = New RectangleF(CSng((diameterX1 + diameterX2) / 2 - stringMeasurementWidth1 / 2), CSng(diameterY1 - stringMeasurementHeight1), CSng(stringMeasurementWidth1), CSng(stringMeasurementHeight1))

        ' A copy is aligned so the caller's StringFormat stays unchanged.
        Dim stringFormatForCustomAlignments As StringFormat = CType(myStringFormat.Clone, StringFormat)
        stringFormatForCustomAlignments.Alignment = StringAlignment.Center
        stringFormatForCustomAlignments.LineAlignment = StringAlignment.Center

        graphics.DrawString(Me.Value, circleFont, myBrush, stringRect1, stringFormatForCustomAlignments)

        myBrush.Dispose()
        circlePen.Dispose()
        circleFont.Dispose()
    End Sub

#End Region

#Region "Cloneable and Disposable Interface Implementations"
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' Keeps the font from being disposed twice when Dispose is called again.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' The font is released only on the explicit Dispose path, where disposing is True.
            If disposing Then
                Me._font.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Cleanup is already done, so the runtime is told not to finalize this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class
