' Builds one trapezoid for a perimeter and area exercise. SetValues picks random insets for the
' two slanted sides, works out the pixel geometry, and stores scaled, rounded measurements in five
' fraction labels. AcquirePerimeter and AcquireArea then compute the answers from the values those
' labels hold. The layout methods place four outline lines, a dotted height line and the labels,
' in one of two mirror-image orientations. SetLocationLeft must run before SetLocationTop, because
' SetLocationTop reads the X coordinates that SetLocationLeft sets to choose where the labels go.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Components

Namespace Geometry
Public Class ShapeTrapezoid : Inherits Shape

    ''' <summary>
    ''' These five labels hold the measured values. Base1 is the full-width parallel side, base2 is
    ''' the shorter parallel side, and side1 and side2 are the slanted legs. They are both what gets
    ''' drawn and the source that the perimeter and area answers are read back from.
    ''' </summary>
    Private m_fractionBase1 As New XFractionLabel
    Private m_fractionBase2 As New XFractionLabel
    Private m_fractionHeight As New XFractionLabel
    Private m_fractionSide1 As New XFractionLabel
    Private m_fractionSide2 As New XFractionLabel

    ''' <summary>
    ''' The lines are named by screen position, not by length. Depending on the orientation, either
    ''' m_lineBase (bottom) or m_lineTop (top) carries the full Width, and the other carries the
    ''' shorter side.
    ''' </summary>
    Private m_lineBase As New XLine
    Private m_lineTop As New XLine
    Private m_lineHeight As New XLine
    Private m_lineSide1 As New XLine
    Private m_lineSide2 As New XLine

    ''' <summary>
    ''' These are the horizontal runs, in pixels, of the left and right slanted sides. Each is drawn
    ''' from [10%, 45%) of Width, so together they stay below 90% of Width and the shorter parallel
    ''' side stays at least about 10% of Width. Example: Width 400 gives each run in 40..179.
    ''' </summary>
    Private m_hypotenuseBase1 As Integer
    Private m_hypotenuseBase2 As Integer
    ''' <summary>
    ''' A value of 0 puts the full-width side at the bottom, and 1 puts it at the top (an inverted
    ''' trapezoid). It is chosen at random at the end of SetValues.
    ''' </summary>
    Private m_flipPosition As Integer

    ''' <summary>
    ''' Shared, so every trapezoid instance draws from one generator. Instances created in quick
    ''' succession therefore don't repeat the same sequence.
    ''' </summary>
    Private Shared m_random As New Random

    Sub New()
        MyBase.New()
        Name = "trapezoid"
    End Sub

    ''' <summary>
    ''' Turns pixel geometry into the displayed measurements. Each pixel length is multiplied by
    ''' ValuesAdjustment and then rounded according to FractionalValues. Worked example: Width 400,
    ''' Height 250, runs 60 and 100, adjustment 0.1. Base2 is 240 px and the height is 200 px. Side1
    ''' is √(60²+200²) ≈ 208.81 px, giving 20.881, and side2 is √(100²+200²) ≈ 223.61 px, giving
    ''' 22.361. With None these become 40, 24, 20, 21 and 22.
    ''' </summary>
    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight

        ' A 25-pixel margin is kept above and below the outline for the base labels, matching the
        ' 25 added in SetLocationTop.
        ShapeHeight = Height - 50
        FractionalValues = valueSet.FractionalValues
        Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment

        Dim numerator1 As Int64 = valueSet.Numerator1
        Dim numerator2 As Int64 = valueSet.Numerator2
        Dim numerator3 As Int64 = valueSet.Numerator3
        Dim numerator4 As Int32 = valueSet.Numerator4
        ' The leg values have no counterparts in the value set. They, and their denominators, are
        ' only filled in the Common branch, so otherwise they go to the labels as zero.
        Dim numerator5, numerator6 As Int64

        Dim denominator1 As Int64 = valueSet.Denominator1
        Dim denominator2 As Int64 = valueSet.Denominator2
        Dim denominator3 As Int64 = valueSet.Denominator3
        Dim denominator4 As Int32 = valueSet.Denominator4

        '---

        m_hypotenuseBase1 = m_random.Next(CInt(Width * 0.1), CInt(Width * 0.45))
        m_hypotenuseBase2 = m_random.Next(CInt(Width * 0.1), CInt(Width * 0.45))

        Dim denominator5 As Int64
        Dim denominator6 As Int64

        Dim pow1 As Double
        Dim pow2 As Double
        Dim innerMath As Double

        Dim base1 As Double = Width
        ' The shorter parallel side is what remains of Width after both slanted insets are
        ' removed.
        Dim base2 As Double = Width - m_hypotenuseBase1 - m_hypotenuseBase2
        Dim heightValue As Double = ShapeHeight

        ' The length of each slanted side follows from Pythagoras, with its horizontal run and the
        ' vertical height as the two legs.
        pow1 = Math.Pow(m_hypotenuseBase1, 2)
        pow2 = Math.Pow(heightValue, 2)
        innerMath = Math.Sqrt(pow1 + pow2)
        ' The Double result is converted implicitly to Decimal here, so all later rounding is done
        ' on Decimal values.
        Dim side1F As Decimal = innerMath * Convert.ToDouble(valuesAdjustment)

        pow1 = Math.Pow(m_hypotenuseBase2, 2)
        pow2 = Math.Pow(heightValue, 2)
        innerMath = Math.Sqrt(pow1 + pow2)
        Dim side2F As Decimal = innerMath * Convert.ToDouble(valuesAdjustment)

        Dim widthF As Decimal = base1 * Convert.ToDouble(valuesAdjustment)
        Dim base2F As Decimal = base2 * Convert.ToDouble(valuesAdjustment)
        Dim heightF As Decimal = heightValue * Convert.ToDouble(valuesAdjustment)

        Dim firstBase As Decimal
        Dim secondBase As Decimal
        Dim heightRounded As Decimal

        Dim hypotenuseBase1 As Decimal
        Dim hypotenuseBase2 As Decimal

        ' Rounding sets how precise the answers can be. None gives whole numbers. Decimals gives
        ' one place on the bases and height but two on the legs. Common starts from the same
        ' rounding as Decimals and then turns each value into a fraction.
        Select Case FractionalValues

            Case PerimeterAreaFractionalEnumeration.None
                hypotenuseBase1 = Math.Round(side1F, 0)
                hypotenuseBase2 = Math.Round(side2F, 0)
                firstBase = Math.Round(widthF, 0)
                secondBase = Math.Round(base2F, 0)
                heightRounded = Math.Round(heightF, 0)

            Case PerimeterAreaFractionalEnumeration.Decimals
                hypotenuseBase1 = Math.Round(side1F, 2)
                hypotenuseBase2 = Math.Round(side2F, 2)
                firstBase = Math.Round(widthF, 1)
                secondBase = Math.Round(base2F, 1)
                heightRounded = Math.Round(heightF, 1)

            ' Each rounded decimal is converted to a Fraction and normalized. Its CardinalNumber,
            ' Numerator and Denominator then replace the decimal value and the value-set numerator
            ' and denominator that the label receives.
            Case PerimeterAreaFractionalEnumeration.Common

                hypotenuseBase1 = Math.Round(side1F, 2)
                hypotenuseBase2 = Math.Round(side2F, 2)
                firstBase = Math.Round(widthF, 1)
                secondBase = Math.Round(base2F, 1)
                heightRounded = Math.Round(heightF, 1)

                Dim fraction As New Fractions.Fraction(firstBase, False)
                fraction.Normalize(True)
                firstBase = CDec(fraction.CardinalNumber)
                numerator1 = fraction.Numerator ' Set numerator
                denominator1 = fraction.Denominator ' Set denominator

                fraction = New Fractions.Fraction(secondBase, False)
                fraction.Normalize(True)
                secondBase = CDec(fraction.CardinalNumber)
                numerator2 = fraction.Numerator
                denominator2 = fraction.Denominator

                fraction = New Fractions.Fraction(heightRounded, False)
                fraction.Normalize(True)
                heightRounded = CDec(fraction.CardinalNumber)
                numerator3 = fraction.Numerator
                denominator3 = fraction.Denominator

                fraction = New Fractions.Fraction(hypotenuseBase1, False)
                fraction.Normalize(True)
                hypotenuseBase1 = CDec(fraction.CardinalNumber)
                numerator5 = fraction.Numerator
                denominator5 = fraction.Denominator

                fraction = New Fractions.Fraction(hypotenuseBase2, False)
                fraction.Normalize(True)
                hypotenuseBase2 = CDec(fraction.CardinalNumber)
                numerator6 = fraction.Numerator
                denominator6 = fraction.Denominator

        End Select

        ' Whatever the branch, all five labels are written here. Later calls to AcquirePerimeter
        ' and AcquireArea depend only on these stored values, not on the pixel sizes.
        m_fractionBase1.SetValuesForShapes(numerator1, denominator1, firstBase)
        m_fractionBase2.SetValuesForShapes(numerator2, denominator2, secondBase)
        m_fractionHeight.SetValuesForShapes(numerator3, denominator3, heightRounded)
        m_fractionSide1.SetValuesForShapes(numerator5, denominator5, hypotenuseBase1)
        m_fractionSide2.SetValuesForShapes(numerator6, denominator6, hypotenuseBase2)

        Select Case m_random.Next(2)
            Case 0
                m_flipPosition = 0
            Case 1
                m_flipPosition = 1
        End Select

    End Sub

    ''' <summary>
    ''' Only the five measurement labels receive the unit. The labels returned by AcquirePerimeter
    ''' and AcquireArea are created new and are not touched here.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)

        m_fractionBase1.Unit.Text = measurementUnit
        m_fractionBase2.Unit.Text = measurementUnit
        m_fractionHeight.Unit.Text = measurementUnit
        m_fractionSide1.Unit.Text = measurementUnit
        m_fractionSide2.Unit.Text = measurementUnit

    End Sub

    ''' <summary>
    ''' The perimeter is the sum of both bases and both legs; the height label is left out. The
    ''' answer is built from what the labels hold, so it matches the displayed numbers rather than
    ''' the unrounded geometry.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As XFractionLabel

        Dim numerator As Int64
        Dim denominator As Int64
        Dim cardinalNumber As Decimal

        Select Case FractionalValues

            ' The displayed text is parsed back with CDec, which is culture-sensitive, so the text
            ' must parse in the current culture. With the SetValues example this gives 40 + 24 +
            ' 21 + 22 = 107. Numerator and denominator stay 0 in this branch.
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim base1 As Decimal = CDec(m_fractionBase1.CardinalNumber.Text)
                Dim base2 As Decimal = CDec(m_fractionBase2.CardinalNumber.Text)
                Dim side1 As Decimal = CDec(m_fractionSide1.CardinalNumber.Text)
                Dim side2 As Decimal = CDec(m_fractionSide2.CardinalNumber.Text)
                cardinalNumber = base1 + base2 + side1 + side2

            ' Exact fraction addition is used here, so no decimal rounding error builds up across
            ' the four terms.
            Case PerimeterAreaFractionalEnumeration.Common
                Dim base1, base2, side1, side2 As Fractions.Fraction
                base1 = New Fractions.Fraction(m_fractionBase1)
                base2 = New Fractions.Fraction(m_fractionBase2)
                side1 = New Fractions.Fraction(m_fractionSide1)
                side2 = New Fractions.Fraction(m_fractionSide2)

                Dim result As Fractions.Fraction = base1 + base2 + side1 + side2
                result.Normalize(True)
                numerator = result.Numerator
                denominator = result.Denominator
                cardinalNumber = CDec(result.CardinalNumber)

        End Select

        Dim fractionLabel As New XFractionLabel
        fractionLabel.SetValuesForShapes(numerator, denominator, cardinalNumber)

        Return fractionLabel

    End Function

    ''' <summary>
    ''' The area is the height times the average of the two parallel sides. It is computed from the
    ''' label values, as the perimeter is.
    ''' </summary>
    Public Overrides Function AcquireArea() As XFractionLabel

        Dim numerator As Int64
        Dim denominator As Int64
        Dim cardinalNumber As Decimal

        Select Case FractionalValues

            ' Convert.ToInt32 rounds a Decimal to the nearest whole number and sends ties to the
            ' even number. For example, bases 40 and 25 with height 21 give 21 × 32.5 = 682.5,
            ' which becomes 682. With the SetValues example, 20 × 32 gives 640.
            Case PerimeterAreaFractionalEnumeration.None
                Dim sum1 As Decimal = CDec(m_fractionBase1.CardinalNumber.Text) + CDec(m_fractionBase2.CardinalNumber.Text)
                Dim average As Decimal = sum1 / CDec(2)
                Dim a As Integer
                a = Convert.ToInt32(CDec(m_fractionHeight.CardinalNumber.Text) * average)
                cardinalNumber = CDec(a)

            ' The product of two one-place values can have two places, so rounding to 2 normally
            ' keeps the product exact.
            Case PerimeterAreaFractionalEnumeration.Decimals
                Dim sum1 As Decimal = CDec(m_fractionBase1.CardinalNumber.Text) + CDec(m_fractionBase2.CardinalNumber.Text)
                Dim average As Decimal = sum1 / CDec(2)
                Dim areaWithDecimal As Decimal = CDec(m_fractionHeight.CardinalNumber.Text) * average
                cardinalNumber = Math.Round(areaWithDecimal, 2)

            Case PerimeterAreaFractionalEnumeration.Common
                Dim base1, base2, heightFraction, half As Fractions.Fraction
                base1 = New Fractions.Fraction(m_fractionBase1)
                base2 = New Fractions.Fraction(m_fractionBase2)
                heightFraction = New Fractions.Fraction(m_fractionHeight)
                half = New Fractions.Fraction(1, 2, 0)
                ' The area is kept in exact fractions: height times the sum of the bases times one
                ' half. No decimal rounding enters the answer.
                Dim result As Fractions.Fraction = heightFraction * ((base1 + base2) * half)
                result.Normalize(True)
                numerator = result.Numerator
                denominator = result.Denominator
                cardinalNumber = CDec(result.CardinalNumber)

        End Select

        Dim fractionLabel As New XFractionLabel
        fractionLabel.SetValuesForShapes(numerator, denominator, cardinalNumber)
        Return fractionLabel

    End Function

    ''' <summary>
    ''' Only the height line is dotted, which tells it apart from the outline sides. The labels get
    ''' both fonts and the key colour for their own drawing.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        Me.LineColor = lineColor
        Me.Color = color

        m_lineTop.Color = lineColor
        m_lineBase.Color = lineColor
        m_lineHeight.Color = lineColor
        m_lineHeight.DashStyle = DashStyle.Dot
        m_lineSide1.Color = lineColor
        m_lineSide2.Color = lineColor

        m_fractionBase1.Update(font, reducedFont, color, keyColor)
        m_fractionBase2.Update(font, reducedFont, color, keyColor)
        m_fractionHeight.Update(font, reducedFont, color, keyColor)
        m_fractionSide1.Update(font, reducedFont, color, keyColor)
        m_fractionSide2.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' The labels are sized first. The shape's outer box is simply the Width and Height fixed in
    ''' SetValues, whatever the label sizes are.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        m_fractionBase1.CalculateDimensions()
        m_fractionBase2.CalculateDimensions()
        m_fractionHeight.CalculateDimensions()
        m_fractionSide1.CalculateDimensions()
        m_fractionSide2.CalculateDimensions()
        CalculateWidth()
        CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
        OuterWidth = Width
    End Sub


    Private Sub CalculateHeight()
        OuterHeight = Height
    End Sub

    ''' <summary>
    ''' This sets every X coordinate. SetLocationTop later compares m_lineBase.X2 with m_lineTop.X2,
    ''' so it relies on this having run first.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        Select Case m_flipPosition
            Case 0
                SetLocationLeftFlip1(left)
            Case 1
                SetLocationLeftFlip2(left)
        End Select
    End Sub

    ''' <summary>
    ''' Upright layout: the full-width base is at the bottom and the short top is inset by the two
    ''' runs. The height line drops from the top-left corner of the short side. Label placement
    ''' reads each label's current Width, so labels resized afterwards are not re-centred.
    ''' </summary>
    Private Sub SetLocationLeftFlip1(ByVal left As Integer)

        m_lineTop.X1 = left + m_hypotenuseBase1
        m_lineTop.X2 = left + Width - m_hypotenuseBase2

        m_lineBase.X1 = left
        m_lineBase.X2 = left + Width

        m_lineHeight.X1 = left + m_hypotenuseBase1
        m_lineHeight.X2 = left + m_hypotenuseBase1

        m_lineSide1.X1 = left
        m_lineSide1.X2 = left + m_hypotenuseBase1

        m_lineSide2.X1 = left + Width - m_hypotenuseBase2
        m_lineSide2.X2 = left + Width

        m_fractionHeight.SetHorizontalLeft((left + m_hypotenuseBase1))
        m_fractionBase1.SetHorizontalLeft(left + Width \ 2 - m_fractionBase1.Width \ 2)
        m_fractionBase2.SetHorizontalLeft(left + m_hypotenuseBase1 + (Width - m_hypotenuseBase1 - m_hypotenuseBase2) \ 2 - m_fractionBase2.Width \ 2)
        ' The side1 label is right-aligned to the midpoint of the left run, and the side2 label is
        ' left-aligned to the midpoint of the right run. This keeps both labels outside the
        ' slanted lines.
        m_fractionSide1.SetHorizontalLeft(left + m_hypotenuseBase1 \ 2 - m_fractionSide1.Width)
        m_fractionSide2.SetHorizontalLeft(left + Width - m_hypotenuseBase2 \ 2)

    End Sub

    ''' <summary>
    ''' Inverted layout: the full-width side is the top line and the short side is at the bottom.
    ''' The height line drops from the bottom-right corner of the short side, and its label is
    ''' placed to the left of that line.
    ''' </summary>
    Private Sub SetLocationLeftFlip2(ByVal left As Integer)

        m_lineTop.X1 = left
        m_lineTop.X2 = left + Width

        m_lineBase.X1 = left + m_hypotenuseBase1
        m_lineBase.X2 = left + Width - m_hypotenuseBase2

        m_lineHeight.X1 = left + Width - m_hypotenuseBase2
        m_lineHeight.X2 = left + Width - m_hypotenuseBase2

        m_lineSide1.X1 = left + m_hypotenuseBase1
        m_lineSide1.X2 = left

        m_lineSide2.X1 = left + Width
        m_lineSide2.X2 = left + Width - m_hypotenuseBase2

        m_fractionHeight.SetHorizontalLeft((left + Width - m_hypotenuseBase2) - m_fractionHeight.Width)
        m_fractionBase1.SetHorizontalLeft(left + Width \ 2 - m_fractionBase1.Width \ 2)
        m_fractionBase2.SetHorizontalLeft(left + m_hypotenuseBase1 + (Width - m_hypotenuseBase1 - m_hypotenuseBase2) \ 2 - m_fractionBase2.Width \ 2)
        m_fractionSide1.SetHorizontalLeft(left + m_hypotenuseBase1 \ 2 - m_fractionSide1.Width)
        m_fractionSide2.SetHorizontalLeft(left + Width - m_hypotenuseBase2 \ 2)
    End Sub


    ''' <summary>
    ''' This sets every Y coordinate and the vertical placement of the labels. Each line's Y1 and Y2
    ''' match the X1 and X2 ends that SetLocationLeft gave it.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        Me.Top = top
        ' The outline begins 25 pixels below the shape's top, which leaves room for a label above
        ' it within Height.
        top += 25
        m_lineTop.Y1 = top
        m_lineTop.Y2 = top

        m_lineBase.Y1 = top + ShapeHeight
        m_lineBase.Y2 = top + ShapeHeight

        m_lineHeight.Y1 = top
        m_lineHeight.Y2 = top + ShapeHeight

        m_lineSide1.Y1 = top + ShapeHeight
        m_lineSide1.Y2 = top

        m_lineSide2.Y1 = top
        m_lineSide2.Y2 = top + ShapeHeight
        m_fractionHeight.SetLocationTop(top + (ShapeHeight \ 2) - (m_fractionHeight.Height \ 2))

        ' This test recovers the orientation from the X coordinates. In the upright layout the
        ' bottom line ends at left+Width, beyond the short top's end. The full-width label then
        ' goes below the bottom, the short-side label above the top, and the leg labels end at
        ' mid-height. Otherwise those positions are reversed and the leg labels start at
        ' mid-height.
        If m_lineBase.X2 > m_lineTop.X2 Then

            m_fractionBase1.SetLocationTop(top + ShapeHeight)

            m_fractionBase2.SetLocationTop(top - m_fractionBase2.Height)

            m_fractionSide1.SetLocationTop(top + ShapeHeight \ 2 - m_fractionSide1.Height)

            m_fractionSide2.SetLocationTop(top + ShapeHeight \ 2 - m_fractionSide2.Height)

        Else

            m_fractionBase1.SetLocationTop(top - m_fractionBase1.Height)
            m_fractionBase2.SetLocationTop(top + ShapeHeight)
            m_fractionSide1.SetLocationTop(top + ShapeHeight \ 2)
            m_fractionSide2.SetLocationTop(top + ShapeHeight \ 2)

        End If
    End Sub

    ''' <summary>
    ''' Every line and label is moved by the same offset, so the shape keeps its inner layout when
    ''' it is shifted as a whole.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment

        m_lineTop.AdjustLocationLeft(leftAdjustment)
        m_lineBase.AdjustLocationLeft(leftAdjustment)
        m_lineHeight.AdjustLocationLeft(leftAdjustment)
        m_lineSide1.AdjustLocationLeft(leftAdjustment)
        m_lineSide2.AdjustLocationLeft(leftAdjustment)

        m_fractionHeight.AdjustLocationLeft(leftAdjustment)

        m_fractionBase1.AdjustLocationLeft(leftAdjustment)
        m_fractionBase2.AdjustLocationLeft(leftAdjustment)
        m_fractionSide1.AdjustLocationLeft(leftAdjustment)
        m_fractionSide2.AdjustLocationLeft(leftAdjustment)

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Me.Top += topAdjustment

        m_lineTop.AdjustLocationTop(topAdjustment)
        m_lineBase.AdjustLocationTop(topAdjustment)
        m_lineHeight.AdjustLocationTop(topAdjustment)
        m_lineSide1.AdjustLocationTop(topAdjustment)
        m_lineSide2.AdjustLocationTop(topAdjustment)

        m_fractionHeight.AdjustLocationTop(topAdjustment)

        m_fractionBase1.AdjustLocationTop(topAdjustment)
        m_fractionBase2.AdjustLocationTop(topAdjustment)
        m_fractionSide1.AdjustLocationTop(topAdjustment)
        m_fractionSide2.AdjustLocationTop(topAdjustment)

    End Sub

    ''' <summary>
    ''' Only the label colour changes here. The lines keep the colour given in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As System.Drawing.Color)

        Me.Color = color
        m_fractionHeight.SetColor(color)
        m_fractionBase1.SetColor(color)
        m_fractionBase2.SetColor(color)
        m_fractionSide1.SetColor(color)
        m_fractionSide2.SetColor(color)

    End Sub

    ''' <summary>
    ''' The outline and the four side labels are always drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
                              ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        m_lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
        m_lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        m_lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
        m_lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)

        m_fractionBase1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_fractionBase2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The height line and its label appear only when the shape is used for an area task and
        ' the inherited setting asks for the height to be shown.
        If IsAreaTask AndAlso ShowHeightForArea Then
            m_lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies the insets and the orientation by value but shares the line and
        ' label objects. Those objects are replaced below with their own clones, so moving or
        ' recolouring the copy leaves the original untouched.
        Dim clonedShape As ShapeTrapezoid = CType(MemberwiseClone(), ShapeTrapezoid)

        clonedShape.m_lineTop = CType(m_lineTop.Clone(), XLine)
        clonedShape.m_lineBase = CType(m_lineBase.Clone(), XLine)
        clonedShape.m_lineHeight = CType(m_lineHeight.Clone(), XLine)
        clonedShape.m_lineSide1 = CType(m_lineSide1.Clone(), XLine)
        clonedShape.m_lineSide2 = CType(m_lineSide2.Clone(), XLine)

        clonedShape.m_fractionHeight = CType(m_fractionHeight.Clone(), XFractionLabel)
        clonedShape.m_fractionBase1 = CType(m_fractionBase1.Clone(), XFractionLabel)
        clonedShape.m_fractionBase2 = CType(m_fractionBase2.Clone(), XFractionLabel)
        clonedShape.m_fractionSide1 = CType(m_fractionSide1.Clone(), XFractionLabel)
        clonedShape.m_fractionSide2 = CType(m_fractionSide2.Clone(), XFractionLabel)

        Return clonedShape

    End Function

End Class
End Namespace
