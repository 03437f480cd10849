' Draws and measures a rectangle with a rectangular notch cut from its top-right corner, and
' labels its outer width, its outer height and the notch's two sides with fraction labels.
' SetValues derives the notch's pixel sizes and the label values from a PerimeterAreaValueSet.
' AcquirePerimeter and AcquireArea then parse those label texts back, so they rely on SetValues
' having run. Layout runs CalculateDimensions, then SetLocationLeft and SetLocationTop, which
' place six lines and four labels from the stored lengths. AdjustLocationLeft and
' AdjustLocationTop shift all of them by a delta, and Draw paints the lines before the labels.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Geometry
Public Class ShapeLA
    Inherits Shape

    ''' <summary>
    ''' The four labels show the outer width, the outer height, the notch's vertical depth and the
    ''' notch's horizontal width. Their text is also the only input that AcquirePerimeter and
    ''' AcquireArea read.
    ''' </summary>
    Private _fractionWidth As New XFractionLabel
    Private _fractionHeight As New XFractionLabel
    Private _fractionCutHeight As New XFractionLabel
    Private _fractionCutWidth As New XFractionLabel

    ''' <summary>
    ''' The left and bottom lines span the full height and width. The top line stops at _lengthTop,
    ''' where the cut vertical line drops to the notch depth. The cut horizontal line then runs from
    ''' there to the right edge, and the right line starts at the notch depth.
    ''' </summary>
    Private _lineLeft As New XLine
    Private _lineRight As New XLine
    Private _lineTop As New XLine
    Private _lineBottom As New XLine
    Private _lineCutVert As New XLine
    Private _lineCutHoriz As New XLine

    ''' <summary>
    ''' These pixel lengths are set in SetValues and used by SetLocationLeft and SetLocationTop.
    ''' _lengthTop is the part of the top edge left of the notch, so it plus _lengthCutHorizontal
    ''' always equals Width.
    ''' </summary>
    Private _lengthTop As Int32
    Private _lengthCutVertical As Int32
    Private _lengthCutHorizontal As Int32

    Public Sub New()
        Name = "shapeLA"
    End Sub

#Region " ShapeSpecific Methods "
    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight

        FractionalValues = valueSet.FractionalValues

        ' CutVertical and CutHorizontal are multipliers of the outer size, rounded by CInt to the
        ' nearest integer with ties to even. For example, Height 100 with CutVertical 0.4 gives
        ' 40, and Width 150 with CutHorizontal 0.3 gives 45, which leaves _lengthTop at 105.
        _lengthCutVertical = CInt(Height * valueSet.CutVertical)
        _lengthCutHorizontal = CInt(Width * valueSet.CutHorizontal)
        _lengthTop = Width - _lengthCutHorizontal

        Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
        ' Numerator and Denominator 1 to 4 pair in order with the width, height, cut-width and
        ' cut-height labels, and do not depend on the scaled whole parts.
        Dim width1Numerator As Int32 = valueSet.Numerator1
        Dim height1Numerator As Int32 = valueSet.Numerator2
        Dim cutWidthNumerator As Int32 = valueSet.Numerator3
        Dim cutHeightNumerator As Int32 = valueSet.Numerator4
        Dim width1Denominator As Int32 = valueSet.Denominator1
        Dim height1Denominator As Int32 = valueSet.Denominator2
        Dim cutWidthDenominator As Int32 = valueSet.Denominator3
        Dim cutHeightDenominator As Int32 = valueSet.Denominator4

        ' Displayed values are pixel lengths scaled by ValuesAdjustment. For example, Width 150
        ' with an adjustment of 0.1 shows 15.
        Dim width1Adjusted As Decimal = Me.Width * valuesAdjustment
        Dim height1Adjusted As Decimal = Me.Height * valuesAdjustment
        Dim cutWidthAdjusted As Decimal = _lengthCutHorizontal * valuesAdjustment
        Dim cutHeightAdjusted As Decimal = _lengthCutVertical * valuesAdjustment

        Dim fractionWidthWidth1 As Decimal
        Dim fractionHeightHeight1 As Decimal
        Dim fractionHeightCutWidth As Decimal
        Dim fractionHeightCutHeight As Decimal

        ' None and Common round to whole numbers because the Common branches of AcquirePerimeter
        ' and AcquireArea parse each label's whole part as Int32. Decimals keeps the scaled value
        ' unrounded. Any other enum value leaves all four at zero.
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                fractionWidthWidth1 = CInt(width1Adjusted)
                fractionHeightHeight1 = CInt(height1Adjusted)
                fractionHeightCutWidth = CInt(cutWidthAdjusted)
                fractionHeightCutHeight = CInt(cutHeightAdjusted)
            Case PerimeterAreaFractionalEnumeration.Decimals
                fractionWidthWidth1 = width1Adjusted
                fractionHeightHeight1 = height1Adjusted
                fractionHeightCutWidth = cutWidthAdjusted
                fractionHeightCutHeight = cutHeightAdjusted
            Case PerimeterAreaFractionalEnumeration.Common
                fractionWidthWidth1 = CInt(width1Adjusted)
                fractionHeightHeight1 = CInt(height1Adjusted)
                fractionHeightCutWidth = CInt(cutWidthAdjusted)
                fractionHeightCutHeight = CInt(cutHeightAdjusted)
        End Select

        ' set values 
        _fractionWidth.SetValuesForShapes(width1Numerator, width1Denominator, fractionWidthWidth1)
        _fractionHeight.SetValuesForShapes(height1Numerator, height1Denominator, fractionHeightHeight1)
        _fractionCutWidth.SetValuesForShapes(cutWidthNumerator, cutWidthDenominator, fractionHeightCutWidth)
        _fractionCutHeight.SetValuesForShapes(cutHeightNumerator, cutHeightDenominator, fractionHeightCutHeight)

    End Sub
    ''' <summary>
    ''' All four labels get the same unit text.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        _fractionWidth.Unit.Text = measurementUnit
        _fractionHeight.Unit.Text = measurementUnit
        _fractionCutWidth.Unit.Text = measurementUnit
        _fractionCutHeight.Unit.Text = measurementUnit
    End Sub
    ''' <summary>
    ''' The notch's two inner edges add up to the top and right segments it removes, so the outline
    ''' length is 2W + 2H whatever the cut size. For example, labels of 12 and 8 give 40. In None
    ''' and Decimals, the numerator and denominator stay 0 and only the whole value is set. Any
    ''' other mode returns all zeros.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As XFractionLabel
        Dim newNumerator As Int64, newDenominator As Int64
        Dim calculatedLength As Decimal

        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim vRefWidth, vRefHeight As Decimal
                ' CType from String parses with the current culture, and label text that is not a
                ' number raises InvalidCastException.
                vRefWidth = CType(Me._fractionWidth.CardinalNumber.Text, Decimal)
                vRefHeight = CType(Me._fractionHeight.CardinalNumber.Text, Decimal)
                calculatedLength = vRefHeight + vRefWidth + vRefHeight + vRefWidth
            Case PerimeterAreaFractionalEnumeration.Common
                Dim vRefWidth, vRefNumerator, vRefDenominator As Int32
                Dim fractionWidth As Fraction, fractionHeight As Fraction

                ' get width & assign to fraction along with numerator & denominator 
                vRefWidth = CType(Me._fractionWidth.CardinalNumber.Text, Int32)
                vRefNumerator = CType(Me._fractionWidth.Numerator.Text, Int32)
                vRefDenominator = CType(Me._fractionWidth.Denominator.Text, Int32)
                ' Fraction takes the numerator, the denominator and then the whole part.
                fractionWidth = New Fraction(vRefNumerator, vRefDenominator, vRefWidth)
                ' get height in same way 
                vRefWidth = CType(Me._fractionHeight.CardinalNumber.Text, Int32)
                ' vRefWidth is reused here to hold the height label's whole part.
                vRefNumerator = CType(Me._fractionHeight.Numerator.Text, Int32)
                vRefDenominator = CType(Me._fractionHeight.Denominator.Text, Int32)
                fractionHeight = New Fraction(vRefNumerator, vRefDenominator, vRefWidth)

                ' now perform arithmetic
                Dim perimeterFraction As Fraction = fractionHeight + fractionWidth + fractionHeight + fractionWidth
                ' cancel out the common factors :
                perimeterFraction.Normalize(True)
                ' pass to local vars which will be used for creating result 
                newNumerator = perimeterFraction.Numerator
                newDenominator = perimeterFraction.Denominator
                ' The whole part goes into calculatedLength, and the numerator and denominator
                ' carry the reduced remainder, matching how the labels were read.
                calculatedLength = CDec(perimeterFraction.CardinalNumber)

        End Select

        ' create result & return to caller 
        Dim result As New XFractionLabel
        ' The result is a new label carrying only these three values, with no unit, font or
        ' position set here.
        result.SetValuesForShapes(newNumerator, newDenominator, calculatedLength)
        Return result

    End Function
    ''' <summary>
    ''' The area is the full rectangle minus the notch rectangle. For example, 12 by 8 with a 4 by 3
    ''' notch gives 96 − 12 = 84. As in AcquirePerimeter, None and Decimals leave the numerator and
    ''' denominator at 0.
    ''' </summary>
    Public Overrides Function AcquireArea() As XFractionLabel
        Dim newNumerator As Int64, newDenominator As Int64
        Dim calculatedLength As Decimal

        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim vRefWidth, vRefHeight, vCutHeight, vCutWidth As Decimal
                vRefWidth = CType(Me._fractionWidth.CardinalNumber.Text, Decimal)
                vRefHeight = CType(Me._fractionHeight.CardinalNumber.Text, Decimal)
                vCutWidth = CType(Me._fractionCutWidth.CardinalNumber.Text, Decimal)
                vCutHeight = CType(Me._fractionCutHeight.CardinalNumber.Text, Decimal)
                ' Label values are used instead of pixel lengths, so the result reflects the
                ' rounding done in SetValues and matches what is shown.
                calculatedLength = vRefWidth * vRefHeight - (vCutWidth * vCutHeight)
            Case PerimeterAreaFractionalEnumeration.Common
                Dim vRefWidth, vRefNumerator, vRefDenominator As Int32
                Dim fractionWidth1, fractionHeight1, fractionCutWidth, fractionCutHeight As Fraction
                Dim areaSubtracted As Fraction

                ' get width & assign to fraction along with numerator & denominator 
                vRefWidth = CType(Me._fractionWidth.CardinalNumber.Text, Int32)
                vRefNumerator = CType(Me._fractionWidth.Numerator.Text, Int32)
                vRefDenominator = CType(Me._fractionWidth.Denominator.Text, Int32)
                fractionWidth1 = New Fraction(vRefNumerator, vRefDenominator, vRefWidth)

                ' get height in same way 
                vRefWidth = CType(Me._fractionHeight.CardinalNumber.Text, Int32)
                vRefNumerator = CType(Me._fractionHeight.Numerator.Text, Int32)
                vRefDenominator = CType(Me._fractionHeight.Denominator.Text, Int32)
                fractionHeight1 = New Fraction(vRefNumerator, vRefDenominator, vRefWidth)

                ' cut width 
                vRefWidth = CType(Me._fractionCutWidth.CardinalNumber.Text, Int32)
                vRefNumerator = CType(Me._fractionCutWidth.Numerator.Text, Int32)
                vRefDenominator = CType(Me._fractionCutWidth.Denominator.Text, Int32)
                fractionCutWidth = New Fraction(vRefNumerator, vRefDenominator, vRefWidth)

                ' cutheight 
                vRefWidth = CType(Me._fractionCutHeight.CardinalNumber.Text, Int32)
                vRefNumerator = CType(Me._fractionCutHeight.Numerator.Text, Int32)
                vRefDenominator = CType(Me._fractionCutHeight.Denominator.Text, Int32)
                fractionCutHeight = New Fraction(vRefNumerator, vRefDenominator, vRefWidth)

                ' now perform arithmetic
                Dim cutWXcutHeight As Fraction = fractionCutWidth * fractionCutHeight
                ' Each product is reduced before the subtraction, and the difference is reduced
                ' again before its parts are read.
                cutWXcutHeight.Normalize(True)
                Dim heightXwidth As Fraction = fractionWidth1 * fractionHeight1
                heightXwidth.Normalize(True)

                areaSubtracted = heightXwidth - cutWXcutHeight
                areaSubtracted.Normalize(True)

                ' pass to local vars which will be used for creating result 
                newNumerator = areaSubtracted.Numerator
                newDenominator = areaSubtracted.Denominator
                calculatedLength = CDec(areaSubtracted.CardinalNumber)

        End Select

        ' create result & return to caller 
        Dim result As New XFractionLabel
        result.SetValuesForShapes(newNumerator, newDenominator, calculatedLength)
        Return result

    End Function
    ''' <summary>
    ''' The six lines take lineColor, while the four labels take the fonts, color and keyColor.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        Me.LineColor = lineColor
        Me.Color = color
        Me._lineLeft.Color = lineColor
        Me._lineRight.Color = lineColor
        Me._lineTop.Color = lineColor
        Me._lineBottom.Color = lineColor
        Me._lineCutVert.Color = lineColor
        Me._lineCutHoriz.Color = lineColor
        Me._fractionWidth.Update(font, reducedFont, color, keyColor)
        Me._fractionHeight.Update(font, reducedFont, color, keyColor)
        Me._fractionCutWidth.Update(font, reducedFont, color, keyColor)
        Me._fractionCutHeight.Update(font, reducedFont, color, keyColor)
    End Sub
    ''' <summary>
    ''' Labels are measured first, and then the outer size is set. The outer size equals Width and
    ''' Height because every label is placed within the outline's bounding box.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Me._fractionWidth.CalculateDimensions()
        Me._fractionHeight.CalculateDimensions()
        Me._fractionCutWidth.CalculateDimensions()
        Me._fractionCutHeight.CalculateDimensions()

        Me.CalculateWidth()
        Me.CalculateHeight()

    End Sub
    Private Sub CalculateWidth()
        OuterWidth = Width  ' no outer
    End Sub
    Private Sub CalculateHeight()
        OuterHeight = Height
    End Sub
    ''' <summary>
    ''' Needs Width and _lengthTop from SetValues. Label centring uses each label's Width at call
    ''' time, so labels should already be measured.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        Me._lineLeft.X1 = left
        Me._lineLeft.X2 = left
        Me._lineRight.X1 = left + Me.Width
        Me._lineRight.X2 = left + Me.Width
        Me._lineTop.X1 = left
        Me._lineTop.X2 = left + _lengthTop
        Me._lineBottom.X1 = left
        Me._lineBottom.X2 = left + Me.Width
        Me._lineCutVert.X1 = left + _lengthTop
        Me._lineCutVert.X2 = left + _lengthTop
        Me._lineCutHoriz.X1 = left + _lengthTop
        Me._lineCutHoriz.X2 = left + Me.Width
        Me._fractionHeight.SetHorizontalLeft(left + 2)
        ' Centres the width label on the full width. For example, left 10, Width 150 and a label
        ' 30 wide give 10 + 75 − 15 = 70.
        Me._fractionWidth.SetHorizontalLeft(left + Me.Width \ 2 - Me._fractionWidth.Width \ 2)
        ' Places the cut-height label 2 pixels right of the notch's vertical edge, inside the
        ' notch area.
        Me._fractionCutHeight.SetHorizontalLeft(left + _lengthTop + 2)
        ' Centres the cut-width label over the notch span. For example, left 10, _lengthTop 105, a
        ' cut of 45 and a label 20 wide give 10 + 105 + 22 − 10 = 127.
        Me._fractionCutWidth.SetHorizontalLeft(left + _lengthTop + _lengthCutHorizontal \ 2 - _
                                               Me._fractionCutWidth.Width \ 2)
    End Sub
    ''' <summary>
    ''' Needs Height and _lengthCutVertical from SetValues. The right line starts at the notch
    ''' depth, not at the top.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Me._lineLeft.Y1 = top
        Me._lineLeft.Y2 = top + Me.Height
        Me._lineRight.Y1 = top + _lengthCutVertical
        Me._lineRight.Y2 = top + Me.Height
        Me._lineTop.Y1 = top
        Me._lineTop.Y2 = top
        Me._lineBottom.Y1 = top + Me.Height
        Me._lineBottom.Y2 = top + Me.Height
        Me._lineCutVert.Y1 = top
        Me._lineCutVert.Y2 = top + _lengthCutVertical
        Me._lineCutHoriz.Y1 = top + _lengthCutVertical
        Me._lineCutHoriz.Y2 = top + _lengthCutVertical

        ' The height label is centred vertically. The width label's bottom sits on the bottom
        ' edge, so it lies just inside the outline.
        Me._fractionHeight.SetLocationTop(top + Me.Height \ 2 - Me._fractionHeight.Height \ 2)
        Me._fractionWidth.SetLocationTop(top + Me.Height - Me._fractionWidth.Height)
        ' Centres the cut-height label within the notch's depth.
        Me._fractionCutHeight.SetLocationTop(top + _lengthCutVertical \ 2 - Me._fractionCutHeight.Height \ 2)
        ' The cut-width label's top sits on the notch's horizontal edge, so the label hangs below
        ' that edge.
        Me._fractionCutWidth.SetLocationTop(top + _lengthCutVertical)

    End Sub
    ''' <summary>
    ''' Shifts every part by the same delta, which keeps the relative layout without reading the
    ''' stored lengths. SetLocationLeft instead recomputes every position from scratch.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me._lineLeft.AdjustLocationLeft(leftAdjustment)
        Me._lineRight.AdjustLocationLeft(leftAdjustment)
        Me._lineTop.AdjustLocationLeft(leftAdjustment)
        Me._lineBottom.AdjustLocationLeft(leftAdjustment)
        Me._lineCutVert.AdjustLocationLeft(leftAdjustment)
        Me._lineCutHoriz.AdjustLocationLeft(leftAdjustment)
        Me._fractionHeight.AdjustLocationLeft(leftAdjustment)
        Me._fractionWidth.AdjustLocationLeft(leftAdjustment)
        Me._fractionCutHeight.AdjustLocationLeft(leftAdjustment)
        Me._fractionCutWidth.AdjustLocationLeft(leftAdjustment)
    End Sub
    ''' <summary>
    ''' Shifts every part vertically by the same delta, which keeps the relative layout.
    ''' SetLocationTop instead recomputes every position.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Me._lineLeft.AdjustLocationTop(topAdjustment)
        Me._lineRight.AdjustLocationTop(topAdjustment)
        Me._lineTop.AdjustLocationTop(topAdjustment)
        Me._lineBottom.AdjustLocationTop(topAdjustment)
        Me._lineCutVert.AdjustLocationTop(topAdjustment)
        Me._lineCutHoriz.AdjustLocationTop(topAdjustment)
        Me._fractionHeight.AdjustLocationTop(topAdjustment)
        Me._fractionWidth.AdjustLocationTop(topAdjustment)
        Me._fractionCutHeight.AdjustLocationTop(topAdjustment)
        Me._fractionCutWidth.AdjustLocationTop(topAdjustment)
    End Sub
    ''' <summary>
    ''' Only the shape's Color and the four labels change here. The lines keep the color given in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)
        Me.Color = color
        Me._fractionHeight.SetColor(color)
        Me._fractionWidth.SetColor(color)
        Me._fractionCutHeight.SetColor(color)
        Me._fractionCutWidth.SetColor(color)
    End Sub
    ''' <summary>
    ''' Lines are drawn before labels, so any label overlapping a line paints over it. Every part
    ''' gets the same offsets and zoom.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                     ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Me._lineLeft.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineRight.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineBottom.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineCutVert.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineCutHoriz.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me._fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me._fractionCutHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me._fractionCutWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies the three Int32 lengths by value but shares the line and label
    ''' references. Replacing each with its own clone lets a copy be moved or recoloured without
    ''' touching the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' deep copy of class 
        Dim xs As ShapeLA = DirectCast(Me.MemberwiseClone(), ShapeLA)

        ' now do the items that contain a reference type 
        xs._lineLeft = DirectCast(Me._lineLeft.Clone(), XLine)
        xs._lineRight = DirectCast(Me._lineRight.Clone(), XLine)
        xs._lineTop = DirectCast(Me._lineTop.Clone(), XLine)
        xs._lineBottom = DirectCast(Me._lineBottom.Clone(), XLine)
        xs._lineCutVert = DirectCast(Me._lineCutVert.Clone(), XLine)
        xs._lineCutHoriz = DirectCast(Me._lineCutHoriz.Clone(), XLine)
        xs._fractionHeight = DirectCast(Me._fractionHeight.Clone(), XFractionLabel)
        xs._fractionWidth = DirectCast(Me._fractionWidth.Clone(), XFractionLabel)
        xs._fractionCutHeight = DirectCast(Me._fractionCutHeight.Clone(), XFractionLabel)
        xs._fractionCutWidth = DirectCast(Me._fractionCutWidth.Clone(), XFractionLabel)

        Return xs
    End Function

#End Region

End Class
End Namespace
