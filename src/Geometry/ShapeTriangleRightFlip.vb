' Draws a right triangle with its right angle at the bottom-right corner, labels its base, height
' and hypotenuse with measurement values, and computes perimeter and area from those labels.
' SetValues derives the three side values from the shape's pixel Width and Height, then scales,
' rounds and stores them in the three fraction labels. AcquirePerimeter and AcquireArea later read
' the values back out of those labels, so the labels are the state shared between value setup and
' calculation. SetLocationLeft and SetLocationTop place lines and labels from the labels' current
' sizes, while the Adjust methods only shift what is already placed.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Geometry
''' <remarks>This shape object is composed of three measurable sides.</remarks>
Public Class ShapeTriangleRightFlip
    Inherits Shape

#Region " Objects "

    ''' <summary>
    ''' One label per side. Each holds the side's displayed value (whole part plus numerator and
    ''' denominator) and is the only place the calculations read side values from.
    ''' </summary>
    Private _fractionBase As New XFractionLabel
    Private _fractionHeight As New XFractionLabel
    Private _fractionHypotenuse As New XFractionLabel

    ''' <summary>
    ''' Base runs along the bottom, side runs up the right edge, and hypotenuse joins bottom-left to
    ''' top-right; coordinates are set by the location methods.
    ''' </summary>
    Private _lineBase As New XLine
    Private _lineSide As New XLine
    Private _lineHypotenuse As New XLine

#End Region

#Region " Constructor "

    Public Sub New()
        ' Fixed identifier for this shape kind, set once per instance.
        Name = "triangleRightFlip"
    End Sub

#End Region

#Region " Pseudorandom Values "

    ''' <summary>
    ''' Side values come from the pixel size, not from the value set's own lengths. For example,
    ''' Width 30 and Height 40 give a hypotenuse of 50, and a ValuesAdjustment of 0.1 turns these
    ''' into 3, 4 and 5.
    ''' </summary>
    Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException(NameOf(valueSet))

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight

        FractionalValues = valueSet.FractionalValues

        Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment

        ' These numerators and denominators are passed to the labels unchanged unless the Common
        ' mode replaces them below.
        Dim numerator1 As Int64 = valueSet.Numerator1
        Dim numerator2 As Int64 = valueSet.Numerator2
        Dim numerator3 As Int64 = valueSet.Numerator3

        Dim denominator1 As Int64 = valueSet.Denominator1
        Dim denominator2 As Int64 = valueSet.Denominator2
        Dim denominator3 As Int64 = valueSet.Denominator3

        ' Pythagoras on the unscaled pixel size, before scaling, so the three values keep the
        ' right-triangle proportion apart from rounding.
        Dim width2 As Double = CDbl(Me.Width)
        Dim height2 As Double = CDbl(Me.Height)

        ' Hypotenuse
        Dim hypotenuse As Double = Math.Sqrt(Math.Pow(width2, 2) + Math.Pow(height2, 2))

        Dim valueBase As Decimal, valueHeight As Decimal, valueHypotenuse As Decimal
        valueBase = CDec(width2 * CType(valuesAdjustment, Double))
        valueHeight = CDec(height2 * CType(valuesAdjustment, Double))
        valueHypotenuse = CDec(hypotenuse * CType(valuesAdjustment, Double))

        Dim valueBase2 As Decimal
        Dim valueHeight2 As Decimal
        Dim valueHypotenuse2 As Decimal

        ' Decimal Math.Round uses round-half-to-even by default, so a base of 2.5 becomes 2 in the
        ' None mode. In the Decimals and Common modes the hypotenuse keeps two places while the
        ' legs keep one.
        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                valueBase2 = Math.Round(valueBase, 0)
                valueHeight2 = Math.Round(valueHeight, 0)
                valueHypotenuse2 = Math.Round(valueHypotenuse, 0)

            Case PerimeterAreaFractionalEnumeration.Decimals
                valueBase2 = Math.Round(valueBase, 1)
                valueHeight2 = Math.Round(valueHeight, 1)
                valueHypotenuse2 = Math.Round(valueHypotenuse, 2)

            Case PerimeterAreaFractionalEnumeration.Common
                valueBase2 = Math.Round(valueBase, 1)
                valueHeight2 = Math.Round(valueHeight, 1)
                valueHypotenuse2 = Math.Round(valueHypotenuse, 2)

                ' Instantiate fraction object
                Dim fractionFirstValue As New Fraction(valueBase2, False)
                ' Each rounded decimal is turned into a fraction and normalized, then split into
                ' whole part, numerator and denominator, which replace the values taken from the
                ' value set.
                Dim fractionSecondValue As New Fraction(valueHeight2, False)
                Dim fractionThirdValue As New Fraction(valueHypotenuse2, False)
                ' Normalize fraction
                fractionFirstValue.Normalize(True)
                fractionSecondValue.Normalize(True)
                fractionThirdValue.Normalize(True)
                ' Read fraction values:
                valueBase2 = fractionFirstValue.CardinalNumber
                numerator1 = fractionFirstValue.Numerator
                denominator1 = fractionFirstValue.Denominator
                valueHeight2 = fractionSecondValue.CardinalNumber
                numerator2 = fractionSecondValue.Numerator
                denominator2 = fractionSecondValue.Denominator
                valueHypotenuse2 = fractionThirdValue.CardinalNumber
                numerator3 = fractionThirdValue.Numerator
                denominator3 = fractionThirdValue.Denominator

        End Select

        ' Labels take numerator, denominator and whole part in that order. This is the only point
        ' where side values are stored for the calculations.
        _fractionBase.SetValuesForShapes(CType(numerator1, Decimal), CType(denominator1, Decimal), valueBase2)
        _fractionHeight.SetValuesForShapes(CType(numerator2, Decimal), CType(denominator2, Decimal), valueHeight2)
        _fractionHypotenuse.SetValuesForShapes(CType(numerator3, Decimal), CType(denominator3, Decimal), valueHypotenuse2)
    End Sub

    ''' <summary>
    ''' All three labels show the same unit text.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        _fractionBase.Unit.Text = measurementUnit
        _fractionHeight.Unit.Text = measurementUnit
        _fractionHypotenuse.Unit.Text = measurementUnit
    End Sub

