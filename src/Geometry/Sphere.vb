' Models a sphere from one diameter label. SetValues scales the stored width by the value set's
' adjustment and writes it into that label. AcquireVolume and AcquireSurfaceArea read it back and
' compute 4/3 pi r cubed and 4 pi r squared as a whole number, a two-place decimal or a common
' fraction, according to FractionalValues. CalculateDimensions sizes the label, SetLocationLeft
' and SetLocationTop place it on the horizontal diameter, and the Adjust methods move the shape
' and label together. Draw outlines a circle of diameter Width with a dashed diameter and a
' flattened equator ellipse.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions
Namespace Geometry
Public Class Sphere
    Inherits SolidObject

    ''' <summary>
    ''' This label is both the displayed diameter and the only store that the Acquire methods read
    ''' values from.
    ''' </summary>
    Private m_fractionDiameter As New XFractionLabel

    Public Sub New()
        Name = "sphere"
    End Sub

    Public Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)

        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        ' Store a copy of the values.
        ' --
        Width = valueSet.ShapeWidth
        FractionalValues = valueSet.FractionalValues

        ' Set the values for the structure.
        ' --
        Dim adjustment As Decimal = valueSet.ValuesAdjustment
        Dim numerator1 As Integer = valueSet.Numerator1
        Dim denominator1 As Integer = valueSet.Denominator1
        ' Only Width is used, because the diameter is the drawn width times ValuesAdjustment; for
        ' example, 40 times 0.1 gives 4.
        Dim adjustedDiameter As Decimal = CType(Width, Decimal) * adjustment
        Dim diameter As Decimal
        ' None and Common round to a whole number with halves to even, so 2.5 gives 2; Decimals
        ' keeps the product, and any other FractionalValues leaves zero.
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                diameter = CType(adjustedDiameter, Integer)
            Case VolumeFractionalEnumeration.Decimals
                diameter = adjustedDiameter
            Case VolumeFractionalEnumeration.Common
                diameter = CType(adjustedDiameter, Integer)
        End Select

        ' Set values.
        m_fractionDiameter.SetValuesForShapes(CType(numerator1, Decimal), CType(denominator1, Decimal), diameter)

    End Sub

    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        m_fractionDiameter.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' In Visual Basic, / returns Double, so 4 / 3 is not truncated to 1. Diameter 4 gives radius 2
    ''' and 33.51, which is 34 in None mode and 33.51 in Decimals mode; in Common mode 33.51 becomes
    ''' a Fraction whose parts fill the result. None and Decimals leave the numerator and
    ''' denominator at zero.
    ''' </summary>
    Public Overrides Function AcquireVolume() As XFractionLabel

        Dim volume As XFractionLabel = Nothing
        Dim resultNumerator, resultDenominator As Long
        Dim resultWhole As Decimal
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                Dim radius As Single = CType(m_fractionDiameter.CardinalNumber.Text, Single) / 2.0F
                Dim pi As Single = CSng(Math.PI)
                resultWhole = CType(CType(4 / 3 * pi * radius ^ 3, Decimal), Integer)
            Case VolumeFractionalEnumeration.Decimals
                Dim radius As Single = CType(m_fractionDiameter.CardinalNumber.Text, Single) / 2.0F
                Dim pi As Single = CSng(Math.PI)
                resultWhole = Math.Round(CType(4 / 3 * pi * radius ^ 3, Decimal), 2)
            Case VolumeFractionalEnumeration.Common
                ' Get fraction radius.
                Dim cardinal As Integer = CType(m_fractionDiameter.CardinalNumber.Text, Integer)
                Dim numerator As Integer = CType(m_fractionDiameter.Numerator.Text, Integer)
                Dim denominator As Integer = CType(m_fractionDiameter.Denominator.Text, Integer)
                Dim fractionRadius As New Fraction(numerator, denominator, cardinal)
                ' Calculate volume.
                Dim radius As Single = CType(fractionRadius.ToDecimal / 2.0D, Single)
                Dim pi As Single = CSng(Math.PI)
                Dim value As Decimal = Math.Round(CType(4 / 3 * pi * radius ^ 3, Decimal), 2)
                ' Set the volume fraction.
                Dim fractionVolume As New Fraction(value, False)
                ' The two-place value is turned into a Fraction, and its normalized whole part,
                ' numerator and denominator become the result.
                fractionVolume.Normalize(True)
                resultNumerator = fractionVolume.Numerator
                resultDenominator = fractionVolume.Denominator
                resultWhole = fractionVolume.CardinalNumber
        End Select

        volume = New XFractionLabel
        volume.SetValuesForShapes(CType(resultNumerator, Decimal), CType(resultDenominator, Decimal), resultWhole)
        Return volume
    End Function

    ''' <summary>
    ''' Computes 4 pi r squared; diameter 4 gives 50.27, so None mode returns 50 and Decimals mode
    ''' returns 50.27. Common mode converts 50.27 to a Fraction, while the other modes leave the
    ''' numerator and denominator at zero.
    ''' </summary>
    Public Overrides Function AcquireSurfaceArea() As XFractionLabel

        Dim surfaceArea As XFractionLabel = Nothing
        Dim resultNumerator, resultDenominator As Long
        Dim resultWhole As Decimal
        Select Case FractionalValues
            Case VolumeFractionalEnumeration.None
                Dim radius As Single = CType(m_fractionDiameter.CardinalNumber.Text, Single) / 2.0F
                Dim pi As Single = CSng(Math.PI)
                resultWhole = CType(CType(4 * pi * radius ^ 2, Decimal), Integer)
            Case VolumeFractionalEnumeration.Decimals
                Dim radius As Single = CType(m_fractionDiameter.CardinalNumber.Text, Single) / 2.0F
                Dim pi As Single = CSng(Math.PI)
                resultWhole = Math.Round(CType(4 * pi * radius ^ 2, Decimal), 2)
            Case VolumeFractionalEnumeration.Common
                ' Get fraction radius.
                Dim fractionRadius As New Fraction(m_fractionDiameter)
                ' The Fraction is built from the whole diameter label, so its numerator and
                ' denominator take part in Common mode.
                Dim radius As Single = CType(fractionRadius.ToDecimal / 2.0D, Single)
                Dim pi As Single = CSng(Math.PI)
                Dim value As Decimal = Math.Round(CType(4 * pi * radius ^ 2, Decimal), 2)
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
    ''' LineColor feeds the outline pen in Draw, while the fonts, color and keyColor go only to the
    ''' diameter label.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color,
                                                ByVal keyColor As Color, ByVal lineColor As Color)

        ' Store values.
        Me.LineColor = lineColor
        Me.Color = color

        ' Update fraction objects.
        ' --
        m_fractionDiameter.Update(font, reducedFont, color, keyColor)

    End Sub

    ''' <summary>
    ''' The label is measured first because SetLocationLeft and SetLocationTop read its Width and
    ''' Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        ' Calculate sizes in the fraction.
        ' --
        m_fractionDiameter.CalculateDimensions()

        ' Calculate width.
        ' --
        CalculateWidth()

        ' Calculate height.
        ' --
        CalculateHeight()

    End Sub

    Private Sub CalculateWidth()
        OuterWidth = Width
    End Sub

    ''' <summary>
    ''' The sphere is drawn as a circle of diameter Width, so its height is the width plus the
    ''' 10-unit margin.
    ''' </summary>
    Private Sub CalculateHeight()

        ' Total up the tallest overall height of the symbol.
        OuterHeight = Width + 10  ' add 10 pixels so that the structure is draw properly when rotated in the printer

    End Sub

    ''' <summary>
    ''' Centres the label on the vertical axis; integer division truncates, so Width 81 and label
    ''' width 30 give left + 40 - 15.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)

        ' Store left side.
        Me.Left = left

        ' Calculate the left side of the fraction diameter.
        m_fractionDiameter.SetHorizontalLeft(left + Width \ 2 - m_fractionDiameter.Width \ 2)

    End Sub

    ''' <summary>
    ''' Puts the label's bottom edge on the dashed diameter, which Draw places at half the width
    ''' below Top, so the label sits just above that line.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        ' Store top.
        Me.Top = top

        ' Calculate top of fraction diameter.
        m_fractionDiameter.SetLocationTop(Me.Top + Width \ 2 - m_fractionDiameter.Height)

    End Sub

    ''' <summary>
    ''' The label moves by the same delta, so it stays on the diameter line.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' Adjust location.
        Left = Left + leftAdjustment

        ' Adjust horizontal left of fraction diameter.
        m_fractionDiameter.AdjustLocationLeft(leftAdjustment)

    End Sub

    ''' <summary>
    ''' This is the vertical counterpart of AdjustLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        ' Adjust top.
        Top = Top + topAdjustment

        ' Adjust top of the fraction diameter.
        m_fractionDiameter.AdjustLocationTop(topAdjustment)

    End Sub

    ''' <summary>
    ''' The outline keeps LineColor; only the stored colour and the label change.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)

        ' Store color.
        Me.Color = color

        ' Set color of fraction diameter.
        m_fractionDiameter.SetColor(color)

    End Sub

    ''' <summary>
    ''' Left, Top and Width are scaled by zoom and the offsets subtracted afterwards, so the offsets
    ''' are in zoomed pixels; the label is drawn with the same offsets and is not rotated.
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
        ' The zoomed radius r sets the vertical centre of both the diameter line and the equator
        ' ellipse.
        Dim r As Single = w / 2.0F

        ' Create dash arrays.
        ' --
        Dim dashArray1() As Single = {4, 3}
        Dim dashArray2() As Single = {1}

        ' Draw horizontal diameter.
        ' --
        myPen.DashPattern = dashArray1
        ' dashArray1 marks the dashed diameter; the outline strokes are drawn solid.
        myGraphics.DrawLine(myPen, offsetX, offsetY + r, offsetX + w, offsetY + r)
        myPen.DashStyle = Drawing2D.DashStyle.Solid

        ' Draw sphere.
        ' --
        myGraphics.DrawEllipse(myPen, New RectangleF(offsetX, offsetY, w, w))

        ' Draw front contour.
        ' --
        myGraphics.DrawArc(myPen, New RectangleF(offsetX, offsetY + r - w / 8, w, w / 4), 0, 180)

        ' Draw back contour.
        ' --
        Dim frontContourFancyDashArray() As Single = {1, 2}
        myPen.DashPattern = frontContourFancyDashArray
        ' Both equator arcs share a rectangle w/4 tall centred on the diameter line. GDI+ sweeps
        ' clockwise with y down, so 0 to 180 drew the lower, front half solid, and 180 to 180 here
        ' draws the upper, back half with a 1-on 2-off pattern scaled by pen width.
        myGraphics.DrawArc(myPen, New RectangleF(offsetX, offsetY + r - w / 8, w, w / 4), 180, 180)
        myPen.DashPattern = dashArray2

        ' Draw diameter.
        m_fractionDiameter.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        myPen.Dispose()

    End Sub

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing the label, so the label is cloned to keep the
    ''' copy separate from the original.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' Shallow copy.
        Dim cloneTemp As Sphere = CType(MemberwiseClone(), Sphere)

        ' Deep copy.
        cloneTemp.m_fractionDiameter = CType(m_fractionDiameter.Clone(), XFractionLabel)

        ' Return.
        Return cloneTemp

    End Function

End Class
End Namespace
