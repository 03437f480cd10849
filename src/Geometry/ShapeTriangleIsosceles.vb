' Draws an isosceles triangle whose base, altitude and two equal legs each carry a measurement
' label, and computes the triangle's perimeter and area from those labels. SetValues has to run
' first: it works out the triangle's pixel size and the label values, which every later method
' reads. The labels then need CalculateDimensions before SetLocationLeft and SetLocationTop,
' because the positioning code uses each label's measured Width and Height. AcquirePerimeter and
' AcquireArea read the values back out of the labels, so their results match what the drawing
' shows.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions
Namespace Geometry
    Public Class ShapeTriangleIsosceles
        Inherits Shape
        ''' <summary>
        ''' Four labels, one per dimension. Side2 always shows the same values as Side1, because
        ''' both legs of the triangle are equal.
        ''' </summary>
        Private _fractionBase As XFractionLabel = New XFractionLabel()
        Private _fractionHeight As XFractionLabel = New XFractionLabel()
        Private _fractionSide1 As XFractionLabel = New XFractionLabel()
        Private _fractionSide2 As XFractionLabel = New XFractionLabel()
        ''' <summary>
        ''' Four line segments: the base, the two legs meeting at the apex, and a vertical altitude
        ''' from apex to base that appears only on area tasks.
        ''' </summary>
        Private _lineBase As XLine = New XLine()
        Private _lineHeight As XLine = New XLine()
        Private _lineSide1 As XLine = New XLine()
        Private _lineSide2 As XLine = New XLine()
        ''' <summary>
        ''' Pixel altitude and pixel base width, worked out in SetValues and reused for every line
        ''' and label position.
        ''' </summary>
        Private m_triangleHeight As Integer
        Private m_triangleWidth As Integer
        Public Sub New()
            Name = "triangleIsosceles"
        End Sub
        ''' <summary>
        ''' Builds the triangle in pixels first, then builds the displayed values from the scaled,
        ''' rounded base and leg. When FractionalValues is None or Decimals, num1 to denom3 keep the
        ''' values from valueSet.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
            If valueSet Is Nothing Then Throw New ArgumentNullException(NameOf(valueSet))
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            FractionalValues = valueSet.FractionalValues
            Dim adjustment = valueSet.ValuesAdjustment
            Dim num1 = valueSet.Numerator1
            Dim num2 = valueSet.Numerator2
            Dim num3 = valueSet.Numerator3
            Dim denom1 = valueSet.Denominator1
            Dim denom2 = valueSet.Denominator2
            Dim denom3 = valueSet.Denominator3
            ' Each equal leg is as long as the shape's Height. The base starts out as Width.
            Dim adjSide = CDec(Height)
            Dim adjWidth = CDec(Width)
            ' A base wider than Height is cut to 80% of Height. That keeps half the base shorter
            ' than a leg, so the triangle has a real altitude. Example: Width 200 and Height 150
            ' give a base of 120.
            If adjWidth > Height Then adjWidth = CDec(Height * 0.8)
            Dim adjWidthDisplay As Decimal
            Dim adjSideDisplay As Decimal
            Dim adjAltitude As Decimal
            Dim cardinalWidth As Decimal
            Dim cardinalHeight As Decimal
            Dim cardinalSide1 As Decimal
            ' Pythagoras on half the base and one leg. With base 120 and leg 150: 150² − 60² =
            ' 22500 − 3600 = 18900, so the altitude is about 137.48 and m_triangleHeight becomes
            ' 137.
            Dim halfBaseSquared = CDec(Math.Pow((CDec(adjWidth / 2D)), 2.0))
            Dim sideSquared = CDec(Math.Pow(adjSide, 2.0))
            ' Abs stops Math.Sqrt from receiving a negative argument.
            Dim altitudeSquared = Math.Abs(sideSquared - halfBaseSquared)
            Dim altitude = CDec(Math.Sqrt(CDbl(altitudeSquared)))
            m_triangleHeight = Convert.ToInt32(altitude)
            m_triangleWidth = Convert.ToInt32(adjWidth)
            ' There is no Case Else. Any other FractionalValues value leaves the cardinal values
            ' at zero.
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' Whole-number display. The altitude is recomputed from the rounded base and
                    ' leg, not scaled from the pixel altitude, so the three labels stay consistent
                    ' with each other. Example with adjustment 0.1: base 12, leg 15, √(225 − 36) =
                    ' √189 ≈ 13.75.
                    adjWidthDisplay = adjWidth * adjustment
                    adjWidthDisplay = Math.Round(adjWidthDisplay, 0)
                    adjSideDisplay = adjSide * adjustment
                    adjSideDisplay = Math.Round(adjSideDisplay, 0)
                    adjAltitude = CDec(Math.Pow((CDec(adjWidthDisplay / 2D)), 2.0))
                    Dim interimValue = CDec(Math.Pow(adjSideDisplay, 2.0))
                    Dim interimDifference = Math.Abs(interimValue - adjAltitude)
                    Dim interimResult = CDec(Math.Sqrt(CDbl(interimDifference)))
                    adjAltitude = interimResult
                    adjAltitude = Math.Round(adjAltitude, 2)
                    cardinalWidth = adjWidthDisplay
                    cardinalHeight = adjAltitude
                    cardinalSide1 = adjSideDisplay
                Case PerimeterAreaFractionalEnumeration.Decimals
                    ' Same as None, except the base and leg are rounded to one decimal place and
                    ' the altitude to three.
                    adjWidthDisplay = adjWidth * adjustment
                    adjWidthDisplay = Math.Round(adjWidthDisplay, 1)
                    adjSideDisplay = adjSide * adjustment
                    adjSideDisplay = Math.Round(adjSideDisplay, 1)
                    adjAltitude = CDec(Math.Pow((CDec(adjWidthDisplay / 2D)), 2.0))
                    Dim interimValue = CDec(Math.Pow(adjSideDisplay, 2.0))
                    Dim interimDifference = Math.Abs(interimValue - adjAltitude)
                    Dim interimResult = CDec(Math.Sqrt(CDbl(interimDifference)))
                    adjAltitude = interimResult
                    adjAltitude = Math.Round(adjAltitude, 3)
                    cardinalWidth = adjWidthDisplay
                    cardinalHeight = adjAltitude
                    cardinalSide1 = adjSideDisplay
                Case PerimeterAreaFractionalEnumeration.Common
                    adjWidthDisplay = adjWidth * adjustment
                    adjWidthDisplay = Math.Round(adjWidthDisplay, 1)
                    adjSideDisplay = adjSide * adjustment
                    adjSideDisplay = Math.Round(adjSideDisplay, 1)
                    adjAltitude = CDec(Math.Pow((CDec(adjWidthDisplay / 2D)), 2.0))
                    Dim interimValue = CDec(Math.Pow(adjSideDisplay, 2.0))
                    Dim interimDifference = Math.Abs(interimValue - adjAltitude)
                    Dim interimResult = CDec(Math.Sqrt(CDbl(interimDifference)))
                    adjAltitude = interimResult
                    adjAltitude = Math.Round(adjAltitude, 3)
                    ' The base, leg and altitude decimals are each turned into a normalized
                    ' Fraction. The final assignments from 103 on keep only each fraction's whole
                    ' part as the cardinal number; numerator and denominator go into num1/denom1
                    ' (base), num2/denom2 (altitude) and num3/denom3 (legs).
                    Dim baseFraction As New Fraction(adjWidthDisplay, False)
                    baseFraction.Normalize(True)
                    If baseFraction.Denominator = 0 OrElse baseFraction.Numerator = 0 Then
                        cardinalWidth = baseFraction.CardinalNumber
                    Else
                        cardinalWidth = ((baseFraction.CardinalNumber * baseFraction.Denominator) + baseFraction.Numerator) / baseFraction.Denominator
                    End If
                    Dim sideFraction As New Fraction(adjSideDisplay, False)
                    sideFraction.Normalize(True)
                    If sideFraction.Denominator = 0 OrElse sideFraction.Numerator = 0 Then
                        cardinalSide1 = sideFraction.CardinalNumber
                    Else
                        cardinalSide1 = ((sideFraction.CardinalNumber * sideFraction.Denominator) + sideFraction.Numerator) / sideFraction.Denominator
                    End If
                    Dim altitudeFraction As New Fraction(adjAltitude, False)
                    altitudeFraction.Normalize(True)
                    cardinalWidth = baseFraction.CardinalNumber
                    num1 = baseFraction.Numerator
                    denom1 = baseFraction.Denominator
                    cardinalHeight = altitudeFraction.CardinalNumber
                    num2 = altitudeFraction.Numerator
                    denom2 = altitudeFraction.Denominator
                    cardinalSide1 = sideFraction.CardinalNumber
                    num3 = sideFraction.Numerator
                    denom3 = sideFraction.Denominator
            End Select
            ' Side2 gets the Side1 values because the legs are equal.
            _fractionBase.SetValuesForShapes(num1, denom1, cardinalWidth)
            _fractionHeight.SetValuesForShapes(num2, denom2, cardinalHeight)
            _fractionSide1.SetValuesForShapes(num3, denom3, cardinalSide1)
            _fractionSide2.SetValuesForShapes(num3, denom3, cardinalSide1)
        End Sub
        ''' <summary>
        ''' Every label shows the same unit text.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            _fractionBase.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
            _fractionSide1.Unit.Text = measurementUnit
            _fractionSide2.Unit.Text = measurementUnit
        End Sub
        ''' <summary>
        ''' The perimeter is the base plus twice the leg. It is taken from the labels, so the result
        ''' matches the displayed values.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            Dim num As Long
            Dim denom As Long
            Dim cardinal As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' The label text is parsed back with CDec. Example: 12 + 15 + 15 = 42. In this
                    ' case num and denom stay 0, so the returned label carries only the cardinal
                    ' value.
                    Dim widthNumber = CDec(_fractionBase.CardinalNumber.Text)
                    Dim heightNumber = CDec(_fractionSide1.CardinalNumber.Text)
                    cardinal = CDec(widthNumber + heightNumber + heightNumber)
                Case PerimeterAreaFractionalEnumeration.Common
                    ' Fractions are built from the base and Side1 labels and added with the leg
                    ' counted twice. The sum is normalized into whole part, numerator and
                    ' denominator.
                    Dim fraction1 As New Fraction(_fractionBase)
                    Dim fraction2 As New Fraction(_fractionSide1)
                    Dim fractionSum = fraction1 + fraction2 + fraction2
                    fractionSum.Normalize(True)
                    num = fractionSum.Numerator
                    denom = fractionSum.Denominator
                    cardinal = fractionSum.CardinalNumber
            End Select
            Dim getFraction = New XFractionLabel()
            getFraction.SetValuesForShapes(num, denom, cardinal)
            Return getFraction
        End Function
        ''' <summary>
        ''' The area is half of the displayed base times the displayed altitude. The altitude label
        ''' holds the value recomputed in SetValues.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel
            Dim num As Long
            Dim denom As Long
            Dim cardinal As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' The product passes through Double before the 0.5 multiply and is then
                    ' rounded to two places. Example: 12 × 13.75 × 0.5 = 82.5.
                    cardinal = CDec(CDbl(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)) * 0.5)
                    cardinal = Decimal.Round(cardinal, 2)
                Case PerimeterAreaFractionalEnumeration.Decimals
                    cardinal = CDec(CDbl(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)) * 0.5)
                    cardinal = Decimal.Round(cardinal, 2)
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim fraction1 As New Fraction(_fractionBase)
                    Dim fraction2 As New Fraction(_fractionHeight)
                    ' The base fraction and altitude fraction are multiplied by a third fraction
                    ' built from 1, 2 and 0. The product is then normalized.
                    Dim fraction3 As New Fraction(1, 2, 0)
                    Dim fraction4 = fraction1 * fraction2 * fraction3
                    fraction4.Normalize(True)
                    num = fraction4.Numerator
                    denom = fraction4.Denominator
                    cardinal = fraction4.CardinalNumber
            End Select
            Dim getFraction = New XFractionLabel()
            getFraction.SetValuesForShapes(num, denom, cardinal)
            Return getFraction
        End Function
        ''' <summary>
        ''' A missing font falls back to a 12-point regular font; reducedFont gets no fallback. The
        ''' lines take lineColor, and the altitude line is dotted so it stands apart from the sides.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            If font Is Nothing Then
                font = FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)
            End If
            Me.LineColor = lineColor
            Me.Color = color
            _lineBase.Color = lineColor
            _lineHeight.Color = lineColor
            _lineHeight.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            _lineSide1.Color = lineColor
            _lineSide2.Color = lineColor
            _fractionBase.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
            _fractionSide1.Update(font, reducedFont, color, keyColor)
            _fractionSide2.Update(font, reducedFont, color, keyColor)
        End Sub
        ''' <summary>
        ''' The labels are measured first, because SetLocationLeft and SetLocationTop read their
        ''' Width and Height. The outer size is the shape's Width and Height, not the clamped
        ''' triangle width, so a clamped base leaves spare width.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionBase.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            _fractionSide1.CalculateDimensions()
            _fractionSide2.CalculateDimensions()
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
        ''' The apex sits at left plus half the base, using integer division. Example: left 10 and
        ''' base 120 give a base line from 10 to 130 and an apex x of 70. The base label is centred
        ''' at 30% of the base, one leg label starts at 75%, and the other ends at 25%, so both leg
        ''' labels sit outside their legs.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            _lineBase.X1 = left
            _lineBase.X2 = left + m_triangleWidth
            ' The altitude is vertical, so both of its ends share the apex x.
            _lineHeight.X1 = left + (m_triangleWidth \ 2)
            _lineHeight.X2 = left + (m_triangleWidth \ 2)
            _lineSide1.X1 = left
            _lineSide1.X2 = left + (m_triangleWidth \ 2)
            _lineSide2.X1 = left + (m_triangleWidth \ 2)
            _lineSide2.X2 = left + m_triangleWidth
            ' The altitude label starts exactly at the altitude line, to its right.
            _fractionHeight.SetHorizontalLeft(left + (m_triangleWidth \ 2))
            _fractionBase.SetHorizontalLeft(CInt(left + (m_triangleWidth * 0.3) - (_fractionBase.Width \ 2)))
            _fractionSide1.SetHorizontalLeft(CInt(left + (m_triangleWidth * 0.75)))
            _fractionSide2.SetHorizontalLeft(CInt(left + (m_triangleWidth * 0.25) - _fractionSide2.Width))
        End Sub
        ''' <summary>
        ''' The apex is at top and the base at top + m_triangleHeight. Each leg's endpoints match
        ''' its x-coordinates from SetLocationLeft: lower end at the base, upper end at the apex.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            _lineBase.Y1 = top + m_triangleHeight
            _lineBase.Y2 = top + m_triangleHeight
            _lineHeight.Y1 = top
            _lineHeight.Y2 = top + m_triangleHeight
            _lineSide1.Y1 = top + m_triangleHeight
            _lineSide1.Y2 = top
            _lineSide2.Y1 = top
            _lineSide2.Y2 = top + m_triangleHeight
            ' The altitude label is centred vertically at 70% of the way down from the apex.
            _fractionHeight.SetLocationTop(CInt(top + (m_triangleHeight * 0.7) - (_fractionHeight.Height \ 2)))
            ' The base label's bottom edge sits 2 pixels below the base line.
            _fractionBase.SetLocationTop(CInt((top + m_triangleHeight) - _fractionBase.Height + 2))
            ' The bottom edges of both leg labels sit at half the triangle's height.
            _fractionSide1.SetLocationTop(CInt(top + (m_triangleHeight * 0.5) - _fractionSide1.Height))
            _fractionSide2.SetLocationTop(CInt(top + (m_triangleHeight * 0.5) - _fractionSide1.Height))
        End Sub
        ''' <summary>
        ''' Shifts every line and label by the same amount, so the layout stays intact without
        ''' recomputing positions.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            _lineBase.AdjustLocationLeft(leftAdjustment)
            _lineHeight.AdjustLocationLeft(leftAdjustment)
            _lineSide1.AdjustLocationLeft(leftAdjustment)
            _lineSide2.AdjustLocationLeft(leftAdjustment)
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionBase.AdjustLocationLeft(leftAdjustment)
            _fractionSide1.AdjustLocationLeft(leftAdjustment)
            _fractionSide2.AdjustLocationLeft(leftAdjustment)
        End Sub
        ''' <summary>
        ''' Moves every part up or down by the same amount, keeping their relative layout.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            _lineBase.AdjustLocationTop(topAdjustment)
            _lineHeight.AdjustLocationTop(topAdjustment)
            _lineSide1.AdjustLocationTop(topAdjustment)
            _lineSide2.AdjustLocationTop(topAdjustment)
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionBase.AdjustLocationTop(topAdjustment)
            _fractionSide1.AdjustLocationTop(topAdjustment)
            _fractionSide2.AdjustLocationTop(topAdjustment)
        End Sub
        ''' <summary>
        ''' Only the labels change colour; the lines keep the colour set in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            _fractionHeight.SetColor(color)
            _fractionBase.SetColor(color)
            _fractionSide1.SetColor(color)
            _fractionSide2.SetColor(color)
        End Sub
        ''' <summary>
        ''' The base, both legs and their labels are always drawn. The altitude line and its label
        ''' appear only when the task is about area and the height is meant to be shown. The
        ''' altitude label is positioned in both cases.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
            _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If IsAreaTask AndAlso ShowHeightForArea Then
                _lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
                _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies the integer pixel sizes. Each line and label is then cloned
        ''' separately, so moving or recolouring the copy leaves the original's parts untouched.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newShape As ShapeTriangleIsosceles = CType(MemberwiseClone(), ShapeTriangleIsosceles)
            newShape._lineBase = CType(_lineBase.Clone(), XLine)
            newShape._lineHeight = CType(_lineHeight.Clone(), XLine)
            newShape._lineSide1 = CType(_lineSide1.Clone(), XLine)
            newShape._lineSide2 = CType(_lineSide2.Clone(), XLine)
            newShape._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
            newShape._fractionBase = CType(_fractionBase.Clone(), XFractionLabel)
            newShape._fractionSide1 = CType(_fractionSide1.Clone(), XFractionLabel)
            newShape._fractionSide2 = CType(_fractionSide2.Clone(), XFractionLabel)
            Return newShape
        End Function
    End Class
End Namespace
