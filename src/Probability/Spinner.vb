' Draws a pie-shaped spinner. Build appends equal sectors labelled from hitValues and marks one as
' hit. Refresh sets the font, text colour and a square size. Draw renders the sector outlines, the
' labels and an arrow toward the hit sector, scaled by zoom and shifted by the offsets. The
' spinner owns Font and Sectors: Refresh disposes a font it replaces, Clone gives the copy its own
' font, and Dispose releases both.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Probability
Public Class Spinner
    Implements ICloneable, IDisposable

    Private _width As Integer = 160
    Private _height As Integer = 160
    Private _left As Integer
    Private _top As Integer
    Private _font As New Font(FontFamily.GenericSansSerif, 12)
    Private _textColor As Color = Color.Black
    Private _sectors As New TCollection(Of SpinnerSector)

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
    Return _left
End Get
Set(ByVal Value As Integer)
    _left = Value
End Set
End Property

Public Property Top() As Integer
Get
    Return _top
End Get
Set(ByVal Value As Integer)
    _top = Value
End Set
End Property

Public Property Font() As Font
Get
    Return _font
End Get
Set(ByVal Value As Font)
    _font = Value
End Set
End Property

Public Property TextColor() As Color
Get
    Return _textColor
End Get
Set(ByVal Value As Color)
    _textColor = Value
End Set
End Property

Public Property Sectors() As TCollection(Of SpinnerSector)
Get
    Return _sectors
End Get
Set(ByVal Value As TCollection(Of SpinnerSector))
    _sectors = Value
End Set
End Property

Public Sub Build(ByVal numberOfSectors As Integer, ByVal hitValues As List(Of Integer), ByVal pointerIndex As Integer)

    Dim myS As SpinnerSector
    ' For example, 8 sectors give 45 degrees each. hitValues needs at least numberOfSectors
    ' entries. Existing sectors are kept, so calling Build twice appends a second set.
    Dim sectorAngle As Single = CSng(360 / numberOfSectors)

    For i = 0 To numberOfSectors - 1
        myS = New SpinnerSector
        myS.SweepAngle = sectorAngle
        ' Str puts a leading space before non-negative numbers, so 5 becomes " 5".
        myS.Text = Str(hitValues(i))
        ' A pointerIndex outside 0 to numberOfSectors-1 marks no sector, and Draw then draws no
        ' arrow.
        If i = pointerIndex Then
            myS.IsHit = True
        End If
        Sectors.Add(myS)
    Next

End Sub

Public Sub Refresh(ByVal myFont As Font, ByVal myColor As Color, ByVal spinnerSize As Integer)
    ' The previous font is held so it can be disposed only after a replacement exists. It is not
    ' disposed if the same object ends up assigned.
    Dim oldFont As Font = _font
    Try
        Font = myFont.Clone()
    Catch ex As ArgumentException
        Font = FontUtilities.GetSafeFont(myFont.Name, myFont.Size, myFont.Style)
    End Try
    If oldFont IsNot Nothing AndAlso oldFont IsNot _font Then
        oldFont.Dispose()
    End If
    TextColor = myColor
    ' Height and Width are set equal, so the spinner is always drawn as a circle after Refresh.
    Height = spinnerSize
    Width = spinnerSize
End Sub

