' Draws an L-shaped figure: a rectangle with a rectangular notch removed from its bottom-left
' corner. Four measurement labels show the full width, full height, notch width and notch height.
' SetValues turns the value set into pixel sizes and label values, and the perimeter and area
' answers are later read back from the labels' text rather than from the value set. The caller
' runs SetValues, then RefreshStructureFormat and CalculateDimensions so the labels know their
' sizes, then SetLocationLeft and SetLocationTop, then Draw. AdjustLocationLeft and
' AdjustLocationTop shift every part by an offset, and Clone gives the copy its own lines and
' labels.
#Region " SHAPE LB "

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Components

Namespace Geometry

    ''' <summary>
    ''' Represents an L-shape.
    ''' </summary>
    Public Class ShapeLB
        Inherits Shape

#Region "Variables"

        ''' <summary>
        ''' Labels for the full width (centred along the top edge), full height (inside the right
        ''' edge), notch height and notch width. Their text holds the values that AcquirePerimeter
        ''' and AcquireArea read back.
        ''' </summary>
        Private _fractionWidth As New XFractionLabel
        Private _fractionHeight As New XFractionLabel
        Private _fractionCutHeight As New XFractionLabel
        Private _fractionCutWidth As New XFractionLabel
        ''' <summary>
        ''' Six outline segments: the left edge runs only down to the notch, the bottom edge starts
        ''' where the notch ends, and the two cut lines trace the notch's inner corner.
        ''' </summary>
        Private _lineLeft As New XLine
        Private _lineRight As New XLine
        Private _lineTop As New XLine
        Private _lineBottom As New XLine
        Private _lineCutVert As New XLine
        Private _lineCutHoriz As New XLine
        ''' <summary>
        ''' Left line length
        ''' </summary>
        Private _lengthLeft As Integer
        ''' <summary>
        ''' CutVert length.
        ''' </summary>
        Private _lengthCutVertical As Integer
        ''' <summary>
        ''' CutHoriz length.
        ''' </summary>
        Private _lengthCutHorizontal As Integer

#End Region

#Region "Constructors"

        Public Sub New()
            MyBase.New()
            Name = "shapeLB"
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Updates all measurement values.
        ''' </summary>
        ''' <param name="valueSet">Value set containing new values.</param>
        Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)

            ' A missing value set is rejected before any field changes, so the shape keeps its
            ' previous values.
            If valueSet Is Nothing Then
                Throw New System.ArgumentNullException(NameOf(valueSet))
            End If

            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            FractionalValues = valueSet.FractionalValues
            ' Notch sizes are fractions of the outline: CutVertical scales Height and
            ' CutHorizontal scales Width, and the results are held as whole pixels in Integer
            ' fields. With Width 200, Height 150, CutHorizontal 0.4 and CutVertical 0.5, the notch
            ' is 80 wide and 75 tall, leaving a left edge of 150 - 75 = 75.
            _lengthCutVertical = Height * valueSet.CutVertical
            _lengthCutHorizontal = Width * valueSet.CutHorizontal
            ' Left-edge length is the part of the height above the notch; SetLocationTop uses it
            ' for the left line, both cut lines and the two notch labels.
            _lengthLeft = Height - _lengthCutVertical
            Dim decAdjustment As Decimal = valueSet.ValuesAdjustment
            ' Numbered slots map 1 to width, 2 to height, 3 to notch width and 4 to notch height;
            ' they are passed to the labels unchanged in every mode.
            Dim intNumeratorWidth As Integer = valueSet.Numerator1
            Dim intNumeratorHeight As Integer = valueSet.Numerator2
            Dim intNumeratorCutWidth As Integer = valueSet.Numerator3
            Dim intNumeratorCutHeight As Integer = valueSet.Numerator4
            Dim intDenominatorWidth As Integer = valueSet.Denominator1
            Dim intDenominatorHeight As Integer = valueSet.Denominator2
            Dim intDenominatorCutWidth As Integer = valueSet.Denominator3
            Dim intDenominatorCutHeight As Integer = valueSet.Denominator4

            ' ValuesAdjustment converts pixel sizes into the values shown on the labels, so the
            ' drawn size and the printed measurement differ. With an adjustment of 0.05, a width
            ' of 200 pixels is labelled 10 and a notch 80 pixels wide is labelled 4.
            Dim decAdjustedWidth As Decimal = Width * decAdjustment
            Dim decAdjustedHeight As Decimal = Height * decAdjustment
            Dim decAdjustedCutHorizontal As Decimal = _lengthCutHorizontal * decAdjustment
            Dim decAdjustedCutVertical As Decimal = _lengthCutVertical * decAdjustment

            'Set cardinal values.
            Dim decCardinalsWidth, decCardinalsHeight, decCardinalCutWidth, decCardinalCutHeight As Decimal

            ' None and Common round each shown value to a whole number with CInt, where halves go
            ' to the even neighbour, so 2.5 becomes 2. Decimals keeps the exact product. In Common
            ' the fractional part comes only from the numerators and denominators. If
            ' FractionalValues holds none of these three values, all four cardinals stay 0.
            Select Case FractionalValues

                Case PerimeterAreaFractionalEnumeration.None

                    decCardinalsWidth = CInt(decAdjustedWidth)
                    decCardinalsHeight = CInt(decAdjustedHeight)
                    decCardinalCutWidth = CInt(decAdjustedCutHorizontal)
                    decCardinalCutHeight = CInt(decAdjustedCutVertical)

                Case PerimeterAreaFractionalEnumeration.Decimals

                    decCardinalsWidth = decAdjustedWidth
                    decCardinalsHeight = decAdjustedHeight
                    decCardinalCutWidth = decAdjustedCutHorizontal
                    decCardinalCutHeight = decAdjustedCutVertical

                Case PerimeterAreaFractionalEnumeration.Common

                    decCardinalsWidth = CInt(decAdjustedWidth)
                    decCardinalsHeight = CInt(decAdjustedHeight)
                    decCardinalCutWidth = CInt(decAdjustedCutHorizontal)
                    decCardinalCutHeight = CInt(decAdjustedCutVertical)

            End Select

            ' Each label receives numerator, denominator and cardinal in that order. The perimeter
            ' and area methods later read these back from each label's CardinalNumber, Numerator
            ' and Denominator text.
            _fractionWidth.SetValuesForShapes(intNumeratorWidth, intDenominatorWidth, decCardinalsWidth)
            _fractionHeight.SetValuesForShapes(intNumeratorHeight, intDenominatorHeight, decCardinalsHeight)
            _fractionCutWidth.SetValuesForShapes(intNumeratorCutWidth, intDenominatorCutWidth, decCardinalCutWidth)
            _fractionCutHeight.SetValuesForShapes(intNumeratorCutHeight, intDenominatorCutHeight, decCardinalCutHeight)

        End Sub

        ''' <summary>
        ''' Sets the measurement unit for all measurements.
        ''' </summary>
        ''' <param name="measurementUnit">Measurement unit.</param>
        Public Overrides Sub SetMeasurementUnit(measurementUnit As String)

            ' Only the unit text is set here; the label sizes used for placement come from
            ' CalculateDimensions.
            _fractionWidth.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
            _fractionCutWidth.Unit.Text = measurementUnit
            _fractionCutHeight.Unit.Text = measurementUnit

        End Sub

        ''' <summary>
        ''' Returns the perimeter as a fraction.
        ''' </summary>
        ''' <returns>Perimeter (solution) as a fraction.</returns>
        Public Overrides Function AcquirePerimeter() As XFractionLabel

            'Set cardinal values.
            Dim intNumerator, intDenominator As Long
            Dim decCardinals As Decimal

            ' The notch does not change the perimeter, because its two inner edges replace exactly
            ' the lengths cut from the outer edges. The L therefore has its bounding rectangle's
            ' perimeter, 2 × (width + height), and only the width and height labels are needed.
            Select Case FractionalValues

                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals

                    ' In None and Decimals the label text is converted to Decimal under
                    ' current-culture rules, and the numerator and denominator stay 0, so the
                    ' result has no fractional part. A width of 10 and a height of 7.5 give 35.
                    Dim decWidth As Decimal = _fractionWidth.CardinalNumber.Text
                    Dim decHeight As Decimal = _fractionHeight.CardinalNumber.Text
                    decCardinals = decHeight + decWidth + decHeight + decWidth

                Case PerimeterAreaFractionalEnumeration.Common

                    'Get fractions.
                    Dim intCardinal As Integer = _fractionWidth.CardinalNumber.Text
                    ' Common rebuilds each side as a Fraction from its three text parts and takes
                    ' the normalized numerator, denominator and whole part. For example, sides of
                    ' 2 1/4 and 3 1/2 give a perimeter of 11 1/2.
                    Dim intTempNumerator As Integer = _fractionWidth.Numerator.Text
                    Dim intTempDenominator As Integer = _fractionWidth.Denominator.Text
                    Dim fracWidth As New Fraction(intTempNumerator, intTempDenominator, intCardinal)

                    intCardinal = _fractionHeight.CardinalNumber.Text
                    intTempNumerator = _fractionHeight.Numerator.Text
                    intTempDenominator = _fractionHeight.Denominator.Text
                    Dim fracHeight As New Fraction(intTempNumerator, intTempDenominator, intCardinal)

                    Dim fracPerimeter As Fraction = fracHeight + fracWidth + fracHeight + fracWidth
                    fracPerimeter.Normalize(True)

                    intNumerator = fracPerimeter.Numerator
                    intDenominator = fracPerimeter.Denominator
                    decCardinals = fracPerimeter.CardinalNumber

            End Select

            ' The new label is filled with values only and returned without any call to Update,
            ' CalculateDimensions or a location method.
            Dim labelPerimeter As New XFractionLabel
            labelPerimeter.SetValuesForShapes(intNumerator, intDenominator, decCardinals)
            Return labelPerimeter

        End Function

        ''' <summary>
        ''' Returns the area of the shape as a fraction.
        ''' </summary>
        ''' <returns>Area (solution) as a fraction.</returns>
        Public Overrides Function AcquireArea() As XFractionLabel

            'Set cardinal values.
            Dim intNumerator, intDenominator As Long
            Dim intNumeratorWidth, intNumeratorHeight, intDenominatorWidth, intDenominatorHeight As Integer
            Dim intNumeratorCutWidth, intNumeratorCutHeight As Integer
            Dim intDenominatorCutWidth, intDenominatorCutHeight As Integer
            Dim decCardinals As Decimal

            ' Area is the bounding rectangle minus the notch: width × height - notch width × notch
            ' height. A width of 10, a height of 8 and a 4 by 3 notch give 80 - 12 = 68.
            Select Case FractionalValues

                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals

                    ' The decimal path converts the four label texts under current-culture rules
                    ' and returns no fractional part.
                    Dim decWidth As Decimal = _fractionWidth.CardinalNumber.Text
                    Dim decHeight As Decimal = _fractionHeight.CardinalNumber.Text
                    Dim decCutWidth As Decimal = _fractionCutWidth.CardinalNumber.Text
                    Dim decCutHeight As Decimal = _fractionCutHeight.CardinalNumber.Text
                    decCardinals = (decWidth * decHeight) - (decCutWidth * decCutHeight)

                Case PerimeterAreaFractionalEnumeration.Common

                    'Get fraction for width.
                    Dim intCardinals As Integer = _fractionWidth.CardinalNumber.Text
                    ' Common builds four Fractions from each label's cardinal, numerator and
                    ' denominator text, reusing intCardinals for each one.
                    intNumeratorWidth = _fractionWidth.Numerator.Text
                    intDenominatorWidth = _fractionWidth.Denominator.Text
                    Dim fracWidth As New Fraction(intNumeratorWidth, intDenominatorWidth, intCardinals)

                    'Get fraction for height.
                    intCardinals = _fractionHeight.CardinalNumber.Text
                    intNumeratorHeight = _fractionHeight.Numerator.Text
                    intDenominatorHeight = _fractionHeight.Denominator.Text
                    Dim fracHeight As New Fraction(intNumeratorHeight, intDenominatorHeight, intCardinals)

                    'Get fraction for cut width.
                    intCardinals = _fractionCutWidth.CardinalNumber.Text
                    intNumeratorCutWidth = _fractionCutWidth.Numerator.Text
                    intDenominatorCutWidth = _fractionCutWidth.Denominator.Text
                    Dim fracCutWidth As New Fraction(intNumeratorCutWidth, intDenominatorCutWidth, intCardinals)

                    'Get fraction for cut height.
                    intCardinals = _fractionCutHeight.CardinalNumber.Text
                    intNumeratorCutHeight = _fractionCutHeight.Numerator.Text
                    intDenominatorCutHeight = _fractionCutHeight.Denominator.Text
                    Dim fracCutHeight As New Fraction(intNumeratorCutHeight, intDenominatorCutHeight, intCardinals)

                    'Get area.

                    'Get the cut area.
                    Dim fracAreaCut As Fraction = fracCutWidth * fracCutHeight
                    ' Both products are normalized before the subtraction. A 2 1/2 by 2 outline
                    ' minus a 1/2 by 1 notch gives 5 - 1/2 = 4 1/2.
                    fracAreaCut.Normalize(True)

                    'Get the reference area.
                    Dim fracAreaReference As Fraction = fracWidth * fracHeight
                    fracAreaReference.Normalize(True)

                    'Get the resultant area.
                    Dim fracAreaResult As Fraction = fracAreaReference - fracAreaCut
                    fracAreaResult.Normalize(True)

                    ' Only the normalized difference is returned, as numerator, denominator and
                    ' whole part.
                    intNumerator = fracAreaResult.Numerator
                    intDenominator = fracAreaResult.Denominator
                    decCardinals = fracAreaResult.CardinalNumber

            End Select

            ' Returned with values only, like the perimeter label.
            Dim labelPerimeter As New XFractionLabel
            labelPerimeter.SetValuesForShapes(intNumerator, intDenominator, decCardinals)
            Return labelPerimeter

        End Function

        ''' <summary>
        ''' Refreshes the structure based on new formatting.
        ''' </summary>
        ''' <param name="font">Font.</param>
        ''' <param name="reducedFont">Reduced font.</param>
        ''' <param name="color">Base line color.</param>
        ''' <param name="keyColor">Key color.</param>
        ''' <param name="lineColor">Line color.</param>
        Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)

            ' Outline lines take lineColor while the labels take the base color and key color, so
            ' lines and measurements can be coloured separately; the fonts go only to the labels.
            Me.LineColor = lineColor
            Me.Color = color
            _lineLeft.Color = lineColor
            _lineRight.Color = lineColor
            _lineTop.Color = lineColor
            _lineBottom.Color = lineColor
            _lineCutVert.Color = lineColor
            _lineCutHoriz.Color = lineColor
            _fractionWidth.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
            _fractionCutWidth.Update(font, reducedFont, color, keyColor)
            _fractionCutHeight.Update(font, reducedFont, color, keyColor)

        End Sub

        ''' <summary>
        ''' Calculates dimensions.
        ''' </summary>
        ''' <remarks>
        ''' Needed before alignment.
        ''' </remarks>
        Public Overrides Sub CalculateDimensions()

            ' Label sizes have to be known before SetLocationLeft and SetLocationTop, which
            ' subtract label widths and heights to place them; calling those first would place
            ' labels using stale sizes.
            _fractionWidth.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            _fractionCutWidth.CalculateDimensions()
            _fractionCutHeight.CalculateDimensions()
            ' The outer size is just the outline; the labels are not added to it.
            CalculateWidth()
            CalculateHeight()

        End Sub

        ''' <summary>
        ''' Calculates the width.
        ''' </summary>
        Private Sub CalculateWidth()

            OuterWidth = Width

        End Sub

        ''' <summary>
        ''' Calculates the height.
        ''' </summary>
        Private Sub CalculateHeight()

            OuterHeight = Height

        End Sub

        ''' <summary>
        ''' Sets the left position of all icon components and their measurements.
        ''' </summary>
        ''' <param name="left">Leftmost position of the icon.</param>
        Public Overrides Sub SetLocationLeft(left As Integer)

            ' Positions are absolute, with each x taken from left plus Width or the notch width,
            ' so SetValues has to run first. The left edge and the left end of the cut-horizontal
            ' line share x = left, while the bottom edge starts where the notch ends.
            Me.Left = left
            _lineLeft.X1 = left
            _lineLeft.X2 = left
            _lineRight.X1 = left + Width
            _lineRight.X2 = left + Width
            _lineTop.X1 = left
            _lineTop.X2 = left + Width
            _lineBottom.X1 = left + _lengthCutHorizontal
            _lineBottom.X2 = left + Width
            _lineCutVert.X1 = left + _lengthCutHorizontal
            _lineCutVert.X2 = left + _lengthCutHorizontal
            _lineCutHoriz.X1 = left
            _lineCutHoriz.X2 = left + _lengthCutHorizontal
            ' The height label sits just inside the right edge, and the width label is centred on
            ' the full width. The notch-height label ends at the cut-vertical line, and the
            ' notch-width label is centred over the notch span. Integer division rounds each
            ' centre down; Width 200 and a label 30 wide give left + 100 - 15.
            _fractionHeight.SetHorizontalLeft(left + Width - _fractionHeight.Width)
            _fractionWidth.SetHorizontalLeft(left + (Width \ 2) - (_fractionWidth.Width \ 2))
            _fractionCutHeight.SetHorizontalLeft(left + _lengthCutHorizontal - _fractionCutHeight.Width)
            _fractionCutWidth.SetHorizontalLeft(left + (_lengthCutHorizontal \ 2) - (_fractionCutWidth.Width \ 2))

        End Sub

        ''' <summary>
        ''' Sets the top position of all icon components and their measurements.
        ''' </summary>
        ''' <param name="top">Topmost position of the icon.</param>
        Public Overrides Sub SetLocationTop(top As Integer)

            ' The left edge and the cut-vertical line meet at top + left-edge length, where the
            ' cut-horizontal line runs, while the right and bottom edges span the full height.
            ' Height 150 with a notch 75 tall puts the notch's top at top + 75.
            Me.Top = top
            _lineLeft.Y1 = top
            _lineLeft.Y2 = top + _lengthLeft
            _lineRight.Y1 = top
            _lineRight.Y2 = top + Height
            _lineTop.Y1 = top
            _lineTop.Y2 = top
            _lineBottom.Y1 = top + Height
            _lineBottom.Y2 = top + Height
            _lineCutVert.Y1 = top + _lengthLeft
            _lineCutVert.Y2 = top + Height
            _lineCutHoriz.Y1 = top + _lengthLeft
            _lineCutHoriz.Y2 = top + _lengthLeft
            ' The height label is centred on the full height, and the width label sits on the top
            ' edge. The notch-height label is centred on the notch's vertical span, and the
            ' notch-width label sits just above the cut-horizontal line.
            _fractionHeight.SetLocationTop(top + (Height \ 2) - (_fractionHeight.Height \ 2))
            _fractionWidth.SetLocationTop(top)
            _fractionCutHeight.SetLocationTop(top + _lengthLeft + (_lengthCutVertical \ 2) - (_fractionCutHeight.Height \ 2))
            _fractionCutWidth.SetLocationTop(top + _lengthLeft - _fractionCutWidth.Height)

        End Sub

        ''' <summary>
        ''' Adjust the left position of all icon components and their measurements. Can accept only increments.
        ''' </summary>
        ''' <param name="leftAdjustment">Increment to be applied to the leftmost position.</param>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

            ' Shifts the stored left and every part by the same offset without recalculating from
            ' Width or the notch, so the layout from SetLocationLeft is kept.
            Left += leftAdjustment
            _lineLeft.AdjustLocationLeft(leftAdjustment)
            _lineRight.AdjustLocationLeft(leftAdjustment)
            _lineTop.AdjustLocationLeft(leftAdjustment)
            _lineBottom.AdjustLocationLeft(leftAdjustment)
            _lineCutVert.AdjustLocationLeft(leftAdjustment)
            _lineCutHoriz.AdjustLocationLeft(leftAdjustment)
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionWidth.AdjustLocationLeft(leftAdjustment)
            _fractionCutHeight.AdjustLocationLeft(leftAdjustment)
            _fractionCutWidth.AdjustLocationLeft(leftAdjustment)

        End Sub

        ''' <summary>
        ''' Adjust the top position of all icon components and their measurements. Can accept only increments.
        ''' </summary>
        ''' <param name="topAdjustment">Increment to be applied to the topmost position.</param>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

            ' Same shift vertically; every line and label moves together, so they stay aligned.
            Top += topAdjustment
            _lineLeft.AdjustLocationTop(topAdjustment)
            _lineRight.AdjustLocationTop(topAdjustment)
            _lineTop.AdjustLocationTop(topAdjustment)
            _lineBottom.AdjustLocationTop(topAdjustment)
            _lineCutVert.AdjustLocationTop(topAdjustment)
            _lineCutHoriz.AdjustLocationTop(topAdjustment)
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionWidth.AdjustLocationTop(topAdjustment)
            _fractionCutHeight.AdjustLocationTop(topAdjustment)
            _fractionCutWidth.AdjustLocationTop(topAdjustment)

        End Sub

        ''' <summary>
        ''' Set the color to apply to the measurements. 
        ''' </summary>
        ''' <param name="color">Color for measurements.</param>
        Public Overrides Sub SetColor(color As Color)

            ' Only the measurement labels change colour; the outline lines keep the colour set by
            ' RefreshStructureFormat.
            Me.Color = color
            _fractionHeight.SetColor(color)
            _fractionWidth.SetColor(color)
            _fractionCutHeight.SetColor(color)
            _fractionCutWidth.SetColor(color)

        End Sub

        ''' <summary>
        ''' Draws the icon components.
        ''' </summary>
        ''' <param name="graphics">Graphics.</param>
        ''' <param name="offsetLeft">Left offset.</param>
        ''' <param name="offsetTop">Right offset.</param>
        ''' <param name="zoom">Zoom level.</param>
        ''' <param name="myStringFormat">String format.</param>
        ''' <param name="drawKey">True to draw key, false otherwise.</param>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ' Lines are drawn first and labels after, so labels paint over any line they overlap;
            ' all parts use the same offset and zoom.
            _lineLeft.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineRight.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineBottom.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineCutVert.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineCutHoriz.Draw(graphics, offsetLeft, offsetTop, zoom)
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionCutHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionCutWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub

