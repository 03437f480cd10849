' Models a cone for volume and surface area figures. SetValues scales the stored width and height
' by the value set's adjustment and writes them into a diameter label and a height label.
' AcquireVolume and AcquireSurfaceArea later parse those labels back and produce a whole number, a
' two-place decimal or a common fraction, according to FractionalValues. CalculateDimensions sizes
' the labels, which SetLocationLeft and SetLocationTop then place relative to the shape's Left,
' Top, Width and Height, and the Adjust methods shift the shape and its labels together. Draw
' outlines the cone with GDI+ and turns the height label a quarter turn beside the vertical axis.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions
Namespace Geometry
Public Class Cone
    Inherits SolidObject

    ''' <summary>
    ''' Shows the diameter and also acts as its store: SetValues fills it, and the Acquire methods
    ''' parse its CardinalNumber text back as the diameter.
    ''' </summary>
    Private m_fractionDiameter As New XFractionLabel
    ''' <summary>
    ''' Holds the cone's height, filled from the second numerator and denominator; Draw renders it
    ''' rotated beside the dashed vertical axis.
    ''' </summary>
    Private m_fractionHeight As New XFractionLabel

    Public Sub New()
        Name = "cone"
    End Sub

    Public Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)

        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        ' Store a copy of the values.
        ' --
        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight
        Depth = valueSet.ShapeDepth
        FractionalValues = valueSet.FractionalValues

        ' Set the values for the structure.
        ' --
        Dim adjustment As Decimal = valueSet.ValuesAdjustment
        Dim numerator1 As Integer = valueSet.Numerator1
        Dim numerator2 As Integer = valueSet.Numerator2
        Dim denominator1 As Integer = valueSet.Denominator1
        Dim denominator2 As Integer = valueSet.Denominator2
        ' The drawn Width and Height are multiplied by ValuesAdjustment to get the displayed
        ' measurements; for example, Width 50 with adjustment 0.25 gives a diameter of 12.5 before
        ' the mode below is applied.
        Dim adjustedDiameter As Decimal = CType(Width, Decimal) * adjustment
        Dim adjustedHeight As Decimal = CType(Height, Decimal) * adjustment
        Dim diameter, coneHeight As Decimal
        ' None and Common both round to a whole number, because CType from Decimal to Integer
        ' rounds to nearest with halves to even, so 12.5 becomes 12 and 13.5 becomes 14; Decimals
        ' keeps the exact product. Any other FractionalValues leaves both values at zero.
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                diameter = CType(adjustedDiameter, Integer)
                coneHeight = CType(adjustedHeight, Integer)
            Case VolumeFractionalEnumeration.Decimals
                diameter = adjustedDiameter
                coneHeight = adjustedHeight
            Case VolumeFractionalEnumeration.Common
                diameter = CType(adjustedDiameter, Integer)
                coneHeight = CType(adjustedHeight, Integer)
        End Select

        ' Set values.
        m_fractionDiameter.SetValuesForShapes(CType(numerator1, Decimal), CType(denominator1, Decimal), diameter)
        ' The height takes the second numerator and denominator. In None and Decimals modes the
        ' Acquire methods read back only the whole part of each label, and only Common mode builds
        ' a Fraction from a whole label.
        m_fractionHeight.SetValuesForShapes(CType(numerator2, Decimal), CType(denominator2, Decimal), coneHeight)

    End Sub

    ''' <summary>
    ''' Both labels receive the same unit text, so diameter and height display matching units.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        m_fractionDiameter.Unit.Text = measurementUnit
        m_fractionHeight.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Computes pi times radius squared times one third of the height from the label texts, so
    ''' SetValues must run first. Diameter 6 and height 4 give 37.699, which is 38 in None mode and
    ''' 37.70 in Decimals mode; in Common mode 37.70 is turned into a Fraction whose parts fill the
    ''' result. In None and Decimals the numerator and denominator stay zero, so the returned label
    ''' carries only its whole part.
    ''' </summary>
    Public Overrides Function AcquireVolume() As XFractionLabel

        Dim volume As XFractionLabel = Nothing
        Dim resultNumerator, resultDenominator As Long
        Dim resultWhole As Decimal
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                ' The label text is parsed with culture-aware conversion and halved; pi is
                ' narrowed to Single, so the inputs have single precision even though ^ returns
                ' Double.
                Dim radius As Single = CType(m_fractionDiameter.CardinalNumber.Text, Single) / 2.0F
                Dim coneHeight As Single = CType(m_fractionHeight.CardinalNumber.Text, Single)
                Dim pi As Single = CSng(Math.PI)
                ' Converting to Decimal and then to Integer rounds to nearest with halves to even,
                ' rather than truncating.
                resultWhole = CType(CType(pi * (radius ^ 2) * (coneHeight / 3), Decimal), Integer)
            Case VolumeFractionalEnumeration.Decimals
                Dim radius As Single = CType(m_fractionDiameter.CardinalNumber.Text, Single) / 2.0F
                Dim coneHeight As Single = CType(m_fractionHeight.CardinalNumber.Text, Single)
                Dim pi As Single = CSng(Math.PI)
                resultWhole = Math.Round(CType((pi) * (radius ^ 2) * (coneHeight / 3), Decimal), 2)
            Case VolumeFractionalEnumeration.Common

                ' Get fraction radius.
                Dim fractionRadius As New Fraction(m_fractionDiameter)
                ' Each Fraction is built from a whole label, so here the numerator and denominator
                ' count, unlike in the other two modes; the diameter is halved in Decimal before
                ' being narrowed to Single.
                Dim fractionHeight As New Fraction(m_fractionHeight)
                Dim pi As Single = CSng(Math.PI)
                Dim radius As Single = CType(fractionRadius.ToDecimal / 2.0D, Single)
                Dim coneHeight As Single = CType(fractionHeight.ToDecimal, Single)
                Dim value As Decimal = Math.Round(CType((pi) * (radius ^ 2) * (coneHeight / 3), Decimal), 2)

                ' Set the volume fraction.
                Dim fractionVolume As New Fraction(value, False)
                ' The value already rounded to two places is converted to a Fraction and
                ' normalized, and its whole part, numerator and denominator become the result.
                fractionVolume.Normalize(True)
                resultNumerator = fractionVolume.Numerator
                resultDenominator = fractionVolume.Denominator
                resultWhole = fractionVolume.CardinalNumber
        End Select

        ' Each call returns a new label, so callers can keep or format it without touching the
        ' shape's own labels.
        volume = New XFractionLabel
        volume.SetValuesForShapes(CType(resultNumerator, Decimal), CType(resultDenominator, Decimal), resultWhole)
        Return volume
    End Function

    ''' <summary>
    ''' Adds the base area, pi r squared, to the lateral area, pi r times the slant height, where
    ''' the slant is the square root of r squared plus height squared. Diameter 6 and height 4 give
    ''' radius 3, slant 5, and 28.27 plus 47.12; None mode returns 75, and Common mode turns 75.40
    ''' into a Fraction. As in AcquireVolume, only Common fills the numerator and denominator.
    ''' </summary>
    Public Overrides Function AcquireSurfaceArea() As XFractionLabel

        Dim surfaceArea As XFractionLabel = Nothing
        Dim resultNumerator, resultDenominator As Long
        Dim resultWhole As Decimal
        Select Case FractionalValues

            Case VolumeFractionalEnumeration.None
                Dim radius As Single = CType(m_fractionDiameter.CardinalNumber.Text, Single) / 2.0F
                Dim coneHeight As Single = CType(m_fractionHeight.CardinalNumber.Text, Single)
                Dim pi As Single = CSng(Math.PI)

                Dim baseArea As Decimal = CType(pi * (radius ^ 2), Decimal)
                ' This is the slant height along the cone's side; radius 3 and height 4 give 5.
                Dim slant As Decimal = CType(Math.Sqrt((radius ^ 2) + (coneHeight ^ 2)), Decimal)
                ' The Decimal intermediates are narrowed back to Single for the sum, which is then
                ' rounded to a whole number with halves to even.
                resultWhole = CType(Convert.ToSingle(baseArea) + pi * radius * Convert.ToSingle(slant), Integer)

            Case VolumeFractionalEnumeration.Decimals
                ' Radius and height are Decimal here, but ^ returns Double, so the base area and the slant
                ' are still computed in floating point. Diameter 6 and height 4 give 75.40.
                Dim radius As Decimal = CType(m_fractionDiameter.CardinalNumber.Text, Decimal) / 2.0D
                Dim coneHeight As Decimal = CType(m_fractionHeight.CardinalNumber.Text, Decimal)
                Dim pi As Single = CSng(Math.PI)

                Dim baseArea As Decimal = CType(pi * (radius ^ 2), Decimal)
                Dim slant As Decimal = CType(Math.Sqrt((radius ^ 2) + (coneHeight ^ 2)), Decimal)

                resultWhole = Math.Round(CType(Convert.ToSingle(baseArea) + pi * Convert.ToSingle(radius) * _
                    Convert.ToSingle(slant), Decimal), 2)

            Case VolumeFractionalEnumeration.Common
                ' Get fraction radius.
                Dim fractionRadius As New Fraction(m_fractionDiameter)
                Dim fractionHeight As New Fraction(m_fractionHeight)
                Dim pi As Single = CSng(Math.PI)
                Dim radius As Single = CType(fractionRadius.ToDecimal / 2.0D, Single)
                Dim coneHeight As Single = CType(fractionHeight.ToDecimal, Single)

                Dim baseArea As Decimal = CType(pi * (radius ^ 2), Decimal)
                Dim slant As Decimal = CType(Math.Sqrt((radius ^ 2) + (coneHeight ^ 2)), Decimal)

                ' The sum is rounded to two places before the Fraction conversion, as in the
                ' volume path.
                Dim value As Decimal = Math.Round(CType(Convert.ToSingle(baseArea) + pi * radius * Convert.ToSingle(slant), Decimal), 2)
                ' Set the area fraction.
                Dim fractionArea As New Fraction(value, False)
                fractionArea.Normalize(True)
                resultNumerator = fractionArea.Numerator
                resultDenominator = fractionArea.Denominator
                resultWhole = fractionArea.CardinalNumber
        End Select

        surfaceArea = New XFractionLabel
        surfaceArea.SetValuesForShapes(CType(resultNumerator, Decimal), CType(resultDenominator, Decimal), resultWhole)
        Return surfaceArea
    End Function

    ''' <summary>
    ''' LineColor drives the outline pen in Draw, while the fonts, color and keyColor go to both
    ''' labels.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color,
                                                ByVal keyColor As Color, ByVal lineColor As Color)

        ' Store values.
        Me.LineColor = lineColor
        Me.Color = color

        ' Update fraction objects.
        ' --
        m_fractionDiameter.Update(font, reducedFont, color, keyColor)
        m_fractionHeight.Update(font, reducedFont, color, keyColor)

    End Sub

    ''' <summary>
    ''' The labels are measured before the outer size is worked out; SetLocationLeft and
    ''' SetLocationTop read the labels' Width and Height, so this should run before positioning.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        ' Calculate sizes in the fraction.
        ' --
        m_fractionDiameter.CalculateDimensions()
        m_fractionHeight.CalculateDimensions()

        ' Calculate width.
        ' --
        CalculateWidth()

        ' Calculate height.
        ' --
        CalculateHeight()

    End Sub

    ''' <summary>
    ''' The outer width equals the drawn base width.
    ''' </summary>
    Private Sub CalculateWidth()
        OuterWidth = Width
    End Sub

    ''' <summary>
    ''' The front arc of the base ellipse hangs w/8 below the base line, so Width / 8 is added.
    ''' Width 80 and Height 100 give 100 + 10 + 10 = 120. The conversion to Integer rounds halves to
    ''' even, so Width 84 adds 10.
    ''' </summary>
    Private Sub CalculateHeight()

        ' Total up the tallest overall height of the symbol.
        OuterHeight = Height + CType(Width / 8, Integer) + 10  ' add 10 pixels so that the structure is draw properly when rotated in the printer

    End Sub

    ''' <summary>
    ''' Draw turns the height label about its centre, so its on-screen width becomes its Height.
    ''' Subtracting half its Width and half its Height puts that centre half a label height left of
    ''' the axis, and the turned label then ends at the dashed line. Left 0, Width 80 and a 40 by 20
    ''' label give 40 - 20 - 10 = 10, a centre at 30 and a turned span from 20 to 40. The diameter
    ''' label starts 2 units right of the axis.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)

        ' Store left side.
        Me.Left = left

        ' Calculate the left side of the fraction height.
        m_fractionHeight.SetHorizontalLeft(left + Width \ 2 - m_fractionHeight.Width \ 2 - m_fractionHeight.Height \ 2)

        ' Calculate the left side of the fraction diameter.
        m_fractionDiameter.SetHorizontalLeft(left + Width \ 2 + 2)

    End Sub

    ''' <summary>
    ''' The height label is centred vertically on the axis, and rotating about its own centre keeps
    ''' it there; the diameter label's bottom edge sits on the base line at Top + Height, to the
    ''' right of the axis.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        ' Store top.
        Me.Top = top

        ' Calculate top of fraction height.
        m_fractionHeight.SetLocationTop(Me.Top + Height \ 2 - m_fractionHeight.Height \ 2)

        ' Calculate top of fraction diameter.
        m_fractionDiameter.SetLocationTop(Me.Top + Height - m_fractionDiameter.Height)

    End Sub

    ''' <summary>
    ''' Moving the shape and both labels by the same delta keeps their relative placement without
    ''' recomputing the layout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' Adjust location.
        Left = Left + leftAdjustment

        ' Adjust horizontal left of fraction height.
        m_fractionHeight.AdjustLocationLeft(leftAdjustment)

        ' Adjust horizontal left of fraction diameter.
        m_fractionDiameter.AdjustLocationLeft(leftAdjustment)

    End Sub

    ''' <summary>
    ''' This is the vertical counterpart of AdjustLocationLeft: the labels move by the delta rather
    ''' than being placed again from Top.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        ' Adjust top.
        Top = Top + topAdjustment

        ' Adjust top of the fraction height.
        m_fractionHeight.AdjustLocationTop(topAdjustment)

        ' Adjust top of fraction diameter.
        m_fractionDiameter.AdjustLocationTop(topAdjustment)

    End Sub

    ''' <summary>
    ''' Only the stored colour and the labels change; the outline pen still uses LineColor.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)

        ' Store color.
        Me.Color = color

        ' Set color of fraction height.
        m_fractionHeight.SetColor(color)

        ' Set color of fraction diameter.
        m_fractionDiameter.SetColor(color)

    End Sub

    ''' <summary>
    ''' Positions are scaled by zoom and the offsets subtracted afterwards, so the offsets are in
    ''' zoomed pixels; zoom 2, Left 30 and offsetLeft 10 put the shape at x 50. The pen width also
    ''' scales with zoom.
    ''' </summary>
    Public Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
                              ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' Validate parameters.
        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Create pen.
        Dim myPen As New Pen(LineColor, 1 * zoom)

        ' Store the offset location for easy access.
        Dim offsetX As Single = Left * zoom - offsetLeft
        Dim offsetY As Single = Top * zoom - offsetTop

        ' Set locations.
        Dim w As Single = Width * zoom
        Dim h As Single = Height * zoom
        Dim r As Single = w / 2.0F

        ' Create dash arrays.
        ' --
        Dim dashArray1() As Single = {4, 3}
        Dim dashArray2() As Single = {1}

        ' Draw central vertical, hanging height.
        myPen.DashPattern = dashArray1
        ' The axis is dashed from the apex straight down to the centre of the base. Assigning
        ' DashPattern switches the pen to a custom dash, and setting DashStyle back to Solid
        ' restores plain strokes for the sides.
        myGraphics.DrawLine(myPen, offsetX + r, offsetY, offsetX + r, offsetY + h)
        myPen.DashStyle = Drawing2D.DashStyle.Solid

        ' Draw triangle.
        myGraphics.DrawLine(myPen, offsetX + r, offsetY, offsetX, offsetY + h)
        myGraphics.DrawLine(myPen, offsetX + r, offsetY, offsetX + w, offsetY + h)
        ' The base chord from corner to corner is dashed like the axis, and the pen then returns
        ' to solid for the front arc.
        myPen.DashPattern = dashArray1
        myGraphics.DrawLine(myPen, offsetX, offsetY + h, offsetX + w, offsetY + h)
        myPen.DashStyle = Drawing2D.DashStyle.Solid

        ' Draw front contour.
        ' --
        myGraphics.DrawArc(myPen, New RectangleF(offsetX, (offsetY + h) - (w / 8), w, w / 4), 0, 180)

        ' Draw back contour.
        ' --
        Dim frontContourFancyDashArray() As Single = {1, 2}
        myPen.DashPattern = frontContourFancyDashArray
        ' Both arcs use a rectangle w/4 tall centred on the base line, which gives a flattened
        ' ellipse. GDI+ sweeps clockwise with y pointing down, so 0 to 180 drew the lower, front
        ' half solid, and 180 to 180 here draws the upper, back half with a 1-on 2-off pattern
        ' scaled by pen width, inset 2 units on each side.
        myGraphics.DrawArc(myPen, New RectangleF(offsetX + 2, (offsetY + h) - (w / 8), w - 4, w / 4), 180, 180)
        myPen.DashPattern = dashArray2

        ' Centre of shape.
        ' --
        Dim transformationMatrix As System.Drawing.Drawing2D.Matrix
        Dim xRotationCenter, yRotationCenter As Single
        ' The height label is drawn with zero offsets, so this translation by minus the offsets
        ' takes their place.
        Dim xRotationTopAdjustment As Single = -offsetLeft
        Dim yRotationTopAdjustment As Single = -offsetTop

        ' Adjust top if drawing to printer.
        If toPrinter Then
            ' Assigning Transform later replaces the whole matrix, so on a printer the existing
            ' translation is read here and folded into the new matrix.
            xRotationTopAdjustment = myGraphics.Transform.OffsetX - offsetLeft
            yRotationTopAdjustment = myGraphics.Transform.OffsetY - offsetTop
        End If

        ' Rotate measurement.
        ' --
        Dim myGraphicsRemoval As System.Drawing.Drawing2D.GraphicsState
        ' Saving the state lets Restore remove the rotation, so the diameter label and anything
        ' drawn afterwards are not rotated.
        myGraphicsRemoval = myGraphics.Save()
        transformationMatrix = New System.Drawing.Drawing2D.Matrix()
        transformationMatrix.Translate(xRotationTopAdjustment, yRotationTopAdjustment)
        ' The rotation centre is the height label's own centre in zoomed coordinates, so the label
        ' turns in place.
        xRotationCenter = (m_fractionHeight.Left + CSng(m_fractionHeight.Width / 2)) * zoom
        yRotationCenter = (m_fractionHeight.Top + CSng(m_fractionHeight.Height / 2)) * zoom
        ' With the default prepend order, the rotation applies before the translation. On a y-down
        ' surface, 270 degrees clockwise is a quarter turn counter-clockwise, so the height text
        ' reads bottom to top along the axis.
        transformationMatrix.RotateAt(270, New System.Drawing.PointF(xRotationCenter, yRotationCenter))
        myGraphics.Transform = transformationMatrix
        m_fractionHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
        myGraphics.Restore(myGraphicsRemoval)

        ' Draw diameter.
        m_fractionDiameter.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        myPen.Dispose()

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the label references, so both labels are cloned to keep the copy's
    ''' values and layout separate from the original's.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' Shallow copy.
        Dim cloneTemp As Cone = CType(MemberwiseClone(), Cone)

        ' Deep copy.
        cloneTemp.m_fractionDiameter = CType(m_fractionDiameter.Clone(), XFractionLabel)
        cloneTemp.m_fractionHeight = CType(m_fractionHeight.Clone(), XFractionLabel)

        ' Return.
        Return cloneTemp

    End Function

End Class
End Namespace