#End Region

#Region " Calculations "

    ''' <summary>
    ''' Adds the three side values as read back from the labels. In the None and Decimals modes the
    ''' label text is parsed, so it must hold a valid number. The result numerator and denominator
    ''' stay at their default of zero in these modes.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As XFractionLabel
        Dim resultNumerator As Int64, resultDenominator As Int64, resultValue As Decimal
        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim value1 As Decimal = CDec(_fractionBase.CardinalNumber.Text)
                Dim value2 As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
                Dim value3 As Decimal = CDec(_fractionHypotenuse.CardinalNumber.Text)

                resultValue = value1 + value2 + value3

            ' Fraction addition keeps the sum exact. It is normalized before being split back into
            ' whole part, numerator and denominator.
            Case PerimeterAreaFractionalEnumeration.Common
                ' Create fractional values
                Dim fraction1 As New Fraction(_fractionBase)
                Dim fraction2 As New Fraction(_fractionHeight)
                Dim fraction3 As New Fraction(_fractionHypotenuse)
                ' Add fractions
                Dim resultFraction As Fraction = fraction1 + fraction2 + fraction3
                resultFraction.Normalize(True)
                ' Translate result
                resultNumerator = resultFraction.Numerator
                resultDenominator = resultFraction.Denominator
                resultValue = resultFraction.CardinalNumber
        End Select

        Dim fractionLabelResult As New XFractionLabel
        fractionLabelResult.SetValuesForShapes(CType(resultNumerator, Decimal), CType(resultDenominator, Decimal), resultValue)
        Return fractionLabelResult
    End Function

    ''' <summary>
    ''' Area is half of base times height, since these two sides are the legs meeting at the right
    ''' angle. For example, 3 and 4 give 6. The hypotenuse label is not used.
    ''' </summary>
    Public Overrides Function AcquireArea() As XFractionLabel
        Dim resultNumerator As Int64, resultDenominator As Int64, resultValue As Decimal
        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                Dim value1 As Decimal = CType(_fractionBase.CardinalNumber.Text, Decimal)
                Dim value2 As Decimal = CType(_fractionHeight.CardinalNumber.Text, Decimal)

                ' The product goes through Double for the 0.5 factor and then back to Decimal.
                resultValue = CDec(CDbl(value1 * value2) * 0.5)

            Case PerimeterAreaFractionalEnumeration.Decimals
                Dim value1 As Decimal = CType(_fractionBase.CardinalNumber.Text, Decimal)
                Dim value2 As Decimal = CType(_fractionHeight.CardinalNumber.Text, Decimal)

                resultValue = CType(CDbl(value1 * value2) * 0.5, Decimal)

            Case PerimeterAreaFractionalEnumeration.Common
                ' Create fractional values
                Dim fraction1 As New Fraction(_fractionBase)
                Dim fraction2 As New Fraction(_fractionHeight)
                ' Create multiplier fraction
                Dim fractionMultiplier As New Fraction(1, 2, 0)
                Dim fractionResult As Fraction = fraction1 * fraction2 * fractionMultiplier
                fractionResult.Normalize(True)
                ' Translate result
                resultNumerator = fractionResult.Numerator
                resultDenominator = fractionResult.Denominator
                resultValue = fractionResult.CardinalNumber
        End Select

        Dim fractionLabelResult As New XFractionLabel
        fractionLabelResult.SetValuesForShapes(CType(resultNumerator, Decimal), CType(resultDenominator, Decimal), resultValue)
        Return fractionLabelResult
    End Function

#End Region

