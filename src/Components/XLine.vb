' Represents a straight line segment in unzoomed document coordinates and paints it onto a
' Graphics surface at a given zoom and scroll offset. Each drawing call scales the stored
' endpoints by the zoom and subtracts the offsets. It then draws the main stroke with a pen whose
' dash pattern follows DashStyle. For lines styled as divisions it also adds an arm whose shape is
' picked by the workspace-wide VerticalDivisionFormat setting. The location adjusters move both
' endpoints together, and Clone gives a field-by-field copy.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Components
Public Class XLine
    Implements ICloneable, IDisposable

#Region " Instance Attributes "

    <CategoryAttribute("Line"),
    DescriptionAttribute("Line Key"),
    BrowsableAttribute(False),
     PropertyOrderAttribute(1)>
    Public Property Key As String = String.Empty
    <CategoryAttribute("Line"),
    DescriptionAttribute("Line's Visibility"),
    PropertyOrderAttribute(1)>
    Public Property Visible As Boolean = True

    <CategoryAttribute("Line"),
    DescriptionAttribute("Line Mobility State"),
    BrowsableAttribute(True),
     PropertyOrderAttribute(2)>
    Public Property Active As Boolean = True

    <CategoryAttribute("Line"),
    DescriptionAttribute("Initial X Coordinate of the Line"),
    PropertyOrderAttribute(1)>
    Public Property X1 As Single

    <CategoryAttribute("Line"),
    DescriptionAttribute("End X Coordinate of the Line"),
    PropertyOrderAttribute(2)>
    Public Property X2 As Single

    <CategoryAttribute("Line"),
    DescriptionAttribute("Initial Y Coordinate of the Line"),
    PropertyOrderAttribute(3)>
    Public Property Y1 As Single

    <CategoryAttribute("Line"),
    DescriptionAttribute("End Y Coordinate of the Line"),
    PropertyOrderAttribute(4)>
    Public Property Y2 As Single

    <CategoryAttribute("Line"),
    DescriptionAttribute("Primary Color of the Line"),
    PropertyOrderAttribute(5)>
    Public Property Color As Color = Color.Black

    <CategoryAttribute("Line"),
    DescriptionAttribute("Key Color of the Line. Red by Default"),
    PropertyOrderAttribute(6)>
    Public Property KeyColor As Color = Color.Red

    <CategoryAttribute("Line"),
    DescriptionAttribute("Width of the Line"),
    PropertyOrderAttribute(7)>
    Public Property Width As Integer = 1

    <CategoryAttribute("Line"),
    DescriptionAttribute("Length of the Line"),
    PropertyOrderAttribute(8)>
    Public Property Length As Integer = 1

    <CategoryAttribute("Line"),
    DescriptionAttribute("Style of the Line"),
    PropertyOrderAttribute(9)>
    Public Property Style As String = "normal"

    ''' <summary>
    ''' Used only when Style is "division": in the standard format it is the vertical span of the
    ''' curved arm, otherwise it is subtracted from Y2 so the straight arm ends above the line's
    ''' end.
    ''' </summary>
    <CategoryAttribute("Line"),
    DescriptionAttribute("Height of the line when acting as division arm"),
    PropertyOrderAttribute(10)>
    Public Property ArmHeight As Integer

    ''' <summary>
    ''' Horizontal bulge of the curved division arm, scaled by the zoom; a positive value bends the
    ''' curve to the right of the start point.
    ''' </summary>
    <CategoryAttribute("Line"),
    DescriptionAttribute("Depth of the curve when the line is used as the division arm"),
    PropertyOrderAttribute(11)>
    Public Property ArmDepth As Integer

    <CategoryAttribute("Line"),
    DescriptionAttribute("Line Dash Style"),
    PropertyOrderAttribute(12)>
    Public Property DashStyle As DashStyle = Drawing2D.DashStyle.Solid

<CategoryAttribute("Line"),
    DescriptionAttribute("Tag 1 Property"),
    BrowsableAttribute(False),
     PropertyOrderAttribute(11)>
    Public Property Tag1 As Integer
    <CategoryAttribute("Line"),
    DescriptionAttribute("Tag 2 Property"),
    BrowsableAttribute(False),
     PropertyOrderAttribute(12)>
    Public Property Tag2 As Integer

#End Region

    ' Public Methods

    Public Sub New()

    End Sub

    Public Sub New(color As Color)
        Me.Color = color
    End Sub

    ''' <summary>
    ''' Shifts both endpoints by the same amount, so the line keeps its length and direction.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        X1 += leftAdjustment
        X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft; a negative adjustment moves the line up.
    ''' </summary>
    Public Sub AdjustLocationTop(topAdjustment As Integer)
        Y1 += topAdjustment
        Y2 += topAdjustment
    End Sub

    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Invisible lines return before any pen is created, so nothing needs disposing.
        If Visible = False Then Return
        Dim myPen As Pen     ' Line Pen
        Dim armPen As Pen     ' Division arm pen
        ' Pen width scales with the zoom and is rounded to a whole number; for example Width 3 at
        ' zoom 1.5 gives CInt(4.5) = 4, because CInt rounds halves to the even neighbour.
        Dim linewidth As Integer = CInt(Width * zoom)    ' Line Width
        Dim startX As Single         ' Starting X Coordinate
        Dim endX As Single         ' Ending X Coordinate
        Dim startY As Single         ' Starting Y Coordinate
        Dim endY As Single         ' Ending Y Coordinate

        ' Document coordinates become screen coordinates: X1 = 100 at zoom 1.5 with offsetLeft 20
        ' gives 100 * 1.5 - 20 = 130.
        startX = (X1 * zoom) - offsetLeft
        endX = (X2 * zoom) - offsetLeft
        startY = (Y1 * zoom) - offsetTop
        endY = (Y2 * zoom) - offsetTop

        myPen = New Pen(Me.Color, linewidth)
        armPen = New Pen(Me.Color, linewidth)
        ' Dot gives one unit on and three off; Dash gives three on and three off; GDI+ measures
        ' these lengths in multiples of the pen width. Any other DashStyle value leaves the pen
        ' solid, and the arm pen always stays solid.
        If DashStyle = Drawing2D.DashStyle.Dot Then
            myPen.DashPattern = New Single() {1, 3}
        ElseIf DashStyle = Drawing2D.DashStyle.Dash Then
            myPen.DashPattern = New Single() {3, 3}
        End If
        ' A GDI+ ExternalException from the main stroke is swallowed, so drawing carries on to the
        ' division arm and the pen disposal.
        Try
            graphics.DrawLine(myPen, startX, startY, endX, endY)
        Catch ex As Runtime.InteropServices.ExternalException
        End Try

        ' The style match is exact and case-sensitive; any other text, including the default
        ' "normal", draws only the main stroke.
        If Style = "division" Then   ' It is a division line
            If FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionDisplayEnumeration.Standard Then
                ' Three points define the arm: the start, a midpoint pushed ArmDepth to the right
                ' at half ArmHeight down, and a point ArmHeight below the start. With start (50,
                ' 10), ArmDepth 8 and ArmHeight 20 at zoom 1 they are (50, 10), (58, 20) and (50,
                ' 30), joined by a cardinal spline of tension 0.7.
                Dim pt(2) As PointF
                Dim armDep As Single = (ArmDepth * zoom)
                Dim armHt As Single = (ArmHeight * zoom)
                pt(0) = New PointF(startX, startY)
                pt(1) = New PointF(startX + armDep, (startY + armHt * 0.5))
                pt(2) = New PointF(startX, startY + armHt)
                graphics.DrawCurve(armPen, pt, 0.7F)
            Else
                ' Otherwise a straight vertical arm is drawn at X1 from Y1 down to Y2 minus
                ' ArmHeight, with each coordinate rounded to a whole pixel; Y1 10, Y2 100 and
                ' ArmHeight 20 at zoom 1 give a stroke from y 10 to y 80.
                startX = CInt((X1 * zoom) - offsetLeft)
                endX = CInt((X1 * zoom) - offsetLeft)
                startY = CInt((Y1 * zoom) - offsetTop)
                endY = CInt(((Y2 - ArmHeight) * zoom) - offsetTop)
                graphics.DrawLine(armPen, startX, startY, endX, endY)
            End If
        End If

        myPen.Dispose()
        armPen.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the same scaling, dash, division-arm and error handling as Draw, taking its surface as
    ''' myGraphics.
    ''' </summary>
    Public Sub DrawRotated(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

        If myGraphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If Visible = False Then Return
        Dim myPen As Pen     ' Line Pen
        Dim armPen As Pen     ' Division arm pen
        Dim linewidth As Integer = 0     ' Line Width
        Dim startX As Single         ' Starting X Coordinate
        Dim endX As Single         ' Ending X Coordinate
        Dim startY As Single         ' Starting Y Coordinate
        Dim endY As Single         ' Ending Y Coordinate

        linewidth = CInt(Width * zoom)
        startX = (X1 * zoom) - offsetLeft
        endX = (X2 * zoom) - offsetLeft
        startY = (Y1 * zoom) - offsetTop
        endY = (Y2 * zoom) - offsetTop

        myPen = New Pen(Me.Color, linewidth)
        armPen = New Pen(Me.Color, linewidth)
        If DashStyle = Drawing2D.DashStyle.Dot Then
            myPen.DashPattern = New Single() {1, 3}
        ElseIf DashStyle = Drawing2D.DashStyle.Dash Then
            myPen.DashPattern = New Single() {3, 3}
        End If
        Try
            myGraphics.DrawLine(myPen, startX, startY, endX, endY)
        Catch ex As Runtime.InteropServices.ExternalException
        End Try

        If Style = "division" Then   ' It is a division line
            If FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionDisplayEnumeration.Standard Then
                Dim pt(2) As PointF
                Dim armDep As Single = (ArmDepth * zoom)
                Dim armHt As Single = (ArmHeight * zoom)
                pt(0) = New PointF(startX, startY)
                pt(1) = New PointF(startX + armDep, (startY + armHt * 0.5))
                pt(2) = New PointF(startX, startY + armHt)
                myGraphics.DrawCurve(armPen, pt, 0.7F)
            Else
                startX = CInt((X1 * zoom) - offsetLeft)
                endX = CInt((X1 * zoom) - offsetLeft)
                startY = CInt((Y1 * zoom) - offsetTop)
                endY = CInt(((Y2 - ArmHeight) * zoom) - offsetTop)
                myGraphics.DrawLine(armPen, startX, startY, endX, endY)
            End If
        End If

        myPen.Dispose()
        armPen.Dispose()

    End Sub

#Region " ICloneable Implementation "

    ''' <summary>
    ''' Shallow copy; because all fields are values or immutable strings, the clone can be moved or
    ''' restyled without affecting this line.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#End Region


#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
