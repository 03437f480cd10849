' A rectangular prism whose Width, Height and Depth serve both as its drawing size and, scaled by
' a factor, as the measured values shown in three fraction labels. SetValues fills the labels, and
' AcquireVolume and AcquireSurfaceArea later read them back, either as parsed text or as Fraction
' objects, depending on FractionalValues. CalculateDimensions sizes the labels and the outer box.
' SetLocationLeft and SetLocationTop then place the labels from their Width and Height. Draw
' renders an oblique view with dashed hidden edges and rotates the height and depth labels to lie
' along their edges.
Namespace Geometry
Public Class RectangularPrism
    Inherits SolidObject

    ''' <summary>
    ''' Each prism owns its three labels, so Clone must replace them with copies rather than share
    ''' them.
    ''' </summary>
    Private m_fractionWidth As New Components.XFractionLabel
    Private m_fractionHeight As New Components.XFractionLabel
    Private m_fractionDepth As New Components.XFractionLabel

    Public Sub New()
        Name = "rectangularPrism"
    End Sub

    ''' <summary>
    ''' The prism's own Width, Height and Depth are stored first, because the displayed values are
    ''' derived from them below.
    ''' </summary>
    Public Overrides Sub SetValues(valueSet As VolumeValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException(NameOf(valueSet))

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight
        Depth = valueSet.ShapeDepth
        FractionalValues = valueSet.FractionalValues
        ' The factor turns the shape's size into the shown measurement, e.g. a Width of 150 with a
        ' factor of 0.1 gives a width value of 15.
        Dim valueFactor As Decimal = valueSet.ValuesAdjustment
        Dim widthNumerator As Integer = valueSet.Numerator1
        Dim heightNumerator As Integer = valueSet.Numerator2
        Dim depthNumerator As Integer = valueSet.Numerator3
        Dim widthDenominator As Integer = valueSet.Denominator1
        Dim heightDenominator As Integer = valueSet.Denominator2
        Dim depthDenominator As Integer = valueSet.Denominator3
        Dim widthValue As Decimal = Width * valueFactor
        Dim heightValue As Decimal = Height * valueFactor
        Dim depthValue As Decimal = Depth * valueFactor
        Dim mainWidthValue, mainHeightValue, mainDepthValue As Decimal
        ' members containing the respective width, length and height values
        ' of the prism
        Select Case FractionalValues
            ' CInt on a Decimal rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4; in the
            ' Common case the whole part stays an integer while the fraction travels in the
            ' numerator and denominator.
            Case VolumeFractionalEnumeration.None, VolumeFractionalEnumeration.Common
                ' strictly integer values (or, if a decimal number is input, the
                ' value rounded to a whole number)
                mainWidthValue = CInt(widthValue)
                mainHeightValue = CInt(heightValue)
                mainDepthValue = CInt(depthValue)

            ' Decimal.Round also rounds half to even, so 2.345 gives 2.34 and 2.355 gives 2.36.
            Case VolumeFractionalEnumeration.Decimals
                ' decimal values correct to two decimal places
                mainWidthValue = Decimal.Round(widthValue, 2)
                mainHeightValue = Decimal.Round(heightValue, 2)
                mainDepthValue = Decimal.Round(depthValue, 2)
        End Select

        ' Each label receives its own numerator and denominator pair together with its rounded
        ' main value; the volume and area methods later read these labels back.
        m_fractionWidth.SetValuesForShapes(widthNumerator, widthDenominator, mainWidthValue)
        m_fractionHeight.SetValuesForShapes(heightNumerator, heightDenominator, mainHeightValue)
        m_fractionDepth.SetValuesForShapes(depthNumerator, depthDenominator, mainDepthValue)
    End Sub

    ''' <summary>
    ''' The same unit text goes on all three labels.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        m_fractionWidth.Unit.Text = measurementUnit
        m_fractionHeight.Unit.Text = measurementUnit
        m_fractionDepth.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' The result is a new, unplaced label that carries the volume's numerator, denominator and
    ''' value.
    ''' </summary>
    Public Overrides Function AcquireVolume() As Components.XFractionLabel
        Dim volumeNumerator, volumeDenominator As Long
        Dim volumeValue As Decimal
        Select Case FractionalValues
            ' The label texts are parsed with CDec in the current culture, e.g. 2.5 × 4 × 3 = 30.
            ' Here the numerator and denominator stay 0.
            Case VolumeFractionalEnumeration.None, VolumeFractionalEnumeration.Decimals
                volumeValue = CDec(m_fractionWidth.CardinalNumber.Text) *
                    CDec(m_fractionHeight.CardinalNumber.Text) * CDec(m_fractionDepth.CardinalNumber.Text)
            Case VolumeFractionalEnumeration.Common
                ' Each Fraction is built from a label's stored parts, so the product keeps exact
                ' common fractions rather than rounded decimals.
                Dim fractWidth As New Fractions.Fraction(m_fractionWidth)
                Dim fractHeight As New Fractions.Fraction(m_fractionHeight)
                Dim fractDepth As New Fractions.Fraction(m_fractionDepth)
                Dim fractVolume As Fractions.Fraction = fractWidth * fractHeight * fractDepth
                fractVolume.Normalize(True)
                volumeNumerator = fractVolume.Numerator
                volumeDenominator = fractVolume.Denominator
                volumeValue = CDec(fractVolume.CardinalNumber)
        End Select
        Dim tempFractionLabel As New Components.XFractionLabel
        tempFractionLabel.SetValuesForShapes(volumeNumerator, volumeDenominator, volumeValue)
        Return tempFractionLabel
    End Function

    ''' <summary>
    ''' The surface area is 2(wh + wd + hd); for 2, 3 and 4 that is 2(6 + 8 + 12) = 52.
    ''' </summary>
    Public Overrides Function AcquireSurfaceArea() As Components.XFractionLabel
        Dim surfaceAreaNumerator, surfaceAreaDenominator As Long
        Dim surfaceAreaValue As Decimal
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None, VolumeFractionalEnumeration.Decimals
                surfaceAreaValue = CDec(m_fractionWidth.CardinalNumber.Text) *
                    CDec(m_fractionHeight.CardinalNumber.Text) * 2
                surfaceAreaValue += CDec(m_fractionWidth.CardinalNumber.Text) *
                    CDec(m_fractionDepth.CardinalNumber.Text) * 2
                surfaceAreaValue += CDec(m_fractionHeight.CardinalNumber.Text) *
                    CDec(m_fractionDepth.CardinalNumber.Text) * 2
            Case VolumeFractionalEnumeration.Common
                Dim fractWidth As New Fractions.Fraction(m_fractionWidth)
                Dim fractHeight As New Fractions.Fraction(m_fractionHeight)
                Dim fractDepth As New Fractions.Fraction(m_fractionDepth)
                Dim fract2 As New Fractions.Fraction(0L, 0L, 2L) ' represents the 2 in the
                ' respective parts of the surface area formula
                Dim fractSurfaceArea As Fractions.Fraction = fractWidth * fractHeight * fract2
                fractSurfaceArea.Normalize(True)
                fractSurfaceArea += (fractWidth * fractDepth * fract2)
                fractSurfaceArea.Normalize(True)
                fractSurfaceArea += (fractHeight * fractDepth * fract2)
                fractSurfaceArea.Normalize(True)
                surfaceAreaNumerator = fractSurfaceArea.Numerator
                surfaceAreaDenominator = fractSurfaceArea.Denominator
                surfaceAreaValue = CDec(fractSurfaceArea.CardinalNumber)
        End Select
        Dim tempFractionLabel As New Components.XFractionLabel
        tempFractionLabel.SetValuesForShapes(surfaceAreaNumerator,
                                             surfaceAreaDenominator, surfaceAreaValue)
        Return tempFractionLabel
    End Function

    ''' <summary>
    ''' Only the colors are stored on the prism itself; fonts and the key color go straight to the
    ''' labels.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font,
                                                color As Color, keyColor As Color, lineColor As Color)
        Me.LineColor = lineColor
        Me.Color = color
        m_fractionWidth.Update(font, reducedFont, color, keyColor)
        m_fractionHeight.Update(font, reducedFont, color, keyColor)
        m_fractionDepth.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' The labels are measured first, then the outer box is computed from the shape's own size.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        m_fractionWidth.CalculateDimensions()
        m_fractionHeight.CalculateDimensions()
        m_fractionDepth.CalculateDimensions()
        CalculateWidth()
        CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
        ' The full Depth is reserved horizontally, e.g. Width 100 with Depth 40 gives 140.
        OuterWidth = Width + Depth
    End Sub

    Private Sub CalculateHeight()
        ' The back face rises by half the depth, plus 10 extra, e.g. Height 80 with Depth 40 gives
        ' 80 + 20 + 10 = 110.
        OuterHeight = Height + CInt(Depth / 2) + 10
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer)
        Me.Left = left
        ' The height label is drawn rotated 270° about its center, so its horizontal extent
        ' becomes its Height. Putting its center at left − Height/2 makes it end exactly at the
        ' front face's left edge.
        m_fractionHeight.SetHorizontalLeft(left - (m_fractionHeight.Width \ 2) -
              (m_fractionHeight.Height \ 2))
        ' The width label is centered horizontally under the front face.
        m_fractionWidth.SetHorizontalLeft(left + (Width \ 2) - (m_fractionWidth.Width \ 2))
        ' The receding lower-right edge runs from left + Width to left + Width + Depth/2, so
        ' Depth\4 reaches its midpoint; the extra Height/2 + 3 moves the tilted label outward from
        ' the line.
        m_fractionDepth.SetHorizontalLeft(left + Width + (Depth \ 4) -
              (m_fractionDepth.Width \ 2) + (m_fractionDepth.Height \ 2) + 3)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        ' The given top is the top of the back face, and the front face starts Depth/2 lower,
        ' matching the upward offset used in Draw.
        Me.Top = top + CInt(Depth / 2)
        m_fractionHeight.SetLocationTop(Me.Top + (Height \ 2) - (m_fractionHeight.Height \ 2))
        ' The width label's bottom lines up with the front face's bottom edge, inside the face.
        m_fractionWidth.SetLocationTop(Me.Top + Height - m_fractionWidth.Height)
        ' This uses the raw top, not Me.Top. The lower receding edge runs from top + Depth/2 +
        ' Height up to top + Height, so top + Height + Depth\4 is its midpoint.
        m_fractionDepth.SetLocationTop(top + (Depth \ 4) + Height -
              (m_fractionDepth.Height \ 2) + 3)
    End Sub

    ''' <summary>
    ''' The prism and all three labels move by the same amount, which keeps the layout from
    ''' SetLocationLeft and SetLocationTop.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        Left += leftAdjustment
        m_fractionHeight.AdjustLocationLeft(leftAdjustment)
        m_fractionWidth.AdjustLocationLeft(leftAdjustment)
        m_fractionDepth.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        Top += topAdjustment
        m_fractionHeight.AdjustLocationTop(topAdjustment)
        m_fractionWidth.AdjustLocationTop(topAdjustment)
        m_fractionDepth.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Sub SetColor(color As Color)
        Me.Color = color
        m_fractionHeight.SetColor(color)
        m_fractionWidth.SetColor(color)
        m_fractionDepth.SetColor(color)
    End Sub

    Public Overrides Sub Draw(myGraphics As Graphics, offsetLeft As Integer,
                              offsetTop As Integer, zoom As Single,
                              myStringFormat As StringFormat, drawKey As Boolean,
                              toPrinter As Boolean)
        If myGraphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If
        ' The pen width scales with the zoom so the lines keep their relative thickness.
        Dim myPen As New Pen(LineColor, (1 * zoom))
        Dim dashPattern() As Single = {2.0F, 3.0F}
        Dim linePattern() As Single = {1.0F}

        ' set the initial inputs for the coordinates
        Dim inputX As Single = (Left * zoom) - offsetLeft
        Dim inputY As Single = (Top * zoom) - offsetTop
        Dim inputWidth As Single = (Width * zoom)
        Dim inputHeight As Single = (Height * zoom)
        ' Integer division happens before zooming, e.g. Depth 45 gives 22, and at zoom 2 that is
        ' 44; the back face is offset by this amount both right and up.
        Dim inputDepth As Single = ((Depth \ 2) * zoom)

        ' The front face is drawn with solid lines.
        myGraphics.DrawRectangle(myPen, inputX, inputY, inputWidth, inputHeight)

        ' The top edge of the back face.
        Dim x1 As Single = inputX + inputDepth
        Dim x2 As Single = inputX + inputDepth + inputWidth
        Dim y1 As Single = inputY - inputDepth
        Dim y2 As Single = inputY - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)

        ' The right edge of the back face.
        x1 = inputX + inputDepth + inputWidth
        x2 = inputX + inputDepth + inputWidth
        y1 = inputY - inputDepth
        y2 = inputY + inputHeight - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)

        ' The bottom edge of the back face is hidden behind the solid, so it is dashed.
        myPen.DashPattern = dashPattern
        x1 = inputX + inputDepth
        x2 = inputX + inputDepth + inputWidth
        y1 = inputY + inputHeight - inputDepth
        y2 = inputY + inputHeight - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
        myPen.DashPattern = linePattern

        ' The left edge of the back face is also hidden and dashed; the pen is then returned to
        ' solid for the visible connectors.
        myPen.DashPattern = dashPattern
        x1 = inputX + inputDepth
        x2 = inputX + inputDepth
        y1 = inputY - inputDepth
        y2 = inputY + inputHeight - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
        myPen.DashStyle = Drawing2D.DashStyle.Solid

        ' Edges join the front and back faces at the top-left, top-right and bottom-right corners,
        ' which are visible.
        x1 = inputX
        x2 = inputX + inputDepth
        y1 = inputY
        y2 = inputY - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
        x1 = inputX + inputWidth
        x2 = inputX + inputWidth + inputDepth
        y1 = inputY
        y2 = inputY - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
        x1 = inputX + inputWidth
        x2 = inputX + inputWidth + inputDepth
        y1 = inputY + inputHeight
        y2 = inputY + inputHeight - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)

        ' The bottom-left connector is hidden, so it is dashed.
        myPen.DashPattern = dashPattern
        x1 = inputX
        x2 = inputX + inputDepth
        y1 = inputY + inputHeight
        y2 = inputY + inputHeight - inputDepth
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
        myPen.DashPattern = linePattern

        ' this adjustment is necessitated when printing from preview
        Dim printerOriginX, printerOriginY As Single
        ' Assigning Graphics.Transform below replaces the whole current transform, so any offset
        ' the graphics already has when printing is folded into the new origin here.
        If toPrinter Then
            ' this eliminates the extraneous values gathered in Preview mode
            printerOriginX = myGraphics.Transform.OffsetX - offsetLeft
            printerOriginY = myGraphics.Transform.OffsetY - offsetTop
        Else
            printerOriginX = -offsetLeft
            printerOriginY = -offsetTop
        End If

        ' The following logic draws the height fraction so that its
        ' "A-over-B" position lies to the left of the height     
        Dim fracState As System.Drawing.Drawing2D.GraphicsState
        ' The graphics state is saved so the rotation affects only this label and is undone by
        ' Restore.
        fracState = myGraphics.Save
        Dim fracMatrix As New System.Drawing.Drawing2D.Matrix
        fracMatrix.Translate(printerOriginX, printerOriginY)
        ' The label's position is unzoomed, so its center is zoomed here to match the drawing
        ' space the rotation works in.
        Dim centerX As Single = (m_fractionHeight.Left +
                                 CSng(m_fractionHeight.Width / 2)) * zoom
        Dim centerY As Single = (m_fractionHeight.Top +
                      CSng(m_fractionHeight.Height / 2)) * zoom
        fracMatrix.RotateAt(270, New System.Drawing.PointF(centerX, centerY))
        myGraphics.Transform = fracMatrix
        ' Offsets of 0 are passed because the matrix already holds the translation.
        m_fractionHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
        myGraphics.Restore(fracState)
        fracMatrix.Dispose()

        ' The following logic draws the depth fraction so that its
        ' "A-over-B" position lies towards the front of the shape
        fracState = myGraphics.Save
        fracMatrix = New System.Drawing.Drawing2D.Matrix
        fracMatrix.Translate(printerOriginX, printerOriginY)
        centerX = (m_fractionDepth.Left + CSng(m_fractionDepth.Width / 2)) * zoom
        centerY = (m_fractionDepth.Top + CSng(m_fractionDepth.Height / 2)) * zoom
        ' The back face is offset equally in x and y, so the receding edges slope at 45°; a 315°
        ' rotation tilts the label to follow them.
        fracMatrix.RotateAt(315, New System.Drawing.PointF(centerX, centerY))
        myGraphics.Transform = fracMatrix
        m_fractionDepth.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
        myGraphics.Restore(fracState)
        fracMatrix.Dispose()
        ' The width label stays horizontal, so it is drawn with the normal offsets and no
        ' transform.
        m_fractionWidth.Draw(myGraphics, offsetLeft, offsetTop, zoom,
                             myStringFormat, drawKey, toPrinter)
        myPen.Dispose()

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the label references, so without the three replacements below,
        ' changing the copy's labels would also change the original's labels.
        Dim newShape As RectangularPrism = CType(MemberwiseClone(), RectangularPrism)
        newShape.m_fractionHeight = CType(m_fractionHeight.Clone, Components.XFractionLabel)
        newShape.m_fractionWidth = CType(m_fractionWidth.Clone, Components.XFractionLabel)
        newShape.m_fractionDepth = CType(m_fractionDepth.Clone, Components.XFractionLabel)
        Return newShape
    End Function

End Class
End Namespace
