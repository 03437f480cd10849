' Models a rectangle with a rectangular notch cut down from the middle of its top edge, drawn as
' eight keyed lines and labelled with four fraction labels for overall width and height and for
' notch width and depth. SetValues turns a PerimeterAreaValueSet into pixel lengths held in the
' m_length fields and into the numbers shown on the labels. SetLocationLeft and SetLocationTop
' then place every line and label from those lengths, so SetValues has to run first.
' AcquirePerimeter and AcquireArea compute their results by parsing the numbers back out of the
' label text rather than from the pixel fields, so they match what is displayed. The adjust,
' format, colour and Draw methods loop over the Lines and Labels collections.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Geometry
Public Class ShapeUA
    Inherits Shape

    ''' <summary>
    ''' Pixel lengths of the two top-edge segments on either side of the notch; set in SetValues and
    ''' read by SetLocationLeft, they stay zero until SetValues runs.
    ''' </summary>
    Dim m_lengthTop1 As Integer
    Dim m_lengthTop2 As Integer
    ''' <summary>
    ''' Notch depth and notch width in pixels, derived in SetValues from the shape's pixel size;
    ''' they drive both line placement and the cutHeight and cutWidth label values.
    ''' </summary>
    Dim m_lengthCutVertical As Integer
    Dim m_lengthUCutHorizontal As Integer

    Public Sub New()
        ' Set Name
        Me.Name = "shapeUA"

        ' Add Lines
        Me.Lines.Clear()
        Me.Labels.Clear()

        Dim newLine As XLine
        newLine = New XLine
        lines.Add(newLine, "left")

        newLine = New XLine
        lines.Add(newLine, "right")

        newLine = New XLine
        lines.Add(newLine, "bottom")

        newLine = New XLine
        lines.Add(newLine, "top1")

        newLine = New XLine
        lines.Add(newLine, "top2")

        newLine = New XLine
        lines.Add(newLine, "cutVert1")

        newLine = New XLine
        lines.Add(newLine, "cutVert2")

        newLine = New XLine
        lines.Add(newLine, "cutHoriz")

        ' Add fractional Labels (note that shape always uses fractions even if they are the same value)
        Dim newLabel As XFractionLabel
        ' Every label is an XFractionLabel; the loops elsewhere iterate Labels as XFractionLabel,
        ' so a label of another type added here would fail that cast.
        newLabel = New XFractionLabel
        Me.Labels.Add(newLabel, "width")

        newLabel = New XFractionLabel
        Me.Labels.Add(newLabel, "height")

        newLabel = New XFractionLabel
        Me.Labels.Add(newLabel, "cutWidth")

        newLabel = New XFractionLabel
        Me.Labels.Add(newLabel, "cutHeight")
    End Sub

    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
        ' Fails before any field is touched, so a null call leaves the previous geometry and label
        ' values unchanged.
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
        Me.Width = valueSet.ShapeWidth
        Me.Height = valueSet.ShapeHeight
        Me.FractionalValues = valueSet.FractionalValues

        ' Calculate line lengths from the value set
        m_lengthCutVertical = Me.Height * valueSet.CutVertical
        m_lengthUCutHorizontal = Me.Width * valueSet.MidCutHorizontal
        ' Integer division splits the remaining top edge, and top2 takes whatever is left so top1
        ' + notch + top2 equals Width even when the remainder is odd: Width 101 with a 30-pixel
        ' notch gives top1 = 71 \ 2 = 35 and top2 = 36.
        m_lengthTop1 = (Me.Width - m_lengthUCutHorizontal) \ 2
        m_lengthTop2 = Me.Width - m_lengthUCutHorizontal - m_lengthTop1

        ' Scale factor from pixel lengths to the numbers printed on the labels.
        Dim valuesAdjustment As Decimal
        valuesAdjustment = valueSet.ValuesAdjustment

        Dim adjustedFractionNumerator1 As Integer
        Dim adjustedFractionNumerator2 As Integer
        Dim adjustedFractionNumerator3 As Integer
        Dim adjustedFractionNumerator4 As Integer
        Dim adjustedFractionDenominator1 As Integer
        Dim adjustedFractionDenominator2 As Integer
        Dim adjustedFractionDenominator3 As Integer
        Dim adjustedFractionDenominator4 As Integer

        ' Numerators and denominators pass straight through from the value set; only the
        ' whole-number parts are derived from the pixel sizes.
        adjustedFractionNumerator1 = valueSet.Numerator1
        adjustedFractionNumerator2 = valueSet.Numerator2
        adjustedFractionNumerator3 = valueSet.Numerator3
        adjustedFractionNumerator4 = valueSet.Numerator4
        adjustedFractionDenominator1 = valueSet.Denominator1
        adjustedFractionDenominator2 = valueSet.Denominator2
        adjustedFractionDenominator3 = valueSet.Denominator3
        adjustedFractionDenominator4 = valueSet.Denominator4

        Dim adjustedCardinalNumber1 As Decimal, adjustedCardinalNumber2 As Decimal
        Dim adjustedCardinalNumber3 As Decimal, adjustedCardinalNumber4 As Decimal
        ' Each label's whole part is the matching pixel length times the adjustment; cutWidth uses
        ' the notch width and cutHeight the notch depth. For example, a 200-pixel width with an
        ' adjustment of 0.05 gives 10.
        adjustedCardinalNumber1 = Me.Width * valuesAdjustment
        adjustedCardinalNumber2 = Me.Height * valuesAdjustment
        adjustedCardinalNumber3 = m_lengthUCutHorizontal * valuesAdjustment
        adjustedCardinalNumber4 = m_lengthCutVertical * valuesAdjustment

        Dim newWidth As Decimal
        Dim newHeight As Decimal
        Dim newCutWidth As Decimal
        Dim newCutHeight As Decimal
        ' None and Common round the scaled values with CInt, which rounds halves to the nearest
        ' even number (12.5 becomes 12); Decimals keeps the fraction. Any other enumeration value
        ' leaves all four at zero.
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                newWidth = CInt(adjustedCardinalNumber1)
                newHeight = CInt(adjustedCardinalNumber2)
                newCutWidth = CInt(adjustedCardinalNumber3)
                newCutHeight = CInt(adjustedCardinalNumber4)

            Case PerimeterAreaFractionalEnumeration.Decimals
                newWidth = adjustedCardinalNumber1
                newHeight = adjustedCardinalNumber2
                newCutWidth = adjustedCardinalNumber3
                newCutHeight = adjustedCardinalNumber4

            Case PerimeterAreaFractionalEnumeration.Common
                newWidth = CInt(adjustedCardinalNumber1)
                newHeight = CInt(adjustedCardinalNumber2)
                newCutWidth = CInt(adjustedCardinalNumber3)
                newCutHeight = CInt(adjustedCardinalNumber4)
        End Select

        ' Each label gets its numerator and denominator together with the whole part derived
        ' above.
        Me.Labels.Item("width").SetValuesForShapes(adjustedFractionNumerator1, adjustedFractionDenominator1, newWidth)
        Me.Labels.Item("height").SetValuesForShapes(adjustedFractionNumerator2, adjustedFractionDenominator2, newHeight)
        Me.Labels.Item("cutWidth").SetValuesForShapes(adjustedFractionNumerator3, adjustedFractionDenominator3, newCutWidth)
        Me.Labels.Item("cutHeight").SetValuesForShapes(adjustedFractionNumerator4, adjustedFractionDenominator4, newCutHeight)
    End Sub

    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        ' Only the four shape labels get the unit; labels returned later by AcquirePerimeter or
        ' AcquireArea are not in this collection.
        For Each label As XFractionLabel In Me.Labels
            label.Unit.Text = measurementUnit
        Next
    End Sub

    Public Overrides Function AcquirePerimeter() As XFractionLabel
        Dim perimeterNumerator As Long
        Dim perimeterDenominator As Long
        Dim perimeterCardinalNumber As Decimal
        ' Works from the text currently shown on the labels, so SetValues must have run and the
        ' labels must hold numeric text, or the conversions throw.
        Select Case Me.FractionalValues
            ' In these modes only the whole parts are used, and the returned label's numerator and
            ' denominator stay at zero.
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim currentWidth As Decimal = CDec(Me.Labels.Item("width").CardinalNumber.Text)
                Dim currentHeight As Decimal = CDec(Me.Labels.Item("height").CardinalNumber.Text)
                Dim currentCutHeight As Decimal = CDec(Me.Labels.Item("cutHeight").CardinalNumber.Text)
                ' The notch floor replaces the top-edge span it removes, so the outline is two
                ' widths and two heights plus the notch's two walls: width 10, height 6, depth 3
                ' gives 10+6+10+6+3+3 = 38. The notch width is not needed.
                perimeterCardinalNumber = currentHeight + currentWidth + currentHeight + currentWidth + currentCutHeight + currentCutHeight

            Case PerimeterAreaFractionalEnumeration.Common
                ' Common mode rebuilds each dimension as a Fraction from its numerator,
                ' denominator and whole part, so the fractional parts shown on the labels are
                ' included.
                Dim currentWidth As Integer = CInt(Me.Labels.Item("width").CardinalNumber.Text)
                Dim currentWidthNum As Integer = CInt(Me.Labels.Item("width").Numerator.Text)
                Dim currentWidthDen As Integer = CInt(Me.Labels.Item("width").Denominator.Text)
                Dim fieldValueWidthFraction As New Fraction(currentWidthNum, currentWidthDen, currentWidth)

                Dim currentHeight As Integer = CInt(Me.Labels.Item("height").CardinalNumber.Text)
                Dim currentHeightNum As Integer = CInt(Me.Labels.Item("height").Numerator.Text)
                Dim currentHeightDen As Integer = CInt(Me.Labels.Item("height").Denominator.Text)
                Dim fieldValueHeightFraction As New Fraction(currentHeightNum, currentHeightDen, currentHeight)

                Dim currentCutHeight As Integer = CInt(Me.Labels.Item("cutHeight").CardinalNumber.Text)
                Dim currentCutHeightNum As Integer = CInt(Me.Labels.Item("cutHeight").Numerator.Text)
                Dim currentCutHeightDen As Integer = CInt(Me.Labels.Item("cutHeight").Denominator.Text)
                Dim fieldValueCutHeightFraction As New Fraction(currentCutHeightNum, currentCutHeightDen, currentCutHeight)

                Dim shapeFraction As Fraction
                ' Sums the same six edges as the other branch, then normalizes the total before
                ' its parts are copied out.
                shapeFraction = fieldValueHeightFraction + fieldValueWidthFraction + fieldValueHeightFraction + fieldValueWidthFraction
                shapeFraction = shapeFraction + fieldValueCutHeightFraction + fieldValueCutHeightFraction
                shapeFraction.Normalize(True)
                perimeterNumerator = shapeFraction.Numerator
                perimeterDenominator = shapeFraction.Denominator
                perimeterCardinalNumber = CDec(shapeFraction.CardinalNumber)
        End Select

        ' The result is a new label outside the Labels collection; this method sets no unit, font
        ' or position on it.
        Dim label As New XFractionLabel
        label.SetValuesForShapes(perimeterNumerator, perimeterDenominator, perimeterCardinalNumber)
        Return label
    End Function

    Public Overrides Function AcquireArea() As XFractionLabel
        Dim areaNumerator As Long
        Dim areaDenominator As Long
        Dim areaCardinalNumber As Decimal
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim currentWidth As Decimal = CDec(Me.Labels.Item("width").CardinalNumber.Text)
                Dim currentHeight As Decimal = CDec(Me.Labels.Item("height").CardinalNumber.Text)
                Dim currentCutWidth As Decimal = CDec(Me.Labels.Item("cutWidth").CardinalNumber.Text)
                Dim currentCutHeight As Decimal = CDec(Me.Labels.Item("cutHeight").CardinalNumber.Text)
                ' Area is the bounding rectangle minus the notch: 10 by 6 with a 4 by 3 notch
                ' gives 60 - 12 = 48.
                areaCardinalNumber = (currentWidth * currentHeight) - (currentCutWidth * currentCutHeight)

            Case PerimeterAreaFractionalEnumeration.Common
                Dim currentWidth As Integer = CInt(Me.Labels.Item("width").CardinalNumber.Text)
                Dim currentWidthNum As Integer = CInt(Me.Labels.Item("width").Numerator.Text)
                Dim currentWidthDen As Integer = CInt(Me.Labels.Item("width").Denominator.Text)
                Dim fieldValueWidthFraction As New Fraction(currentWidthNum, currentWidthDen, currentWidth)

                Dim currentHeight As Integer = CInt(Me.Labels.Item("height").CardinalNumber.Text)
                Dim currentHeightNum As Integer = CInt(Me.Labels.Item("height").Numerator.Text)
                Dim currentHeightDen As Integer = CInt(Me.Labels.Item("height").Denominator.Text)
                Dim fieldValueHeightFraction As New Fraction(currentHeightNum, currentHeightDen, currentHeight)

                Dim currentCutWidth As Integer = CInt(Me.Labels.Item("cutWidth").CardinalNumber.Text)
                Dim currentCutWidthNum As Integer = CInt(Me.Labels.Item("cutWidth").Numerator.Text)
                Dim currentCutWidthDen As Integer = CInt(Me.Labels.Item("cutWidth").Denominator.Text)
                Dim fieldValueCutWidthFraction As New Fraction(currentCutWidthNum, currentCutWidthDen, currentCutWidth)

                Dim currentCutHeight As Integer = CInt(Me.Labels.Item("cutHeight").CardinalNumber.Text)
                Dim currentCutHeightNum As Integer = CInt(Me.Labels.Item("cutHeight").Numerator.Text)
                Dim currentCutHeightDen As Integer = CInt(Me.Labels.Item("cutHeight").Denominator.Text)
                Dim fieldValueCutHeightFraction As New Fraction(currentCutHeightNum, currentCutHeightDen, currentCutHeight)

                ' Each product is normalized before the subtraction, and the difference is
                ' normalized again before its numerator, denominator and whole part are copied.
                Dim areaFraction1 As Fraction
                areaFraction1 = fieldValueCutWidthFraction * fieldValueCutHeightFraction
                areaFraction1.Normalize(True)
                Dim areaFraction2 As Fraction
                areaFraction2 = fieldValueWidthFraction * fieldValueHeightFraction
                areaFraction2.Normalize(True)
                Dim areaFraction3 As Fraction
                areaFraction3 = areaFraction2 - areaFraction1
                areaFraction3.Normalize(True)
                areaNumerator = areaFraction3.Numerator
                areaDenominator = areaFraction3.Denominator
                areaCardinalNumber = CDec(areaFraction3.CardinalNumber)
        End Select

        Dim label As New XFractionLabel
        label.SetValuesForShapes(areaNumerator, areaDenominator, areaCardinalNumber)
        Return label
    End Function

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        ' Lines take lineColor while labels take the main colour, both fonts and keyColor.
        Me.LineColor = lineColor
        Me.Color = color
        For Each line As XLine In Me.Lines
            line.Color = lineColor
        Next

        For Each label As XFractionLabel In Me.Labels
            label.Update(font, reducedFont, color, keyColor)
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Get inner width and height
        For Each label As XFractionLabel In Me.Labels
            label.CalculateDimensions()
        Next

        ' Calculate outer width and height
        CalculateWidth()
        CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
        Me.OuterWidth = Me.Width
    End Sub

    Private Sub CalculateHeight()
        Me.OuterHeight = Me.Height
    End Sub


    Public Overrides Sub SetLocationLeft(ByVal left As Integer)
        ' Recomputes every x coordinate from left and the m_length fields, so SetValues must have
        ' set those first.
        Me.Left = left

        ' Reconfigure and Recaculate Lines
        Me.Lines("left").X1 = left
        Me.Lines("left").X2 = left

        Me.Lines("right").X1 = left + Me.Width
        Me.Lines("right").X2 = left + Me.Width

        ' The three top segments are chained end to start (top1, then the notch floor cutHoriz,
        ' then top2), so they span exactly Width pixels; the two notch walls sit at the notch
        ' floor's ends.
        Me.Lines("top1").X1 = left
        Me.Lines("top1").X2 = left + m_lengthTop1
        Me.Lines("cutHoriz").X1 = Me.Lines("top1").X2
        Me.Lines("cutHoriz").X2 = Me.Lines("cutHoriz").X1 + m_lengthUCutHorizontal
        Me.Lines("top2").X1 = Me.Lines("cutHoriz").X2
        Me.Lines("top2").X2 = Me.Lines("cutHoriz").X2 + m_lengthTop2
        Me.Lines("bottom").X1 = left
        Me.Lines("bottom").X2 = left + Me.Width

        Me.Lines("cutVert1").X1 = Me.Lines("cutHoriz").X1
        Me.Lines("cutVert1").X2 = Me.Lines("cutHoriz").X1

        Me.Lines("cutVert2").X1 = Me.Lines("cutHoriz").X2
        Me.Lines("cutVert2").X2 = Me.Lines("cutHoriz").X2


        ' Reconfigure and Recaculate Labels
        Me.Labels("height").SetHorizontalLeft(left + 2)
        Me.Labels("width").SetHorizontalLeft(left + CInt(Me.Width * 0.9) - Me.Labels("width").Width)
        Me.Labels("cutHeight").SetHorizontalLeft(left + Me.m_lengthTop1 + 2)
        Me.Labels("cutWidth").SetHorizontalLeft(left + Me.m_lengthTop1 + Me.m_lengthUCutHorizontal \ 2 - Me.Labels("cutWidth").Width \ 2)

    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        ' Vertical counterpart of SetLocationLeft: left and right span the full height, the notch
        ' walls run from the top down to the notch floor at top + m_lengthCutVertical, and bottom
        ' sits at top + Height.
        Me.Top = top

        Me.Lines("left").Y1 = top
        Me.Lines("left").Y2 = top + Me.Height

        Me.Lines("right").Y1 = top
        Me.Lines("right").Y2 = top + Me.Height

        Me.Lines("top1").Y1 = top
        Me.Lines("top1").Y2 = top
        Me.Lines("top2").Y1 = top
        Me.Lines("top2").Y2 = top

        Me.Lines("bottom").Y1 = top + Me.Height
        Me.Lines("bottom").Y2 = top + Me.Height

        Me.Lines("cutVert1").Y1 = top
        Me.Lines("cutVert1").Y2 = top + m_lengthCutVertical

        Me.Lines("cutVert2").Y1 = top
        Me.Lines("cutVert2").Y2 = top + m_lengthCutVertical

        Me.Lines("cutHoriz").Y1 = top + m_lengthCutVertical
        Me.Lines("cutHoriz").Y2 = top + m_lengthCutVertical

        ' Reconfigure and Recaculate Labels
        Me.Labels("height").SetLocationTop(top + CInt(Me.Height * 0.8) - Me.Labels("height").Height)
        Me.Labels("width").SetLocationTop(top + Me.Height - Me.Labels("width").Height)
        Me.Labels("cutHeight").SetLocationTop(top + m_lengthCutVertical \ 2 - Me.Labels("cutHeight").Height \ 2)
        Me.Labels("cutWidth").SetLocationTop(top + m_lengthCutVertical)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Shifts the stored Left and every line and label by the same amount instead of
        ' recomputing the layout, so relative positions are kept without reading the m_length
        ' fields.
        Me.Left = Me.Left + leftAdjustment
        For Each line As XLine In Me.Lines
            line.AdjustLocationLeft(leftAdjustment)
        Next

        For Each label As XFractionLabel In Me.Labels
            label.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
        For Each line As XLine In Me.Lines
            line.AdjustLocationTop(topAdjustment)
        Next

        For Each label As XFractionLabel In Me.Labels
            label.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    Public Overrides Sub SetColor(ByVal color As Color)
        ' Only the labels take this colour; line colour is set through RefreshStructureFormat.
        Me.Color = color

        For Each label As XFractionLabel In Me.Labels
            label.SetColor(color)
        Next
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                              ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Lines are drawn before labels so the text is painted over the outline.
        For Each line As XLine In Me.Lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        For Each label As XFractionLabel In Me.Labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

    End Sub

    Public Overrides Function Clone() As Object
        Dim newClonedShape As ShapeUA
        ' MemberwiseClone copies the m_length fields and other values; the Lines and Labels
        ' references are then replaced by what those collections' own Clone returns instead of the
        ' copied references.
        newClonedShape = MyBase.MemberwiseClone
        newClonedShape.Lines = Me.Lines.Clone
        newClonedShape.Labels = Me.Labels.Clone
        Return newClonedShape
    End Function

#Region " IDisposable Support "
    ''' <summary>
    ''' Set after the first Dispose call; the base Dispose is still called on every call.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#End Region
End Class
End Namespace