#Region "ICloneable"

        ''' <summary>
        ''' Creates and returns a copy of this instance.
        ''' </summary>
        ''' <returns>Object.</returns>
        Public Overrides Function Clone() As Object

            ' MemberwiseClone copies the notch lengths and inherited fields. Each line and label
            ' is then cloned, so the copy gets its own line and label objects instead of sharing
            ' them.
            Dim item As ShapeLB = DirectCast(MyBase.MemberwiseClone(), ShapeLB)
            item._lineLeft = DirectCast(_lineLeft.Clone(), XLine)
            item._lineRight = DirectCast(_lineRight.Clone(), XLine)
            item._lineTop = DirectCast(_lineTop.Clone(), XLine)
            item._lineBottom = DirectCast(_lineBottom.Clone(), XLine)
            item._lineCutVert = DirectCast(_lineCutVert.Clone(), XLine)
            item._lineCutHoriz = DirectCast(_lineCutHoriz.Clone(), XLine)
            item._fractionHeight = DirectCast(_fractionHeight.Clone(), XFractionLabel)
            item._fractionWidth = DirectCast(_fractionWidth.Clone(), XFractionLabel)
            item._fractionCutHeight = DirectCast(_fractionCutHeight.Clone(), XFractionLabel)
            item._fractionCutWidth = DirectCast(_fractionCutWidth.Clone(), XFractionLabel)
            Return item

        End Function

#End Region

#End Region

    End Class

End Namespace

#End Region
