' Builds a triangular prism whose dimensions are picked at random, shows its measurements through
' five fraction labels, and works out its volume and surface area from those labels. SetValues
' must run first. It places the apex over the base, scales the drawing size by the value set's
' adjustment into whole numbers, decimals or mixed fractions, and fills the labels for base,
' height, both slant sides and depth. AcquireVolume and AcquireSurfaceArea read the labels back,
' so the answers match the displayed, rounded numbers. For layout, call CalculateDimensions, then
' SetLocationLeft and SetLocationTop, which use the stored apex split. Draw renders the outline
' with hidden edges dotted and rotates most labels to lie along their edges.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Geometry
''' <summary>
''' The front triangle's apex sits m_baseLeft units along its base. The back triangle is the same
''' shape moved Depth to the right and Depth / 4 up, which gives the oblique view.
''' </summary>
Public Class TriangularPrism
    Inherits SolidObject

    ''' <summary>
    ''' Each label's cardinal number text is both what is displayed and the input to the volume and
    ''' surface-area answers, so changing a label's content changes those answers.
    ''' </summary>
    Private m_fractionBase As New XFractionLabel
    Private m_fractionBaseHeight As New XFractionLabel
    Private m_fractionDepth As New XFractionLabel
    ''' <summary>
    ''' The left and right slant sides of the triangular face; each is drawn only when its base
    ''' segment is non-zero.
    ''' </summary>
    Private m_fractionHypotenuseLeft As New XFractionLabel
    Private m_fractionHypotenuseRight As New XFractionLabel

    ''' <summary>
    ''' The base is split at the foot of the altitude, in unscaled drawing units: m_baseLeft runs
    ''' from the left corner to under the apex, and m_baseRight covers the rest of Width. Layout and
    ''' drawing use these values, while the labels show scaled copies.
    ''' </summary>
    Private m_baseLeft As Decimal
    Private m_baseRight As Decimal

    Public Sub New()
        Me.Name = "triangularPrism"
    End Sub

    ''' <summary>
    ''' Must run before layout or either Acquire method, because it fixes the apex split and fills
    ''' every label.
    ''' </summary>
    Public Overrides Sub SetValues(valueSet As VolumeValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Me.Width = valueSet.ShapeWidth
        Me.Height = valueSet.ShapeHeight
        Me.Depth = valueSet.ShapeDepth

        Me.FractionalValues = valueSet.FractionalValues
        ' Factor from drawing units to displayed numbers; for example, a Width of 100 with 0.1 is
        ' shown as a base of 10.
        Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
        ' In None and Decimals modes these pairs reach the labels unchanged. In Common mode they
        ' first supply fractional parts and are then overwritten by the normalized results.
        Dim numerator1 As Long = valueSet.Numerator1
        Dim numerator2 As Long = valueSet.Numerator2
        Dim numerator3 As Long = valueSet.Numerator3
        Dim numerator4 As Long = valueSet.Numerator4
        Dim numerator5 As Long = valueSet.Numerator5
        Dim denominator1 As Long = valueSet.Denominator1
        Dim denominator2 As Long = valueSet.Denominator2
        Dim denominator3 As Long = valueSet.Denominator3
        Dim denominator4 As Long = valueSet.Denominator4
        Dim denominator5 As Long = valueSet.Denominator5

        Dim geometryHypotenuse As Decimal
        Dim geometryHeightHypotenuse As Decimal
        Dim geometryValue1 As Decimal
        Dim geometryValue2 As Decimal
        Dim geometryValue3 As Decimal
        Dim geometryValue4 As Decimal
        Dim geometryValue5 As Decimal
        Dim geometryBase As Decimal
        Dim geometryBaseHeight As Decimal
        Dim geometryBaseLeft As Decimal
        Dim geometryBaseRight As Decimal
        Dim geometryDepth As Decimal
        Dim offCentreSide As Decimal
        Dim rightAngleSide As Decimal
        Dim mixedBaseRight As Decimal
        Dim mixedBaseLeft As Decimal
        Dim mixedBase As Decimal
        Dim mixedBaseHeight As Decimal
        Dim mixedDepth As Decimal
        Dim slantLeft As Decimal

        ' Decimal copies of the drawing size; every scaled measurement below derives from them.
        Dim originalWidth As New Decimal(Me.Width)
        Dim originalHeight As New Decimal(Me.Height)
        Dim originalDepth As New Decimal(Me.Depth)

        'distribute width and height
        Select Case FormWorkspace.MyRandom.Next(3)
            ' Off-centre apex. Random.Next excludes its upper bound, so for a Width of 100 the
            ' apex lands 20–29 or 70–79 units from the left corner.
            Case 0
                offCentreSide = FormWorkspace.MyRandom.Next(2)
                If offCentreSide = 0 Then
                    geometryBaseLeft = FormWorkspace.MyRandom.Next(originalWidth * 0.2, originalWidth * 0.3)
                Else
                    geometryBaseLeft = FormWorkspace.MyRandom.Next(originalWidth * 0.7, originalWidth * 0.8)
                End If
            Case 1
                ' Centred apex; Convert.ToInt32 rounds halves to even, so a Width of 101 gives 50.
                geometryBaseLeft = Convert.ToInt32(originalWidth / 2)
            ' Apex directly above one corner, so one segment is zero and that slant equals the
            ' height.
            Case 2
                'one base is surely zero, and the the remaing sides need to make a right triangle
                rightAngleSide = FormWorkspace.MyRandom.Next(2)
                If rightAngleSide = 0 Then
                    geometryBaseLeft = 0
                Else
                    geometryBaseLeft = Convert.ToInt32(originalWidth)
                End If
        End Select

        ' The right segment takes the remainder, so the two segments add back up to the width.
        geometryBaseRight = Convert.ToInt32(originalWidth - geometryBaseLeft)

        ' Stored before scaling because layout and Draw work in drawing units.
        m_baseRight = geometryBaseRight
        m_baseLeft = geometryBaseLeft

        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                ' Each segment is scaled and rounded separately, and the base is their sum.
                ' Example: Width 100, apex at 25 and adjustment 0.1 give segments 2 (2.5 rounds to
                ' even) and 8 (7.5 rounds to even), so the base is 10. With a height of 8, the
                ' slants are √68 ≈ 8.2 and √128 ≈ 11.3.
                geometryBaseRight = Convert.ToInt32(geometryBaseRight * valuesAdjustment)
                geometryBaseLeft = Convert.ToInt32(geometryBaseLeft * valuesAdjustment)
                geometryBase = geometryBaseRight + geometryBaseLeft
                geometryBaseHeight = Convert.ToInt32(originalHeight * valuesAdjustment)
                geometryDepth = Convert.ToInt32(originalDepth * valuesAdjustment)
                ' Height squared is shared by both Pythagoras steps; geometryValue1 holds the left
                ' segment squared first, then the right.
                geometryValue2 = geometryBaseHeight ^ 2
                geometryValue1 = geometryBaseLeft ^ 2
                geometryHypotenuse = Math.Sqrt(geometryValue1 + geometryValue2)
                geometryValue1 = geometryBaseRight ^ 2
                geometryHeightHypotenuse = Math.Sqrt(geometryValue1 + geometryValue2)
                ' Slots 1 to 5 map to the base, height, left slant, right slant and depth labels
                ' filled at the end.
                geometryValue1 = geometryBase
                geometryValue2 = geometryBaseHeight
                geometryValue3 = Math.Round(geometryHypotenuse, 1)
                geometryValue4 = Math.Round(geometryHeightHypotenuse, 1)
                geometryValue5 = geometryDepth
            ' Values stay unrounded after scaling, and the slants keep three decimal places.
            Case VolumeFractionalEnumeration.Decimals
                geometryBaseRight = geometryBaseRight * valuesAdjustment
                geometryBaseLeft = geometryBaseLeft * valuesAdjustment
                geometryBase = geometryBaseRight + geometryBaseLeft
                geometryBaseHeight = originalHeight * valuesAdjustment
                geometryDepth = originalDepth * valuesAdjustment
                geometryValue2 = geometryBaseHeight ^ 2
                geometryValue1 = geometryBaseLeft ^ 2
                geometryHypotenuse = Math.Sqrt(geometryValue1 + geometryValue2)
                geometryValue1 = geometryBaseRight ^ 2
                geometryHeightHypotenuse = Math.Sqrt(geometryValue1 + geometryValue2)
                geometryValue1 = geometryBase
                geometryValue2 = geometryBaseHeight
                geometryValue3 = Math.Round(geometryHypotenuse, 3)
                geometryValue4 = Math.Round(geometryHeightHypotenuse, 3)
                geometryValue5 = geometryDepth
            ' Each measurement becomes whole + numerator/denominator and is rounded to one
            ' decimal. The pairs are 1 for the right segment, 2 the left, 3 the base, 4 the height
            ' and 5 the depth. Example: 7 with 1/4 gives 29/4 = 7.25, which Math.Round on a
            ' Decimal rounds half to even, giving 7.2. A zero denominator throws
            ' DivideByZeroException.
            Case VolumeFractionalEnumeration.Common
                geometryBaseRight = geometryBaseRight * valuesAdjustment
                geometryBaseLeft = geometryBaseLeft * valuesAdjustment
                geometryBase = geometryBaseRight + geometryBaseLeft
                geometryBaseHeight = originalHeight * valuesAdjustment
                geometryDepth = originalDepth * valuesAdjustment
                mixedBaseRight = Math.Round((((geometryBaseRight * denominator1) + numerator1) / denominator1), 1)
                mixedBaseLeft = Math.Round((((geometryBaseLeft * denominator2) + numerator2) / denominator2), 1)
                mixedBase = Math.Round((((geometryBase * denominator3) + numerator3) / denominator3), 1)
                mixedBaseHeight = Math.Round((((geometryBaseHeight * denominator4) + numerator4) / denominator4), 1)
                mixedDepth = Math.Round((((geometryDepth * denominator5) + numerator5) / denominator5), 1)
                geometryValue2 = mixedBaseHeight ^ 2
                geometryValue1 = mixedBaseLeft ^ 2
                ' Slants come from the mixed segment and height values and are rounded to one
                ' decimal, like the other measurements.
                slantLeft = Math.Round(CDec(Math.Sqrt(geometryValue1 + geometryValue2)), 1)
                geometryValue1 = mixedBaseRight ^ 2
                geometryHeightHypotenuse = Math.Round(CDec(Math.Sqrt(geometryValue1 + geometryValue2)), 1)
                ' Each rounded value is made into a normalized Fraction, and its parts replace
                ' slots 1 to 5 in label order. From here the pairs follow base, height, left
                ' slant, right slant, depth rather than the input order.
                Dim fraction1 As New Fraction(mixedBase, False)
                fraction1.Normalize(True)
                Dim fraction2 As New Fraction(mixedBaseHeight, False)
                fraction2.Normalize(True)
                Dim fraction3 As New Fraction(slantLeft, False)
                fraction3.Normalize(True)
                Dim fraction4 As New Fraction(geometryHeightHypotenuse, False)
                fraction4.Normalize(True)
                Dim fraction5 As New Fraction(mixedDepth, False)
                fraction5.Normalize(True)
                geometryValue1 = fraction1.CardinalNumber
                numerator1 = fraction1.Numerator
                denominator1 = fraction1.Denominator
                geometryValue2 = fraction2.CardinalNumber
                numerator2 = fraction2.Numerator
                denominator2 = fraction2.Denominator
                geometryValue3 = fraction3.CardinalNumber
                numerator3 = fraction3.Numerator
                denominator3 = fraction3.Denominator
                geometryValue4 = fraction4.CardinalNumber
                numerator4 = fraction4.Numerator
                denominator4 = fraction4.Denominator
                geometryValue5 = fraction5.CardinalNumber
                numerator5 = fraction5.Numerator
                denominator5 = fraction5.Denominator
        End Select
        ' These label contents are exactly what AcquireVolume and AcquireSurfaceArea later parse.
        m_fractionBase.SetValuesForShapes(New Decimal(numerator1), New Decimal(denominator1), geometryValue1)
        m_fractionBaseHeight.SetValuesForShapes(New Decimal(numerator2), New Decimal(denominator2), geometryValue2)
        m_fractionHypotenuseLeft.SetValuesForShapes(New Decimal(numerator3), New Decimal(denominator3), geometryValue3)
        m_fractionHypotenuseRight.SetValuesForShapes(New Decimal(numerator4), New Decimal(denominator4), geometryValue4)
        m_fractionDepth.SetValuesForShapes(New Decimal(numerator5), New Decimal(denominator5), geometryValue5)
    End Sub
    ''' <summary>
    ''' One unit string is shared by all five labels.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        m_fractionBase.Unit.Text = measurementUnit
        m_fractionBaseHeight.Unit.Text = measurementUnit
        m_fractionHypotenuseLeft.Unit.Text = measurementUnit
        m_fractionHypotenuseRight.Unit.Text = measurementUnit
        m_fractionDepth.Unit.Text = measurementUnit
    End Sub
    ''' <summary>
    ''' Volume is half of base times height, times depth. Example: base 10, height 8 and depth 5
    ''' give 10 × 8 / 2 × 5 = 200.
    ''' </summary>
    Public Overrides Function AcquireVolume() As XFractionLabel
        ' These stay 0 except in Common mode.
        Dim numerator As Long
        Dim denominator As Long
        Dim answer As Decimal
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                ' CType parses the label text using the current culture; non-numeric text throws
                ' InvalidCastException.
                Dim geometryBase As Decimal = CType(m_fractionBase.CardinalNumber.Text, Decimal)
                Dim geometryBaseHeight As Decimal = CType(m_fractionBaseHeight.CardinalNumber.Text, Decimal)
                Dim geometryDepth As Decimal = CType(m_fractionDepth.CardinalNumber.Text, Decimal)

                answer = ((geometryBase * geometryBaseHeight) / 2) * geometryDepth
                ' Half of base times height can leave a .5, which Decimal.Round rounds half to
                ' even.
                answer = Decimal.Round(answer, 0)
            Case VolumeFractionalEnumeration.Decimals
                Dim geometryBase As Decimal = CType(m_fractionBase.CardinalNumber.Text, Decimal)
                Dim geometryBaseHeight As Decimal = CType(m_fractionBaseHeight.CardinalNumber.Text, Decimal)
                Dim geometryDepth As Decimal = CType(m_fractionDepth.CardinalNumber.Text, Decimal)

                answer = ((geometryBase * geometryBaseHeight) / 2) * geometryDepth
                answer = Decimal.Round(answer, 2)
            Case VolumeFractionalEnumeration.Common
                ' Built straight from the labels and multiplied as base × height, then × 1/2, then
                ' × depth, with a normalize after each product.
                Dim fractionBase As New Fraction(m_fractionBase)
                Dim fractionHeightHypotenuse As New Fraction(m_fractionHypotenuseLeft)
                Dim fractionBaseHypotenuse As New Fraction(m_fractionHypotenuseRight)
                Dim fractionHeight As New Fraction(m_fractionBaseHeight)
                Dim fractionDepth As New Fraction(m_fractionDepth)
                Dim fractionHalf As New Fraction(1, 2, 0)

                Dim fraction3 As Fraction = fractionBase * fractionHeight
                fraction3.Normalize(True)
                Dim fraction4 As Fraction = fraction3 * fractionHalf
                fraction4.Normalize(True)
                Dim fractionAnswer As Fraction = fraction4 * fractionDepth
                fractionAnswer.Normalize(True)

                numerator = fractionAnswer.Numerator
                denominator = fractionAnswer.Denominator
                answer = New Decimal(fractionAnswer.CardinalNumber)
        End Select
        Dim returnValue As New XFractionLabel
        returnValue.SetValuesForShapes(New Decimal(numerator), New Decimal(denominator), answer)
        Return returnValue
    End Function
    ''' <summary>
    ''' Surface area is the two triangular faces (together base × height) plus three rectangles,
    ''' each one triangle edge times the depth. Example: base 10, height 8, slants 8.2 and 11.3 and
    ''' depth 5 give 80 + 29.5 × 5 = 227.5.
    ''' </summary>
    Public Overrides Function AcquireSurfaceArea() As XFractionLabel
        Dim numerator As Long
        Dim denominator As Long
        Dim answer As Decimal
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                Dim geometryBase As Decimal = CType(m_fractionBase.CardinalNumber.Text, Decimal)
                Dim geometryBaseHeight As Decimal = CType(m_fractionBaseHeight.CardinalNumber.Text, Decimal)
                ' Reads the full base label, which is the bottom rectangle's edge length.
                Dim geometryBaseRight As Decimal = CType(m_fractionBase.CardinalNumber.Text, Decimal)
                Dim geometryHypotenuseLeft As Decimal = CType(m_fractionHypotenuseLeft.CardinalNumber.Text, Decimal)
                Dim geometryHypotenuseRight As Decimal = CType(m_fractionHypotenuseRight.CardinalNumber.Text, Decimal)
                Dim geometryDepth As Decimal = CType(m_fractionDepth.CardinalNumber.Text, Decimal)

                answer = (geometryBase * geometryBaseHeight) + ((geometryBaseRight + geometryHypotenuseLeft + geometryHypotenuseRight) * geometryDepth)
                ' One decimal place, the same precision the slants carry in this mode.
                answer = Decimal.Round(answer, 1)
            Case VolumeFractionalEnumeration.Decimals
                Dim geometryBase As Decimal = CType(m_fractionBase.CardinalNumber.Text, Decimal)
                Dim geometryBaseHeight As Decimal = CType(m_fractionBaseHeight.CardinalNumber.Text, Decimal)
                Dim geometryBaseRight As Decimal = CType(m_fractionBase.CardinalNumber.Text, Decimal)
                Dim geometryHypotenuseLeft As Decimal = CType(m_fractionHypotenuseLeft.CardinalNumber.Text, Decimal)
                Dim geometryHypotenuseRight As Decimal = CType(m_fractionHypotenuseRight.CardinalNumber.Text, Decimal)
                Dim geometryDepth As Decimal = CType(m_fractionDepth.CardinalNumber.Text, Decimal)

                answer = (geometryBase * geometryBaseHeight) + ((geometryBaseRight + geometryHypotenuseLeft + geometryHypotenuseRight) * geometryDepth)
                answer = Decimal.Round(answer, 4)
            Case VolumeFractionalEnumeration.Common
                Dim fractionBase As New Fraction(m_fractionBase)
                ' Each operand is normalized before use. step1 covers the two triangles, step2 is
                ' the perimeter, and step3 the three side faces.
                fractionBase.Normalize(True)
                Dim fractionHypotenuseLeft As New Fraction(m_fractionHypotenuseLeft)
                fractionHypotenuseLeft.Normalize(True)
                Dim fractionHypotenuseRight As New Fraction(m_fractionHypotenuseRight)
                fractionHypotenuseRight.Normalize(True)
                Dim fractionBaseHeight As New Fraction(m_fractionBaseHeight)
                fractionBaseHeight.Normalize(True)
                Dim fractionDepth As New Fraction(m_fractionDepth)
                fractionDepth.Normalize(True)
                Dim fractionHalf As New Fraction(1, 2, 0)

                Dim step1 As Fraction = fractionBase * fractionBaseHeight
                step1.Normalize(True)

                Dim step2 As Fraction = fractionBase + fractionHypotenuseLeft + fractionHypotenuseRight
                step2.Normalize(True)

                Dim step3 As Fraction = step2 * fractionDepth
                step3.Normalize(True)

                ' The triangles plus the sides, normalized again before its parts are copied out.
                Dim fractionAnswer As Fraction = step1 + step3
                fractionAnswer.Normalize(True)
                numerator = fractionAnswer.Numerator
                denominator = fractionAnswer.Denominator
                answer = New Decimal(fractionAnswer.CardinalNumber)
        End Select
        Dim returnValue As New XFractionLabel
        returnValue.SetValuesForShapes(New Decimal(numerator), New Decimal(denominator), answer)
        Return returnValue
    End Function
    ''' <summary>
    ''' LineColor drives the outline pens, while both fonts and both colours are passed to every
    ''' label.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
        Me.LineColor = lineColor
        Me.Color = color
        m_fractionBase.Update(font, reducedFont, color, keyColor)
        m_fractionBaseHeight.Update(font, reducedFont, color, keyColor)
        m_fractionHypotenuseLeft.Update(font, reducedFont, color, keyColor)
        m_fractionHypotenuseRight.Update(font, reducedFont, color, keyColor)
        m_fractionDepth.Update(font, reducedFont, color, keyColor)
    End Sub
    ''' <summary>
    ''' Labels are measured first because CalculateHeight reads m_fractionBase.Height, and
    ''' SetLocationLeft and SetLocationTop need the label sizes.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        m_fractionBase.CalculateDimensions()
        m_fractionBaseHeight.CalculateDimensions()
        m_fractionHypotenuseLeft.CalculateDimensions()
        m_fractionHypotenuseRight.CalculateDimensions()
        m_fractionDepth.CalculateDimensions()

        CalculateWidth()
        CalculateHeight()
    End Sub
    Private Sub CalculateWidth()
        ' The back face is shifted right by Depth, so the outline spans Width + Depth.
        Me.OuterWidth = Me.Width + Me.Depth
    End Sub
    Private Sub CalculateHeight()
        ' Height plus the front face's Depth / 4 drop, plus room for the base label underneath and
        ' a margin of 10.
        Me.OuterHeight = Me.Height + CInt(Me.Depth / 4) + m_fractionBase.Height + 10
    End Sub
    ''' <summary>
    ''' Positions are in drawing units measured from the shape's left edge.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer)
        Me.Left = left
        ' The height label is drawn rotated 270°, so its on-screen width is its Height. Moving it
        ' half that amount puts it beside the altitude on the longer segment's side, where Draw
        ' also puts the right-angle square.
        If m_baseLeft > m_baseRight Then
            m_fractionBaseHeight.SetHorizontalLeft(left + m_baseLeft - (m_fractionBaseHeight.Width / 2) - (m_fractionBaseHeight.Height / 2))
        Else
            m_fractionBaseHeight.SetHorizontalLeft(left + m_baseLeft - (m_fractionBaseHeight.Width / 2) + (m_fractionBaseHeight.Height / 2))
        End If
        ' Centred under the whole base.
        m_fractionBase.SetHorizontalLeft(left + (Me.Width / 2) - (m_fractionBase.Width / 2))
        ' Centred on the receding edge, which spans Width to Width + Depth.
        m_fractionDepth.SetHorizontalLeft(left + Me.Width + (Me.Depth / 2) - (m_fractionDepth.Width / 2))
        ' Each slant label sits over its segment's midpoint, pushed outward by half its height
        ' plus 2 so the rotated text stands off the sloping edge.
        m_fractionHypotenuseLeft.SetHorizontalLeft(left + (m_baseLeft / 2) - (m_fractionHypotenuseLeft.Width / 2) - (m_fractionHypotenuseLeft.Height / 2) - 2)
        m_fractionHypotenuseRight.SetHorizontalLeft(left + Me.Width - (m_baseRight / 2) - (m_fractionHypotenuseRight.Width / 2) + (m_fractionHypotenuseRight.Height / 2) + 2)

    End Sub
    ''' <summary>
    ''' The front triangle starts Depth / 4 below Top, so baseTop is the level of the front apex.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        Me.Top = top
        Dim baseTop As Integer = top + (Me.Depth / 4)
        ' Centred at 60% of the altitude; the slant labels are centred at 50%.
        m_fractionBaseHeight.SetLocationTop(baseTop + (Me.Height * 0.6) - m_fractionBaseHeight.Height \ 2)
        m_fractionBase.SetLocationTop(baseTop + Me.Height)
        m_fractionHypotenuseLeft.SetLocationTop(baseTop + (Me.Height * 0.5) - (m_fractionHypotenuseLeft.Height / 2))
        m_fractionHypotenuseRight.SetLocationTop(baseTop + (Me.Height * 0.5) - (m_fractionHypotenuseRight.Height / 2))
        ' The receding lower-left edge runs from Top + Height + Depth / 4 up to Top + Height, so
        ' Depth / 8 is its vertical midpoint.
        m_fractionDepth.SetLocationTop(Me.Top + Me.Height + (Me.Depth / 8))
    End Sub
    ''' <summary>
    ''' Shifts the shape and all five labels equally, so their layout holds without being
    ''' recomputed.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        Me.Left += leftAdjustment
        m_fractionBaseHeight.AdjustLocationLeft(leftAdjustment)
        m_fractionBase.AdjustLocationLeft(leftAdjustment)
        m_fractionHypotenuseLeft.AdjustLocationLeft(leftAdjustment)
        m_fractionHypotenuseRight.AdjustLocationLeft(leftAdjustment)
        m_fractionDepth.AdjustLocationLeft(leftAdjustment)
    End Sub
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top += topAdjustment
        m_fractionBaseHeight.AdjustLocationTop(topAdjustment)
        m_fractionBase.AdjustLocationTop(topAdjustment)
        m_fractionHypotenuseLeft.AdjustLocationTop(topAdjustment)
        m_fractionHypotenuseRight.AdjustLocationTop(topAdjustment)
        m_fractionDepth.AdjustLocationTop(topAdjustment)
    End Sub
    ''' <summary>
    ''' LineColor is left unchanged.
    ''' </summary>
    Public Overrides Sub SetColor(color As Color)
        Me.Color = color
        m_fractionBaseHeight.SetColor(color)
        m_fractionBase.SetColor(color)
        m_fractionHypotenuseLeft.SetColor(color)
        m_fractionHypotenuseRight.SetColor(color)
        m_fractionDepth.SetColor(color)
    End Sub
    ''' <summary>
    ''' Coordinates are zoomed and shifted by the scroll offsets. The front base lies at top + depth
    ''' / 4 + height, and the back triangle is moved depth right and depth / 4 up. Dotted lines mark
    ''' edges hidden behind the front face.
    ''' </summary>
    Public Overrides Sub Draw(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Pen widths scale with zoom; all three pens are disposed at the end.
        Dim myPen As New Pen(Me.LineColor, 1 * zoom)
        Dim myPenDashed As New Pen(Me.LineColor, 1 * zoom)
        Dim myPenDotted As New Pen(Me.LineColor, 1 * zoom)

        myPenDashed.DashPattern = New Single() {4, 3}
        myPenDotted.DashPattern = New Single() {1, 2}

        Dim left As Single = (Me.Left * zoom) - offsetLeft
        Dim top As Single = (Me.Top * zoom) - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom
        Dim depth As Single = Me.Depth * zoom
        ' m_baseLeft is in drawing units, so it is zoomed like Width to give the apex's x offset.
        Dim baseShift As Single = Convert.ToSingle(m_baseLeft) * zoom

        Dim XLn1 As Single
        Dim YLn1 As Single
        Dim XLn2 As Single
        Dim YLn2 As Single

        'outer triangle
        Dim Ln1 As New PointF(left, top + (depth / 4) + height)
        Dim Ln2 As New PointF(left + baseShift, top + (depth / 4))
        Dim Ln3 As New PointF(left + width, top + (depth / 4) + height)
        Dim pointArray() As PointF = {Ln1, Ln2, Ln3}
        myGraphics.DrawPolygon(myPen, pointArray)

        'hidden triangle
        XLn1 = left + depth
        ' Back-left slant, from the back base corner up to the back apex.
        XLn2 = left + depth + baseShift
        YLn1 = top + height
        YLn2 = top
        myGraphics.DrawLine(myPenDotted, XLn1, YLn1, XLn2, YLn2)

        'hidden rectangle
        XLn1 = left + depth + baseShift
        ' Back-right slant, from the back apex down to the back-right corner, drawn with the solid
        ' pen.
        XLn2 = left + depth + width
        YLn1 = top
        YLn2 = top + height
        myGraphics.DrawLine(myPen, XLn1, YLn1, XLn2, YLn2)

        'hidden base
        XLn1 = left + depth
        XLn2 = left + depth + width
        YLn1 = top + height
        YLn2 = top + height
        myGraphics.DrawLine(myPenDotted, XLn1, YLn1, XLn2, YLn2)

        'depth bar
        XLn1 = left + baseShift
        ' Ridge joining the front apex to the back apex.
        XLn2 = left + depth + baseShift
        YLn1 = top + (depth / 4)
        YLn2 = top
        myGraphics.DrawLine(myPen, XLn1, YLn1, XLn2, YLn2)

        'depth
        XLn1 = left
        ' The front-left corner joined to the back-left corner.
        YLn1 = top + (depth / 4) + height
        XLn2 = left + depth
        YLn2 = top + height
        myGraphics.DrawLine(myPenDotted, XLn1, YLn1, XLn2, YLn2)

        'hidden depth
        XLn1 = left + width
        YLn1 = top + (depth / 4) + height
        XLn2 = left + depth + width
        YLn2 = top + height
        myGraphics.DrawLine(myPen, XLn1, YLn1, XLn2, YLn2)

        'bar for Outer angle
        XLn1 = left + baseShift
        ' Altitude from the front base straight up to the apex at baseShift.
        YLn1 = top + (depth / 4) + height
        XLn2 = left + baseShift
        YLn2 = top + (depth / 4)
        myGraphics.DrawLine(myPenDashed, XLn1, YLn1, XLn2, YLn2)

        ' The right-angle marker is a fixed 12 × 12 that does not scale with zoom. It sits left of
        ' the altitude when the left segment is longer, and right of it otherwise.
        XLn1 = left + baseShift - 12.0F
        YLn1 = top + (depth / 4) + height - 12.0F
        If m_baseLeft > m_baseRight Then
            myGraphics.DrawRectangle(myPen, XLn1, YLn1, 12.0F, 12.0F)
        Else
            XLn1 = left + baseShift
            myGraphics.DrawRectangle(myPen, XLn1, YLn1, 12.0F, 12.0F)
        End If

        'all groups below
        Dim groupLeft As Single
        Dim groupTop As Single
        Dim groupRotationPointLeft As Single
        Dim groupRotationPointTop As Single
        Dim groupRotationAngle As Single

        ' Assigning Transform below replaces the whole matrix, so on the printer the current page
        ' offsets are captured here and re-applied by each label's Translate. On screen groupLeft
        ' and groupTop carry only the scroll offsets.
        If toPrinter Then
            Using currentTransform As Drawing2D.Matrix = myGraphics.Transform
                groupLeft = currentTransform.OffsetX - offsetLeft
                groupTop = currentTransform.OffsetY - offsetTop
            End Using
        Else
            groupLeft = -offsetLeft
            groupTop = -offsetTop
        End If

        'base height
        Dim savedGraphicsState As System.Drawing.Drawing2D.GraphicsState
        ' Each rotated label follows the same steps. Save the state, then build a matrix that
        ' rotates about the label's zoomed centre and then shifts by groupLeft and groupTop. Draw
        ' with zero offsets, since the matrix already holds them, and restore so the rotation
        ' cannot affect later drawing.
        Dim myMatrix As New Drawing2D.Matrix
        savedGraphicsState = myGraphics.Save()
        myMatrix.Translate(groupLeft, groupTop)
        groupRotationPointLeft = (m_fractionBaseHeight.Left + CSng(m_fractionBaseHeight.Width / 2)) * zoom
        groupRotationPointTop = (m_fractionBaseHeight.Top + CSng(m_fractionBaseHeight.Height / 2)) * zoom
        ' 270° turns the text to read bottom to top along the vertical altitude.
        myMatrix.RotateAt(270, New PointF(groupRotationPointLeft, groupRotationPointTop))
        myGraphics.Transform = myMatrix
        myMatrix.Dispose()
        m_fractionBaseHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
        myGraphics.Restore(savedGraphicsState)

        'base
        m_fractionBase.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'left outer angle
        If m_baseLeft <> 0 Then
            ' Skipped when the left segment is zero, since the left edge is then the altitude,
            ' whose length the height label already shows. The angle is measured from the
            ' bottom-left corner, apex and bottom-right corner, and 360 minus it is used.
            XLn1 = left
            YLn1 = top + (depth / 4) + height
            XLn2 = left + baseShift
            YLn2 = top + (depth / 4)
            Dim XLn3 = left + width
            Dim YLn3 = top + (depth / 4) + height
            groupRotationAngle = Utilities.GetAngleBetweenLinesVect(XLn1, YLn1, XLn2, YLn2, XLn3, YLn3)
            groupRotationAngle = 360 - groupRotationAngle
            savedGraphicsState = myGraphics.Save()
            myMatrix = New Drawing2D.Matrix
            myMatrix.Translate(groupLeft, groupTop)
            groupRotationPointLeft = (m_fractionHypotenuseLeft.Left + CSng(m_fractionHypotenuseLeft.Width / 2)) * zoom
            groupRotationPointTop = (m_fractionHypotenuseLeft.Top + CSng(m_fractionHypotenuseLeft.Height / 2)) * zoom
            myMatrix.RotateAt(groupRotationAngle, New PointF(groupRotationPointLeft, groupRotationPointTop))
            myGraphics.Transform = myMatrix
            myMatrix.Dispose()
            m_fractionHypotenuseLeft.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
            myGraphics.Restore(savedGraphicsState)
        End If

        ' right outer angle
        If m_baseRight <> 0 Then
            ' Mirrors the left case but uses the angle as returned.
            XLn1 = left + width
            YLn1 = top + (depth / 4) + height
            XLn2 = left + baseShift
            YLn2 = top + (depth / 4)
            Dim XLn3 = left
            Dim YLn3 = top + (depth / 4) + height
            groupRotationAngle = Utilities.GetAngleBetweenLinesVect(XLn1, YLn1, XLn2, YLn2, XLn3, YLn3)
            savedGraphicsState = myGraphics.Save()
            myMatrix = New Drawing2D.Matrix
            myMatrix.Translate(groupLeft, groupTop)
            groupRotationPointLeft = (m_fractionHypotenuseRight.Left + CSng(m_fractionHypotenuseRight.Width / 2)) * zoom
            groupRotationPointTop = (m_fractionHypotenuseRight.Top + CSng(m_fractionHypotenuseRight.Height / 2)) * zoom
            myMatrix.RotateAt(groupRotationAngle, New PointF(groupRotationPointLeft, groupRotationPointTop))
            myGraphics.Transform = myMatrix
            myMatrix.Dispose()
            m_fractionHypotenuseRight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
            myGraphics.Restore(savedGraphicsState)
        End If

        'depth angle
        savedGraphicsState = myGraphics.Save()
        myMatrix = New Drawing2D.Matrix
        myMatrix.Translate(groupLeft, groupTop)
        groupRotationPointLeft = (m_fractionDepth.Left + CSng(m_fractionDepth.Width / 2)) * zoom
        groupRotationPointTop = (m_fractionDepth.Top + CSng(m_fractionDepth.Height / 2)) * zoom
        ' 345° tilts the label about 15° up to the right, close to the receding edge's slope,
        ' which rises Depth / 4 over Depth (about 14°).
        myMatrix.RotateAt(345, New PointF(groupRotationPointLeft, groupRotationPointTop))
        myGraphics.Transform = myMatrix
        myMatrix.Dispose()
        m_fractionDepth.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
        myGraphics.Restore(savedGraphicsState)
        myPen.Dispose()
        myPenDashed.Dispose()
        myPenDotted.Dispose()
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies the fields, including the apex split. Each label is then cloned so
    ''' the copy can be moved or recoloured without affecting the original's labels.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedPrism As TriangularPrism = CType(Me.MemberwiseClone, TriangularPrism)
        clonedPrism.m_fractionBaseHeight = CType(m_fractionBaseHeight.Clone, XFractionLabel)
        clonedPrism.m_fractionBase = CType(m_fractionBase.Clone, XFractionLabel)
        clonedPrism.m_fractionHypotenuseLeft = CType(m_fractionHypotenuseLeft.Clone, XFractionLabel)
        clonedPrism.m_fractionHypotenuseRight = CType(m_fractionHypotenuseRight.Clone, XFractionLabel)
        clonedPrism.m_fractionDepth = CType(m_fractionDepth.Clone, XFractionLabel)
        Return clonedPrism
    End Function
End Class
End Namespace