Public Sub Draw(myGraphics As System.Drawing.Graphics, zoom As System.Single, offsetLeft As System.Int32, offsetTop As System.Int32, myStringFormat As System.Drawing.StringFormat)

    If myGraphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
    End If
    If myStringFormat Is Nothing Then
        Throw New ArgumentNullException("stringFormat")
    End If

    Dim myPen As New Pen(Color.Black, 1)
    Dim myBoldPen As New Pen(Color.Black)
    Dim mySolid As New SolidBrush(Color.AliceBlue)
    Dim myHatch As HatchBrush = Nothing

    Dim myTextBrush As New SolidBrush(TextColor)
    ' The text is drawn 1.2 times the stored size, times zoom. For example, 12 at zoom 1 gives
    ' 14.4.
    Dim myFontSize As Single = CSng(Font.Size * 1.2 * zoom)
    Dim myFontZoomed As New Font(Font.Name, myFontSize, Font.Style)
    Dim myCenteredStringFormat As StringFormat = Nothing

    Try
        Dim sectorAngle As Single
        Dim x As Single
        Dim y As Single

        ' Figure out where to draw the Pie and the Text
        Dim Left As Integer = CInt(_left * zoom - offsetLeft)
        Dim Top As Integer = CInt(_top * zoom - offsetTop)
        Dim Width As Integer = CInt(_width * zoom)
        Dim Height As Integer = CInt(_height * zoom)
        ' These locals shadow the properties. For example, _left 10, zoom 2 and offsetLeft 5 give
        ' 15.
        Dim destRect1 As New Rectangle(Left, Top, Width, Height)
        Dim destRectF As New RectangleF(Left, Top, Width, Height)

        ' Draw the Pie
        Dim startAngle As Single = 270
        ' GDI+ measures angles clockwise from the positive x axis, so 270 is the top. Sectors run
        ' clockwise from there, and the same walk is repeated for the labels.
        Dim swapAngle As Single = startAngle
        For i = 0 To Sectors.Count - 1
            sectorAngle = Sectors(i).SweepAngle
            myGraphics.DrawPie(myPen, destRect1, swapAngle, sectorAngle)
            swapAngle += sectorAngle
            If swapAngle > 360 Then
                swapAngle -= 360
            End If
        Next

        ' Draw the Text
        myCenteredStringFormat = CType(myStringFormat.Clone(), StringFormat)
        ' A clone is centred so the caller's StringFormat stays unchanged.
        myCenteredStringFormat.Alignment = StringAlignment.Center
        myCenteredStringFormat.LineAlignment = StringAlignment.Center

        Dim xCenter As Single = (destRect1.Left + destRect1.Right) / 2
        Dim yCenter As Single = (destRect1.Top + destRect1.Bottom) / 2

        ' Figure out the radius to be used to calculate where to draw the text.
        ' I made this .33 to be between the center and the outer radius.
        Dim radius As Single = (destRect1.Width + destRect1.Height) / 2 * 0.33

        ' At 160 by 160 and zoom 1, the text radius is 160 × 0.33 = 52.8.
        Dim radians As Double

        swapAngle = startAngle
        For i = 0 To Sectors.Count - 1
            sectorAngle = Sectors(i).SweepAngle

            ' Figure out where to draw the text
            radians = Math.PI * (swapAngle + (sectorAngle / 2)) / 180.0
            ' Screen y grows downward, which matches DrawPie's angles. With 4 sectors the first
            ' label sits at 315 degrees, up and to the right of centre.
            x = xCenter + CSng(radius * Math.Cos(radians))
            y = yCenter + CSng(radius * Math.Sin(radians))

            myGraphics.DrawString(Sectors(i).Text, myFontZoomed, myTextBrush, x, y, myCenteredStringFormat)

            swapAngle += sectorAngle
            If swapAngle > 360 Then
                swapAngle -= 360
            End If
        Next

        ' Draw the arrow pointer for the hit sector.
        myBoldPen.EndCap = LineCap.ArrowAnchor
        myBoldPen.StartCap = LineCap.RoundAnchor
        Dim halfWidth As Integer = destRect1.Width \ 2
        Dim xAnchor As Integer = destRect1.Left + halfWidth
        ' Both axes add halfWidth, which gives the centre for the square size Refresh sets.
        Dim yAnchor As Integer = destRect1.Top + halfWidth
        Dim centerPoint As New Point(xAnchor, yAnchor)
        Dim scaleRadius As Single = 0.7F
        ' For example, a width of 160 gives a halfWidth of 80 and a pen about 5.3 wide.
        myBoldPen.Width = CSng(halfWidth / 15)   ' Make the arrow line width thicker

        Dim radianAngle As Double
        Dim endPoint As Point
        ' Angles here are counted clockwise from the top, and 90 minus the angle converts them to
        ' GetPoint's counterclockwise-from-x convention. With 4 sectors and hit index 0, the mid
        ' angle is 45, giving 90 - 45 = 45. That points up-right, matching the first label. The
        ' arrow length is 52.8 × 0.7 ≈ 37.
        startAngle = 0
        For i = 0 To Sectors.Count - 1
            sectorAngle = Sectors(i).SweepAngle

            If Sectors(i).IsHit Then
                ' The Pointer
                radianAngle = (startAngle + sectorAngle / 2)
                radianAngle = 90 - radianAngle
                endPoint = GetPoint(radianAngle, radius * scaleRadius, centerPoint)
                myGraphics.DrawLine(myBoldPen, centerPoint, endPoint)
            End If

            startAngle += sectorAngle
            If startAngle > 360 Then
                startAngle -= 360
            End If
        Next
    Finally
        ' Cleaning up
        If mySolid IsNot Nothing Then
            mySolid.Dispose()
        End If
        If myTextBrush IsNot Nothing Then
            myTextBrush.Dispose()
        End If
        If myHatch IsNot Nothing Then
            myHatch.Dispose()
        End If
        If myPen IsNot Nothing Then
            myPen.Dispose()
        End If
        If myBoldPen IsNot Nothing Then
            myBoldPen.Dispose()
        End If
        If myFontZoomed IsNot Nothing Then
            myFontZoomed.Dispose()
        End If
        If myCenteredStringFormat IsNot Nothing Then
            myCenteredStringFormat.Dispose()
        End If
    End Try
End Sub

''' <summary>
''' For example, 90 degrees, radius 10 and centre (50,50) give (50,40), straight above the centre.
''' </summary>
Private Function GetPoint(ByVal degrees As Double, ByVal radius As Double, ByVal center As Point) As Point
    Dim myPoint As Point

    Dim rads As Double = degrees * Math.PI / 180.0
    myPoint.X = CInt(center.X + Math.Round(radius * Math.Cos(rads)))
    myPoint.Y = CInt(center.Y - Math.Round(radius * Math.Sin(rads)))   ' the Y coordinate is flipped... silly Windows.

    Return myPoint
End Function

Public Function Clone() As Object Implements System.ICloneable.Clone
    ' MemberwiseClone shares the Font and Sectors references. Without these replacements,
    ' disposing one spinner would dispose the other's font.
    Dim mySpinner As Spinner = MyBase.MemberwiseClone()
    mySpinner.Font = CType(Font.Clone(), Font)
    mySpinner.Sectors = CType(Sectors.Clone(), TCollection(Of SpinnerSector))
    Return mySpinner
End Function

#Region "IDisposable Support"
' To detect redundant calls
Private disposedValue As Boolean

' IDisposable
Protected Overridable Sub Dispose(disposing As Boolean)
    ' A second call does nothing. disposedValue is set even when disposing is False, and then the
    ' managed members are left alone.
    If Not Me.disposedValue Then
        If disposing Then
            If Font IsNot Nothing Then
                Font.Dispose()
            End If
            If Sectors IsNot Nothing Then
                Sectors.Dispose()
            End If
        End If
    End If
    Me.disposedValue = True
End Sub

' This code added by Visual Basic to correctly implement the disposable pattern.
Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
    ' A finalizer run is not needed once Dispose(True) has released the members.
    GC.SuppressFinalize(Me)
End Sub
#End Region

End Class
End Namespace