#Region " Redraw "

    ''' <summary>
    ''' Only a missing font gets a fallback; reducedFont is passed on as given. Lines take
    ''' lineColorValue, while the labels take the text color and keyColor.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColorValue As Color)
        ' Validate arguments
        If font Is Nothing Then font = FontUtilities.GetSafeFont("Arial", 12.0F, FontStyle.Regular)
        LineColor = lineColorValue
        Me.Color = color
        ' Set properties of objects
        _lineBase.Color = lineColorValue
        _lineSide.Color = lineColorValue
        _lineHypotenuse.Color = lineColorValue
        ' Set properties of fractions
        _fractionBase.Update(font, reducedFont, color, keyColor)
        _fractionHeight.Update(font, reducedFont, color, keyColor)
        _fractionHypotenuse.Update(font, reducedFont, color, keyColor)
    End Sub

#End Region

#Region " Dimensions "

    ''' <summary>
    ''' Labels are measured first, then the shape's outer size is set equal to its own Width and
    ''' Height.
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

#End Region

#Region " Reset Location "

    ''' <summary>
    ''' Lines are placed from the left edge. Label positions use each label's Width at the time of
    ''' the call. The height label sits flush against the right side, and the base label is
    ''' centered. The hypotenuse label's right edge sits at the horizontal center. Integer division
    ''' truncates, so a Width of 101 centers at 50.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Int32)
        Me.Left = left
        _lineBase.X1 = left
        _lineBase.X2 = left + Me.Width
        _lineSide.X1 = left + Me.Width
        _lineSide.X2 = left + Me.Width
        _lineHypotenuse.X1 = left
        _lineHypotenuse.X2 = left + Me.Width

        _fractionHeight.SetHorizontalLeft(left + Me.Width - _fractionHeight.Width)
        _fractionBase.SetHorizontalLeft(left + Me.Width \ 2 - _fractionBase.Width \ 2)
        _fractionHypotenuse.SetHorizontalLeft(left + Me.Width \ 2 - _fractionHypotenuse.Width)
    End Sub

    ''' <summary>
    ''' The base lies at the bottom and the side spans the full height. The hypotenuse runs from
    ''' bottom-left up to top-right, which puts the right angle at the bottom-right. The base
    ''' label's bottom edge meets the base line. The height label's top sits at the vertical middle,
    ''' with CInt rounding half-heights. The hypotenuse label's bottom edge sits at the vertical
    ''' middle, placing it above and left of the hypotenuse midpoint.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Int32)
        Me.Top = top
        _lineBase.Y1 = top + Me.Height
        _lineBase.Y2 = top + Me.Height
        _lineSide.Y1 = top
        _lineSide.Y2 = top + Me.Height
        _lineHypotenuse.Y1 = top + Me.Height
        _lineHypotenuse.Y2 = top

        _fractionHeight.SetLocationTop(CInt(top + (Me.Height * 0.5)))
        _fractionBase.SetLocationTop(top + Me.Height - _fractionBase.Height)
        _fractionHypotenuse.SetLocationTop(top + Me.Height \ 2 - _fractionHypotenuse.Height)
    End Sub

    ''' <summary>
    ''' Shifts everything by the same amount so the layout from SetLocationLeft is kept without
    ''' recomputing label positions.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
        Me.Left = Me.Left + leftAdjustment
        _lineBase.AdjustLocationLeft(leftAdjustment)
        _lineSide.AdjustLocationLeft(leftAdjustment)
        _lineHypotenuse.AdjustLocationLeft(leftAdjustment)

        _fractionHeight.AdjustLocationLeft(leftAdjustment)
        _fractionBase.AdjustLocationLeft(leftAdjustment)
        _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft: a pure shift that keeps the placement made by
    ''' SetLocationTop.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
        Me.Top = Me.Top + topAdjustment
        _lineBase.AdjustLocationTop(topAdjustment)
        _lineSide.AdjustLocationTop(topAdjustment)
        _lineHypotenuse.AdjustLocationTop(topAdjustment)

        _fractionHeight.AdjustLocationTop(topAdjustment)
        _fractionBase.AdjustLocationTop(topAdjustment)
        _fractionHypotenuse.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

#Region " Color "

    ''' <summary>
    ''' Only the labels are recolored. The lines keep the color set by RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)
        ' Assign color property
        Me.Color = color
        ' Show color of elements
        _fractionHeight.SetColor(color)
        _fractionBase.SetColor(color)
        _fractionHypotenuse.SetColor(color)
    End Sub

#End Region

#Region " Draw "

    ''' <summary>
    ''' Lines are drawn before labels so label text paints over any line it overlaps.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Draw lines
        _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)
        ' Draw fractions
        _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing these lines and labels. Replacing them with
    ''' clones lets the copy be moved, recolored or given new values without changing the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' Copy values
        Dim shapeCopy As ShapeTriangleRightFlip = CType(Me.MemberwiseClone, ShapeTriangleRightFlip)
        ' Copy components of fixed-value objects
        shapeCopy._lineBase = CType(_lineBase.Clone(), XLine)
        shapeCopy._lineSide = CType(_lineSide.Clone(), XLine)
        shapeCopy._lineHypotenuse = CType(_lineHypotenuse.Clone(), XLine)
        ' Copy components of fraction objects
        shapeCopy._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
        shapeCopy._fractionBase = CType(_fractionBase.Clone(), XFractionLabel)
        shapeCopy._fractionHypotenuse = CType(_fractionHypotenuse.Clone(), XFractionLabel)

        ' Return copy
        Return shapeCopy
    End Function

#End Region

End Class
End Namespace
