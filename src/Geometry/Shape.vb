' Models perimeter and area exercises for a rectangle and a right triangle, along with polygon
' settings and drawable polygon pictures. Each shape gets a PerimeterAreaValueSet in SetValues.
' That call scales the pixel Width and Height by ValuesAdjustment and stores the side lengths in
' XFractionLabel children, in the form chosen by the FractionalValues mode. AcquirePerimeter and
' AcquireArea later read those labels' text back, so SetValues must run before them. Layout runs
' CalculateDimensions, then SetLocationLeft and SetLocationTop, which place lines and labels
' relative to the shape's box; Draw then renders with zoom and scroll offsets.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Geometry

#Region "two dimensional"

    ''' <summary>
    ''' Rectangle with two labels: one shows the width and sits along the bottom edge, the other
    ''' shows the height and sits along the right edge. The same pixel Width and Height set both the
    ''' drawn box and, once scaled, the stated lengths.
    ''' </summary>
    Public Class ShapeRectangle

        Inherits Shape

        ' fields
        Private _fractionWidth As New XFractionLabel()
        ''' <summary>
        ''' Child labels owned by this shape; Clone gives each copy its own pair, so moving or
        ''' recoloring one copy leaves the other alone.
        ''' </summary>
        Private _fractionHeight As New XFractionLabel()

        ' constructor
        Public Sub New()
            Name = "rectangle"
        End Sub

        ' methods
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

            ' A missing value set is rejected before Width, Height or FractionalValues change, so
            ' the shape stays as it was.
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If

            ' Width and Height are pixel sizes used for drawing and, multiplied by the adjustment,
            ' as stated side lengths; e.g. Width 120 with ValuesAdjustment 0.05 gives a stated
            ' width of 6.
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            FractionalValues = valueSet.FractionalValues
            Dim unadjustedX As Integer
            Dim unadjustedY As Integer
            Dim adjustment As Decimal = valueSet.ValuesAdjustment

            ' Numerators and denominators pass straight from the value set to the labels; no mode
            ' in this class rewrites them, so a Common rectangle shows whatever fractional parts
            ' the value set supplied.
            Dim numerator1 As Integer = valueSet.Numerator1
            Dim numerator2 As Integer = valueSet.Numerator2
            Dim denominator1 As Integer = valueSet.Denominator1
            Dim denominator2 As Integer = valueSet.Denominator2

            Dim divisorX As Decimal = Width * adjustment
            Dim divisorY As Decimal = Height * adjustment

            Dim dimensionX As Decimal
            Dim dimensionY As Decimal

            ' based on "Shape fractions rule" and what is available
            ' and has been selected
            Select Case FractionalValues

                Case Geometry.PerimeterAreaFractionalEnumeration.None

                    ' Convert.ToInt32 on a Decimal rounds half to even, so a scaled side of 6.5
                    ' becomes 6 and 7.5 becomes 8.
                    unadjustedX = Convert.ToInt32(divisorX)
                    unadjustedY = Convert.ToInt32(divisorY)

                    dimensionX = unadjustedX
                    dimensionY = unadjustedY

                Case Geometry.PerimeterAreaFractionalEnumeration.Decimals

                    ' Decimals mode keeps the full scaled product without rounding, e.g. 125 ×
                    ' 0.05 = 6.25.
                    dimensionX = divisorX
                    dimensionY = divisorY

                Case Geometry.PerimeterAreaFractionalEnumeration.Common
                    ' Common mode also rounds the whole part to an integer; the fraction beside it
                    ' comes from numerator1/denominator1 and numerator2/denominator2.
                    unadjustedX = Convert.ToInt32(divisorX)
                    unadjustedY = Convert.ToInt32(divisorY)

                    dimensionX = unadjustedX
                    dimensionY = unadjustedY

            End Select

            ' perimeter + area can be determined from this
            _fractionWidth.SetValuesForShapes(numerator1, denominator1, dimensionX)
            _fractionHeight.SetValuesForShapes(numerator2, denominator2, dimensionY)

        End Sub

        ''' <summary>
        ''' Both side labels share one unit string; the new labels returned by AcquirePerimeter and
        ''' AcquireArea do not receive it here.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            _fractionWidth.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' Returns a new label for 2 × (width + height), computed from the text now in the side
        ''' labels rather than from Width and Height. In None and Decimals modes only the whole
        ''' parts are summed, and the returned numerator and denominator stay 0; e.g. sides 6 and 4
        ''' give 20, while sides 6.25 and 4 give 20.5.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel

            Dim perimeterNumerator As Long
            Dim perimeterDenominator As Long
            Dim perimeterWhole As Decimal

            Select Case FractionalValues

                Case Geometry.PerimeterAreaFractionalEnumeration.None ' no fractions for now

                    perimeterWhole = CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text)

                Case Geometry.PerimeterAreaFractionalEnumeration.Decimals

                    perimeterWhole = CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text)

                Case Geometry.PerimeterAreaFractionalEnumeration.Common

                    ' convert to fractions
                    Dim whole As Integer
                    Dim numerator As Integer
                    Dim denominator As Integer

                    ' Common mode builds mixed numbers from each label's whole, numerator and
                    ' denominator text; CInt throws if any of that text is not numeric.
                    whole = CInt(_fractionWidth.CardinalNumber.Text)
                    numerator = CInt(_fractionWidth.Numerator.Text)
                    denominator = CInt(_fractionWidth.Denominator.Text)
                    Dim fractionWidth As New Fraction(numerator, denominator, CLng(whole))

                    whole = CInt(_fractionHeight.CardinalNumber.Text)
                    numerator = CInt(_fractionHeight.Numerator.Text)
                    denominator = CInt(_fractionHeight.Denominator.Text)
                    Dim fractionHeight As New Fraction(numerator, denominator, CLng(whole))

                    Dim perimeter As Fraction = fractionWidth + fractionHeight + fractionWidth + fractionHeight
                    ' The sum is normalized before its whole, numerator and denominator are copied
                    ' out, so the returned label gets the normalized form the Fraction type
                    ' produces.
                    perimeter.Normalize(True)

                    ' alter variables to normalized sum for return
                    perimeterNumerator = perimeter.Numerator
                    perimeterDenominator = perimeter.Denominator
                    perimeterWhole = perimeter.CardinalNumber

            End Select

            ' create sum fraction to return 
            Dim sum As New XFractionLabel()
            sum.SetValuesForShapes(perimeterNumerator, perimeterDenominator, perimeterWhole)

            Return sum

        End Function

        ''' <summary>
        ''' Returns a new label for width × height, read from the side labels' text as in
        ''' AcquirePerimeter. In None and Decimals modes the result carries only a whole value, e.g.
        ''' 6 by 4 gives 24 and 6.25 by 4 gives 25, with numerator and denominator left at 0.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel

            Dim areaNumerator As Long
            Dim areaDenominator As Long
            Dim areaWhole As Decimal

            Select Case FractionalValues

                Case Geometry.PerimeterAreaFractionalEnumeration.None ' no fractions for now

                    areaWhole = CDec(_fractionWidth.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)

                Case Geometry.PerimeterAreaFractionalEnumeration.Decimals

                    areaWhole = CDec(_fractionWidth.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)

                Case Geometry.PerimeterAreaFractionalEnumeration.Common

                    ' convert to fractions
                    Dim whole As Integer
                    Dim numerator As Long
                    Dim denominator As Long

                    whole = CInt(_fractionWidth.CardinalNumber.Text)
                    numerator = CInt(_fractionWidth.Numerator.Text)
                    denominator = CInt(_fractionWidth.Denominator.Text)
                    Dim fractionWidth As New Fraction(numerator, denominator, CLng(whole))

                    whole = CInt(_fractionHeight.CardinalNumber.Text)
                    numerator = CInt(_fractionHeight.Numerator.Text)
                    denominator = CInt(_fractionHeight.Denominator.Text)
                    Dim fractionHeight As New Fraction(numerator, denominator, CLng(whole))

                    ' Multiplying the two mixed numbers as Fractions keeps the fractional parts
                    ' exact instead of passing through decimals.
                    Dim area As Fraction = fractionWidth * fractionHeight
                    area.Normalize(True)

                    ' alter variables to normalized sum for return
                    areaNumerator = area.Numerator
                    areaDenominator = area.Denominator
                    areaWhole = area.CardinalNumber

            End Select

            ' create sum fraction to return
            Dim sum As New XFractionLabel()
            sum.SetValuesForShapes(areaNumerator, areaDenominator, areaWhole)

            Return sum

        End Function

        ''' <summary>
        ''' Line color goes to the outline drawn in Draw; color, key color and both fonts go to the
        ''' labels for their text.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            Me.LineColor = lineColor
            Me.Color = color
            _fractionWidth.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' Labels are measured first; the shape's outer size is only its own Width and Height, so
        ''' labels placed inside the box never widen the outer bounds.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionWidth.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            CalculateWidth()
            CalculateHeight()
        End Sub

        Private Sub CalculateWidth()
            OuterWidth = Me.Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Me.Height
        End Sub

        ' for freezing
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            ' Sets the box's left edge and places the labels from it: the height label sits flush
            ' with the right edge and the width label is centered. For example, left 10, Width 100
            ' and label widths of 20 put them at 90 and 50. Label widths are read as they stand,
            ' so measure the labels first.
            Me.Left = left
            _fractionHeight.SetHorizontalLeft(left + Me.Width - _fractionHeight.Width)
            _fractionWidth.SetHorizontalLeft(left + (Me.Width \ 2) - (_fractionWidth.Width \ 2))
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            ' Vertically, the height label is centered on the box and the width label sits inside
            ' the bottom edge; e.g. top 0, Height 60 and label heights of 10 give 25 and 50.
            Me.Top = top
            _fractionHeight.SetLocationTop(top + (Me.Height \ 2) - (_fractionHeight.Height \ 2))
            _fractionWidth.SetLocationTop(top + Me.Height - _fractionWidth.Height)
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Shifts the box and both labels by the same delta, keeping their relative layout
            ' without recomputing it as SetLocationLeft and SetLocationTop do.
            Me.Left = Me.Left + leftAdjustment
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionWidth.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionWidth.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Sub SetColor(ByVal color As Color)
            ' Sets the shape's color and both labels' colors; the outline's LineColor is left
            ' unchanged.
            MyBase.Color = color
            _fractionHeight.SetColor(color)
            _fractionWidth.SetColor(color)
        End Sub

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                                  ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            ' Pen width and every coordinate scale with zoom, then the scroll offset is
            ' subtracted; e.g. Left 10, zoom 2 and offsetLeft 5 give x = 15.
            Dim myPen As New Pen(MyBase.LineColor, 1 * zoom)
            Dim x As Single = (MyBase.Left * zoom) - offsetLeft
            Dim y As Single = (MyBase.Top * zoom) - offsetTop
            Dim scaledWidth As Single = Me.Width * zoom
            Dim scaledHeight As Single = Me.Height * zoom

            ' rectangle
            graphics.DrawRectangle(myPen, x, y, scaledWidth, scaledHeight)

            ' fractions
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' Labels draw from their own stored positions, set by the location methods, using the
            ' same zoom and offsets as the outline.
            _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' The pen is created on each call and disposed after drawing.
            myPen.Dispose()

        End Sub

        Public Overrides Function Clone() As Object

            ' MemberwiseClone alone would leave both rectangles sharing the same label objects, so
            ' each label is replaced with its own clone.
            Dim copy As ShapeRectangle = CType(MemberwiseClone(), ShapeRectangle)
            copy._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
            copy._fractionWidth = CType(_fractionWidth.Clone(), XFractionLabel)

            Return copy

        End Function

    End Class

    ''' <summary>
    ''' Right triangle with the right angle at the bottom-left. The base runs along the bottom, a
    ''' vertical side runs up the left, and the hypotenuse goes from the top-left to the
    ''' bottom-right corner; each of the three lengths has a label.
    ''' </summary>
    Public Class ShapeTriangleRight

        Inherits Shape

        ' fields
        Private _fractionBase As New XFractionLabel
        Private _fractionHeight As New XFractionLabel
        Private _fractionHypotenuse As New XFractionLabel
        ''' <summary>
        ''' Lines are positioned by SetLocationLeft and SetLocationTop and colored by
        ''' RefreshStructureFormat; Draw only renders them.
        ''' </summary>
        Private _lineBase As New XLine
        Private _lineSide As New XLine
        Private _lineHypotenuse As New XLine

        ' constructor
        Public Sub New()
            Name = "triangleRight"
        End Sub

        ' methods
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If

            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            FractionalValues = valueSet.FractionalValues
            Dim sideSquared As Double
            Dim hypotenuseSquared As Double
            Dim hypotenuse As Double
            Dim adjustment As Decimal = valueSet.ValuesAdjustment

            ' Long locals hold numerators and denominators because the Common case overwrites them
            ' with the Fraction type's parts.
            Dim numerator1 As Long = valueSet.Numerator1
            Dim numerator2 As Long = valueSet.Numerator2
            Dim numerator3 As Long = valueSet.Numerator3
            Dim denominator1 As Long = valueSet.Denominator1
            Dim denominator2 As Long = valueSet.Denominator2
            Dim denominator3 As Long = valueSet.Denominator3

            Dim divisorBase As Double = Width
            Dim divisorHeight As Double = Height
            sideSquared = divisorBase ^ 2
            hypotenuseSquared = divisorHeight ^ 2
            ' sideSquared holds the base squared and hypotenuseSquared holds the height squared;
            ' the square root of their sum is the hypotenuse in pixels, e.g. Width 30 and Height
            ' 40 give 50.
            hypotenuse = Math.Sqrt(sideSquared + hypotenuseSquared)

            ' All three pixel lengths are scaled by the same adjustment, so a 30/40/50 triangle
            ' with adjustment 0.1 states 3, 4 and 5.
            Dim unadjustedX As Decimal = divisorBase * Convert.ToDouble(adjustment)
            Dim unadjustedY As Decimal = divisorHeight * Convert.ToDouble(adjustment)
            Dim unadjustedH As Decimal = hypotenuse * Convert.ToDouble(adjustment)

            Dim dimensionX As Decimal
            Dim dimensionY As Decimal
            Dim dimensionH As Decimal

            ' based on "Shape fractions rule" and what is available
            ' and has been selected
            Select Case FractionalValues

                Case Geometry.PerimeterAreaFractionalEnumeration.None ' no fractions for now

                    ' Math.Round on a Decimal rounds half to even, so in None mode a scaled length
                    ' of 2.5 shows as 2. The hypotenuse is rounded on its own and need not agree
                    ' exactly with the rounded sides.
                    dimensionX = Math.Round(unadjustedX, 0)
                    dimensionY = Math.Round(unadjustedY, 0)
                    dimensionH = Math.Round(unadjustedH, 0)

                Case Geometry.PerimeterAreaFractionalEnumeration.Decimals

                    ' Decimals mode keeps the sides to tenths and the hypotenuse to hundredths;
                    ' e.g. pixel sides 33 and 47 with adjustment 0.1 give 3.3, 4.7 and a
                    ' hypotenuse of 5.74.
                    dimensionX = Math.Round(unadjustedX, 1)
                    dimensionY = Math.Round(unadjustedY, 1)
                    dimensionH = Math.Round(unadjustedH, 2)

                Case Geometry.PerimeterAreaFractionalEnumeration.Common
                    ' rounding sides to tenths, hypotenuse to hundredths

                    Dim valueX As Decimal = Math.Round(unadjustedX, 1)
                    Dim valueY As Decimal = Math.Round(unadjustedY, 1)
                    Dim valueH As Decimal = Math.Round(unadjustedH, 2)

                    ' Common mode turns each rounded decimal into a Fraction and normalizes it.
                    ' Its whole part, numerator and denominator then replace the value set's
                    ' numerators and denominators, so the supplied fractional parts are not used
                    ' in this mode.
                    Dim fractionWidth As New Fraction(valueX, False)
                    fractionWidth.Normalize(True)
                    Dim fractionHeight As New Fraction(valueY, False)
                    fractionHeight.Normalize(True)
                    Dim fractionHypotenuse As New Fraction(valueH, False)
                    fractionHypotenuse.Normalize(True)

                    dimensionX = fractionWidth.CardinalNumber
                    numerator1 = fractionWidth.Numerator
                    denominator1 = fractionWidth.Denominator

                    dimensionY = fractionHeight.CardinalNumber
                    numerator2 = fractionHeight.Numerator
                    denominator2 = fractionHeight.Denominator

                    dimensionH = fractionHypotenuse.CardinalNumber
                    numerator3 = fractionHypotenuse.Numerator
                    denominator3 = fractionHypotenuse.Denominator

            End Select

            ' perimeter + area can be determined from this
            _fractionBase.SetValuesForShapes(numerator1, denominator1, dimensionX)
            _fractionHeight.SetValuesForShapes(numerator2, denominator2, dimensionY)
            _fractionHypotenuse.SetValuesForShapes(numerator3, denominator3, dimensionH)

        End Sub

        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            _fractionBase.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
            _fractionHypotenuse.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' Perimeter is base + height + hypotenuse, taken from the labels' current text. None and
        ''' Decimals sum only the whole parts and leave numerator and denominator at 0, e.g. 3.3 +
        ''' 4.7 + 5.74 = 13.74.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel

            Dim perimeterNumerator As Long
            Dim perimeterDenominator As Long
            Dim perimeterWhole As Decimal

            Select Case FractionalValues

                Case Geometry.PerimeterAreaFractionalEnumeration.None

                    perimeterWhole = CDec(_fractionBase.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + CDec(_fractionHypotenuse.CardinalNumber.Text)

                Case Geometry.PerimeterAreaFractionalEnumeration.Decimals

                    perimeterWhole = CDec(_fractionBase.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + CDec(_fractionHypotenuse.CardinalNumber.Text)

                Case Geometry.PerimeterAreaFractionalEnumeration.Common

                    ' convert to fractions
                    Dim fractionBase As New Fraction(_fractionBase)
                    Dim fractionHeight As New Fraction(_fractionHeight)
                    Dim fractionHypotenuse As New Fraction(_fractionHypotenuse)

                    ' The three mixed numbers are added as Fractions and the sum is normalized
                    ' before its parts go into the returned label.
                    Dim perimeter As Fraction = fractionBase + fractionHeight + fractionHypotenuse
                    perimeter.Normalize(True)

                    ' alter variables to normalized sum for return
                    perimeterNumerator = perimeter.Numerator
                    perimeterDenominator = perimeter.Denominator
                    perimeterWhole = perimeter.CardinalNumber

            End Select

            ' create sum fraction to return
            Dim sum As New XFractionLabel()
            sum.SetValuesForShapes(perimeterNumerator, perimeterDenominator, perimeterWhole)

            Return sum

        End Function

        ''' <summary>
        ''' Area is half of base × height, taken from the labels' text. Even in None mode the result
        ''' can carry a half, e.g. base 3 and height 5 give 7.5, while 3 and 4 give 6.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel

            Dim areaNumerator As Long
            Dim areaDenominator As Long
            Dim areaWhole As Decimal

            Select Case FractionalValues

                Case Geometry.PerimeterAreaFractionalEnumeration.None ' no fractions for now

                    areaWhole = CDec(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)) * 0.5

                Case Geometry.PerimeterAreaFractionalEnumeration.Decimals

                    areaWhole = CDec(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)) * 0.5

                Case Geometry.PerimeterAreaFractionalEnumeration.Common

                    ' convert to fractions
                    Dim fractionBase As New Fraction(_fractionBase)
                    Dim fractionHeight As New Fraction(_fractionHeight)
                    ' One half as a Fraction with whole part 0, so the product stays an exact
                    ' fraction until it is normalized.
                    Dim fractionOneHalf As New Fraction(1, 2, 0) ' using zero to make clear it is a proper fraction

                    Dim area As Fraction = fractionBase * fractionHeight * fractionOneHalf
                    area.Normalize(True)

                    ' alter variables to normalized sum for return
                    areaNumerator = area.Numerator
                    areaDenominator = area.Denominator
                    areaWhole = area.CardinalNumber

            End Select

            ' create sum fraction to return
            Dim sum As New XFractionLabel()
            sum.SetValuesForShapes(areaNumerator, areaDenominator, areaWhole)

            Return sum

        End Function

        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)

            ' A missing font falls back to 12-point Arial through FontUtilities.GetSafeFont before
            ' the labels are updated; reducedFont is passed on as given.
            If font Is Nothing Then
                font = FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)
            End If

            Me.LineColor = lineColor
            Me.Color = color

            ' Line colors are copied onto the XLine objects here; SetColor does not touch the
            ' lines, so only this method recolors them.
            _lineBase.Color = lineColor
            _lineSide.Color = lineColor
            _lineHypotenuse.Color = lineColor

            _fractionBase.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
            _fractionHypotenuse.Update(font, reducedFont, color, keyColor)

        End Sub

        ''' <summary>
        ''' As with the rectangle, the labels are measured first and the outer size is the shape's
        ''' own Width and Height.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionBase.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            _fractionHypotenuse.CalculateDimensions()
            CalculateWidth()
            CalculateHeight()
        End Sub

        Private Sub CalculateWidth()
            OuterWidth = Me.Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Me.Height
        End Sub

        ' for freezing
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            ' Sets the horizontal ends of each line: the base runs from left to left + Width, the
            ' vertical side stays at left, and the hypotenuse spans the same X range as the base.
            ' SetLocationTop supplies the matching Y values, so both methods must be called for
            ' the lines to be complete.
            MyBase.Left = left
            _lineBase.X1 = left
            _lineBase.X2 = left + Width
            _lineSide.X1 = left
            _lineSide.X2 = left
            _lineHypotenuse.X1 = left
            _lineHypotenuse.X2 = left + Width

            ' The height label starts at the vertical side, the base label is centered on the
            ' base, and the hypotenuse label starts at the hypotenuse's horizontal midpoint. For
            ' example, left 10, Width 100 and a base label width of 20 give 10, 50 and 60.
            _fractionHeight.SetHorizontalLeft(left)
            _fractionBase.SetHorizontalLeft(left + (Width \ 2) - (_fractionBase.Width \ 2))
            _fractionHypotenuse.SetHorizontalLeft(left + (Width \ 2))
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.Top = top
            ' The base lies on the bottom edge and the side spans top to bottom; the hypotenuse
            ' drops from the top at left to the bottom at left + Width.
            _lineBase.Y1 = top + Height
            _lineBase.Y2 = top + Height
            _lineSide.Y1 = top
            _lineSide.Y2 = top + Height
            _lineHypotenuse.Y1 = top
            _lineHypotenuse.Y2 = top + Height

            ' The height label's top sits at mid-height, with CInt rounding half to even for odd
            ' heights. The base label sits inside the bottom edge, and the hypotenuse label ends
            ' just above mid-height. For example, top 0, Height 60 and label heights of 10 give
            ' 30, 50 and 20.
            _fractionHeight.SetLocationTop(CInt(top + (Height * 0.5)))
            _fractionBase.SetLocationTop(top + Height - _fractionBase.Height)
            _fractionHypotenuse.SetLocationTop(top + (Height \ 2) - (_fractionHypotenuse.Height))
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Shifts the shape, all three lines and all three labels by the same amount, so the
            ' triangle moves without being laid out again.
            Me.Left = Me.Left + leftAdjustment
            _lineBase.AdjustLocationLeft(leftAdjustment)
            _lineSide.AdjustLocationLeft(leftAdjustment)
            _lineHypotenuse.AdjustLocationLeft(leftAdjustment)
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionBase.AdjustLocationLeft(leftAdjustment)
            _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            _lineBase.AdjustLocationTop(topAdjustment)
            _lineSide.AdjustLocationTop(topAdjustment)
            _lineHypotenuse.AdjustLocationTop(topAdjustment)
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionBase.AdjustLocationTop(topAdjustment)
            _fractionHypotenuse.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Sub SetColor(ByVal color As Color)
            ' Only the labels take the new color; the lines keep the color last given by
            ' RefreshStructureFormat.
            MyBase.Color = color
            _fractionHeight.SetColor(color)
            _fractionBase.SetColor(color)
            _fractionHypotenuse.SetColor(color)
        End Sub

        ''' <summary>
        ''' Lines draw first and labels on top of them, all from positions set by the location
        ''' methods, scaled by zoom and shifted by the offsets.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                                  ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            ' lines
            _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

            ' fractions
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub

        Public Overrides Function Clone() As Object

            ' Every line and label is cloned, so the copy can be moved or recolored independently
            ' of the original.
            Dim copy As ShapeTriangleRight = CType(MemberwiseClone(), ShapeTriangleRight)
            copy._lineBase = CType(_lineBase.Clone(), XLine)
            copy._lineSide = CType(_lineSide.Clone(), XLine)
            copy._lineHypotenuse = CType(_lineHypotenuse.Clone(), XLine)
            copy._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
            copy._fractionBase = CType(_fractionBase.Clone(), XFractionLabel)
            copy._fractionHypotenuse = CType(_fractionHypotenuse.Clone(), XFractionLabel)

            Return copy

        End Function

    End Class

#End Region

#Region "polygons"

    ''' <summary>
    ''' Polygon setting saved as a "polygon" XML element with name, active and sides attributes.
    ''' </summary>
    Public Class PolygonItem

        Implements ICloneable

        ' fields
        Private _name As String = String.Empty
        Private _active As Boolean
        Private _sides As Integer

        ' properties

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return _active
            End Get
            Set(ByVal value As Boolean)
                _active = value
            End Set
        End Property

        Public Property Sides() As Integer
            Get
                Return _sides
            End Get
            Set(ByVal value As Integer)
                _sides = value
            End Set
        End Property

        ''' <summary>
        ''' Writes one element and returns the same writer so calls can be chained; a Nothing writer
        ''' is returned untouched. Active is written with CStr as "True" or "False", and Sides uses
        ''' the invariant culture so it reads back the same on any locale.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter

            If writer IsNot Nothing Then
                ' write node
                writer.WriteStartElement("polygon")

                ' name
                writer.WriteAttributeString("name", Name)

                ' state
                writer.WriteAttributeString("active", CStr(Active))

                ' # of sides
                writer.WriteAttributeString("sides", Sides.ToString(Globalization.CultureInfo.InvariantCulture))

                ' end element
                writer.WriteEndElement()
            End If

            Return writer

        End Function

        ''' <summary>
        ''' Reads attributes by position, not by name: first name, then active, then sides, the
        ''' order WriteXml writes them. Changing the order on either side breaks this; CBool accepts
        ''' the "True"/"False" text that CStr produced.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

            If iterator IsNot Nothing Then

                ' name
                iterator.Current.MoveToFirstAttribute()
                Name = iterator.Current.Value

                ' active state
                iterator.Current.MoveToNextAttribute()
                Active = CBool(iterator.Current.Value)

                ' # of sides
                iterator.Current.MoveToNextAttribute()
                Sides = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            End If

        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' The fields are a string, a Boolean and an Integer, so a memberwise copy shares
            ' nothing that can change.
            Return MemberwiseClone()

        End Function

    End Class

    ''' <summary>
    ''' Drawable polygon picture: a metafile stored with its name, side count and placement box, and
    ''' scaled into that box when drawn.
    ''' </summary>
    Public Class Polygon

        Implements ICloneable, IDisposable

        ' fields
        Private _image As Imaging.Metafile
        Private _name As String = String.Empty
        Private _sides As Integer
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _disposed As Boolean

        ' properties
        Public Property Image() As Imaging.Metafile
            Get
                Return _image
            End Get
            Set(ByVal value As Imaging.Metafile)
                _image = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Sides() As Integer
            Get
                Return _sides
            End Get
            Set(ByVal value As Integer)
                _sides = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        ' constructor
        Public Sub New()
        End Sub

        ' methods
        Public Sub AcquireMetaImage()
            ' Loads the picture by the lower-cased name plus ".wmf", e.g. Name "Hexagon" looks up
            ' "hexagon.wmf". The name must be set first, and the current Image is replaced.
            _image = Utilities.GetMetaImageFromAssembly(_name.ToLower(Globalization.CultureInfo.InvariantCulture) & ".wmf")
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            Dim rect As RectangleF

            ' Same mapping as the shapes: the box scales with zoom and the scroll offset is
            ' subtracted, e.g. Left 10, zoom 1.5 and offsetLeft 3 give x = 12.
            Dim x As Single = (Me.Left * zoom) - offsetLeft
            Dim y As Single = (Me.Top * zoom) - offsetTop
            Dim scaledWidth As Single = Me.Width * zoom
            Dim scaledHeight As Single = Me.Height * zoom

            ' rect
            rect = New RectangleF(x, y, scaledWidth, scaledHeight)

            ' draw Me.Image onto graphics
            Try
                ' Exceptions of the three caught types from DrawImage, including the one from a
                ' Nothing Image, are ignored, so a missing or unreadable picture draws nothing and
                ' the caller carries on.
                graphics.DrawImage(Me.Image, rect)
            Catch ex As System.Runtime.InteropServices.ExternalException
            Catch ex As ArgumentNullException
            Catch ex As ArgumentException
            End Try

        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' clone polygon
            Dim copy As Polygon = CType(MemberwiseClone(), Polygon)
            ' The metafile is cloned, so the copy and the original can each be disposed without
            ' affecting the other.
            If Image IsNot Nothing Then
                copy.Image = CType(Image.Clone, Imaging.Metafile)
            End If

            Return copy

        End Function

#Region "disposal"

        Public Property Disposed As Boolean
            Get
                Return _disposed
            End Get
            Set(ByVal Value As Boolean)
                _disposed = Value
            End Set
        End Property

        ''' <summary>
        ''' The metafile is released only when disposing is True and the object is not yet disposed;
        ''' Disposed is set True on every call either way.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Disposed Then
                If disposing Then
                    ' dispose managed state
                    If Image IsNot Nothing Then
                        Image.Dispose()
                    End If
                End If
            End If

            Disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' suppress finalization
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

#End Region

End Namespace
