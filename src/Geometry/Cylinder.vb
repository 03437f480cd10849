' Models a cylinder as a drawable solid that labels its diameter and height, and computes its
' volume and surface area. SetValues scales the shape's pixel width and height into the two
' dimension labels, and AcquireVolume and AcquireSurfaceArea read those labels back to build
' result labels. CalculateDimensions should run before SetLocationLeft and SetLocationTop, which
' place the labels using their measured sizes. Draw renders the outline from Left, Top, Width and
' Height, and draws the height label turned sideways beside the left edge.
#Region " Namespaces "

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

#End Region

Namespace Geometry

  ''' <summary>
  ''' The drawn width stands for the diameter and the drawn height for the cylinder's height; each
  ''' is shown by its own fraction label.
  ''' </summary>
  Public Class Cylinder : Inherits SolidObject

#Region "Properties"

    ''' <summary>
    ''' Holds the diameter value shown under the shape; the calculations read their input from its
    ''' CardinalNumber text or from the whole fraction.
    ''' </summary>
    Private m_fractionDiameter As New XFractionLabel
    Private m_fractionHeight As New XFractionLabel

#End Region

#Region " New "

    Public Sub New()
      Me.Name = "rectangularPrism"
    End Sub

#End Region

#Region " SetValues "

    ''' <summary>
    ''' The base Width and Height are pixel sizes; they are multiplied by ValuesAdjustment to get
    ''' the label values. For example, a width of 120 with an adjustment of 0.05 gives a diameter of
    ''' 6.
    ''' </summary>
    Public Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)
      If valueSet Is Nothing Then
        Throw New ArgumentNullException("valueSet")
      End If

      MyBase.Width = valueSet.ShapeWidth
      MyBase.Height = valueSet.ShapeHeight
      MyBase.Depth = valueSet.ShapeDepth
      MyBase.FractionalValues = valueSet.FractionalValues

      Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
      Dim numerator1 As Integer = valueSet.Numerator1
      Dim numerator2 As Integer = valueSet.Numerator2
      Dim denominator1 As Integer = valueSet.Denominator1
      Dim denominator2 As Integer = valueSet.Denominator2

      Dim width As Decimal = CDec(MyBase.Width) * valuesAdjustment
      Dim height As Decimal = CDec(MyBase.Height) * valuesAdjustment

      Dim adjustedCardinal1 As Decimal
      Dim adjustedCardinal2 As Decimal

      Select Case MyBase.FractionalValues

        ' CInt rounds to the nearest whole number, with halves going to the even neighbour, so 6.5
        ' becomes 6 and 7.5 becomes 8.
        Case VolumeFractionalEnumeration.None
          adjustedCardinal1 = CDec(CInt(width))
          adjustedCardinal2 = CDec(CInt(height))

        Case VolumeFractionalEnumeration.Decimals
          adjustedCardinal1 = width
          adjustedCardinal2 = height

        ' In common-fraction mode the scaled size becomes the whole-number part, and the
        ' numerators and denominators from the value set supply the fractional part.
        Case VolumeFractionalEnumeration.Common
          adjustedCardinal1 = CDec(CInt(width))
          adjustedCardinal2 = CDec(CInt(height))

      End Select

      ' Numerator1 and Denominator1 go with the diameter, and Numerator2 and Denominator2 go with
      ' the height.
      m_fractionDiameter.SetValuesForShapes(numerator1, denominator1, adjustedCardinal1)
      m_fractionHeight.SetValuesForShapes(numerator2, denominator2, adjustedCardinal2)

    End Sub

    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
      Me.m_fractionDiameter.Unit.Text = measurementUnit
      Me.m_fractionHeight.Unit.Text = measurementUnit
    End Sub

#End Region

#Region " AcquireVolume "

    ''' <summary>
    ''' The volume is pi times radius squared times height, computed in Single precision and rounded
    ''' to two decimals. For example, diameter 4 and height 3 give radius 2, and 3.1415927 * 4 * 3 =
    ''' 37.699..., which rounds to 37.70.
    ''' </summary>
    Public Overrides Function AcquireVolume() As XFractionLabel

      Dim numerator As Long
      Dim denominator As Long
      Dim cardinal As Decimal

      Select Case MyBase.FractionalValues

        ' In this case and the Decimals case, numerator and denominator keep their default of 0,
        ' so the result label carries only the cardinal.
        Case VolumeFractionalEnumeration.None
          Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
          Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
          Dim pi As Single = 3.14159265
          Dim significance As Integer = 2
          cardinal = CDec(Decimal.Round(CDec(pi * Math.Pow(radius, 2) * height), significance))

        Case VolumeFractionalEnumeration.Decimals
          Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
          Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
          Dim pi As Single = 3.14159265
          Dim significance As Integer = 2
          cardinal = CDec(Decimal.Round(CDec(pi * Math.Pow(radius, 2) * height), significance))

        Case VolumeFractionalEnumeration.Common
          ' Both labels are read as full fractions, so whole part, numerator and denominator all
          ' count toward the radius and height.
          Dim diameterFraction As Fraction = New Fraction(m_fractionDiameter)
          Dim heightFraction As Fraction = New Fraction(m_fractionHeight)
          Dim pi As Single = 3.14159265
          Dim radius As Single = CSng(diameterFraction.ToDecimal / 2)
          Dim height As Single = CSng(heightFraction.ToDecimal)
          Dim significance As Integer = 2
          Dim decimalValue As Decimal = Decimal.Round(CDec(pi * Math.Pow(radius, 2) * height), significance)

          ' The rounded decimal volume is turned back into a fraction, and its whole part,
          ' numerator and denominator fill the result label.
          Dim volumeFraction As New Fraction(decimalValue, False)
          volumeFraction.Normalize(True)
          numerator = volumeFraction.Numerator
          denominator = volumeFraction.Denominator
          cardinal = CDec(volumeFraction.CardinalNumber)

      End Select

      Dim xfl As New XFractionLabel
      xfl.SetValuesForShapes(numerator, denominator, cardinal)
      Return xfl

    End Function

#End Region

#Region " AcquireSurfaceArea "

    ''' <summary>
    ''' The surface area adds the side (2*pi*r*h) to the two end discs (2*pi*r^2). For example,
    ''' diameter 4 and height 3 give 37.70 + 25.13 = 62.83.
    ''' </summary>
    Public Overrides Function AcquireSurfaceArea() As XFractionLabel

      Dim numerator As Long
      Dim denominator As Long
      Dim cardinal As Decimal

      Select Case MyBase.FractionalValues

        Case VolumeFractionalEnumeration.None
          Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
          Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
          Dim pi As Single = 3.14159265
          ' Unlike the volume, the None case rounds the area to a whole number, so 62.83 becomes
          ' 63.
          cardinal = CDec(CInt(CDec(2 * pi * radius * height) + CDec(2 * pi * Math.Pow(radius, 2))))

        Case VolumeFractionalEnumeration.Decimals
          Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
          Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
          Dim pi As Single = 3.14159265
          Dim significance As Integer = 2
          cardinal = Decimal.Round(CDec(2 * pi * radius * height) + CDec(2 * pi * Math.Pow(radius, 2)), significance)

        Case VolumeFractionalEnumeration.Common
          Dim diameterFraction As Fraction = New Fraction(m_fractionDiameter)
          Dim heightFraction As Fraction = New Fraction(m_fractionHeight)
          Dim surfaceFraction As New Fraction(0, 0, 2)
          Dim pi As Single = 3.14159265
          Dim radius As Single = CSng(diameterFraction.ToDecimal / 2)
          Dim height As Single = CSng(heightFraction.ToDecimal)
          Dim significance As Integer = 2
          Dim decimalValue As Decimal = Decimal.Round(CDec(2 * pi * radius * height) + CDec(2 * pi * Math.Pow(radius, 2)), significance)
          Dim newFraction As New Fraction(decimalValue, False)
          newFraction.Normalize(True)
          numerator = newFraction.Numerator
          denominator = newFraction.Denominator
          cardinal = CDec(newFraction.CardinalNumber)

      End Select

      Dim xfl As New XFractionLabel
      xfl.SetValuesForShapes(numerator, denominator, cardinal)
      Return xfl

    End Function

#End Region

#Region " RefreshStructureFormat "

    ''' <summary>
    ''' The line color goes to the base shape only, while the fonts and the colors are passed to
    ''' both labels.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal lineColor As System.Drawing.Color)
      MyBase.LineColor = lineColor
      MyBase.Color = color
      m_fractionDiameter.Update(font, reducedFont, color, keyColor)
      m_fractionHeight.Update(font, reducedFont, color, keyColor)
    End Sub

#End Region

#Region " AssignFractionsLocation "

    ''' <summary>
    ''' The labels' Width and Height are measured here and later read by SetLocationLeft and
    ''' SetLocationTop to place the labels.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
      m_fractionDiameter.CalculateDimensions()
      m_fractionHeight.CalculateDimensions()
      CalculateWidth()
      CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
      '* The width of the outer rectangle is always the width of the figure
      MyBase.OuterWidth = MyBase.Width
    End Sub

    Private Sub CalculateHeight()
      ' The ellipse at each end is Width/4 tall and extends Width/8 beyond the straight sides, so
      ' the outer height adds Width/4 plus a 10-pixel margin. For example, Width 80 and Height 100
      ' give 130.
      MyBase.OuterHeight = MyBase.Height + CInt(Math.Round(MyBase.Width / 4)) + 10
    End Sub

#End Region

#Region " SetLocation "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer)

      MyBase.Left = left

      ' The height label is later drawn turned a quarter turn, so its Height becomes its
      ' horizontal size. Placing its centre at left minus half that height puts it right against
      ' the left side.
      m_fractionHeight.SetHorizontalLeft(left - m_fractionHeight.Width \ 2 - m_fractionHeight.Height \ 2) ' take it's fraction line into account
      ' The diameter label is centred horizontally under the shape.
      m_fractionDiameter.SetHorizontalLeft(left + MyBase.Width \ 2 - m_fractionDiameter.Width \ 2)

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

      ' Moves the body down by Width/8 so the top ellipse, which is drawn from Top - Width/8,
      ' starts at the given top. For example, Width 80 moves the body down by 10.
      MyBase.Top = top + MyBase.Width \ 8

      m_fractionHeight.SetLocationTop(MyBase.Top + MyBase.Height \ 2 - m_fractionHeight.Height \ 2) ' take it's fraction line into account
      ' Aligns the bottom edge of the diameter label with the bottom line of the cylinder body.
      m_fractionDiameter.SetLocationTop(MyBase.Top + MyBase.Height - m_fractionDiameter.Height)

    End Sub

    ''' <summary>
    ''' Shifts the shape and both labels by the same amount, so the layout set by SetLocationLeft is
    ''' kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      MyBase.Left += leftAdjustment
      m_fractionHeight.AdjustLocationLeft(leftAdjustment) ' take it's fraction line into account
      m_fractionDiameter.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      MyBase.Top += topAdjustment
      m_fractionHeight.AdjustLocationTop(topAdjustment) ' take it's fraction line into account
      m_fractionDiameter.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

#Region " SetColor "

    ''' <summary>
    ''' Changes only the fill or text color; LineColor, which Draw uses for the outline, is left as
    ''' it was.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)
      MyBase.Color = color
      m_fractionHeight.SetColor(color)
      m_fractionDiameter.SetColor(color)
    End Sub

#End Region

#Region " Draw "

    ''' <summary>
    ''' Drawing coordinates are the stored layout scaled by zoom, minus the scroll offsets. The pen
    ''' width scales with zoom too.
    ''' </summary>
    Public Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      If myGraphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
      End If

      If myStringFormat Is Nothing Then
        Throw New ArgumentNullException("stringFormat")
      End If

      Dim myPen As New Pen(MyBase.LineColor, 1 * zoom)
      Dim left As Single = MyBase.Left * zoom - offsetLeft
      Dim top As Single = MyBase.Top * zoom - offsetTop
      Dim width As Single = MyBase.Width * zoom
      Dim height As Single = MyBase.Height * zoom
      Dim dashValues() As Single = New Single(1) {4, 3}
      Dim dashEllipse() As Single = New Single() {1}

      Dim startX As Single
      Dim stopX As Single
      Dim startY As Single
      Dim stopY As Single

      Dim rect As RectangleF

      ' Draw left line
      '-----------------
      startX = left
      stopX = left
      startY = top
      stopY = startY + height
      '
      myGraphics.DrawLine(myPen, startX, startY, stopX, stopY)

      ' draw right line
      '-----------------
      startX = left + width
      stopX = left + width
      startY = top
      stopY = startY + height
      '
      myGraphics.DrawLine(myPen, startX, startY, stopX, stopY)

      ' draw bottom middle dashed line
      '-------------------------------
      myPen.DashPattern = dashValues
      startX = left
      stopX = left + width
      startY = top + height
      stopY = startY
      '
      myGraphics.DrawLine(myPen, startX, startY, stopX, stopY)
      myPen.DashStyle = DashStyle.Solid

      ' draw top ellipse
      '------------------
      rect = New RectangleF(left, top - width / 8, width, width / 4)
      myGraphics.DrawEllipse(myPen, rect)

      ' draw bottom ellipse
      '------------------
      rect = New RectangleF(left, top + height - width / 8, width, width / 4)
      ' GDI+ measures angles clockwise with y pointing down, so a sweep from 0 to 180 draws the
      ' front (lower) half of the bottom ellipse as a solid line.
      myGraphics.DrawArc(myPen, rect, 0, 180)

      dashValues = New Single() {1, 2}
      myPen.DashPattern = dashValues

      ' back lower ellipse
      rect = New RectangleF(left + 2, top + height - width / 8, width - 4, width / 4)
      ' The hidden back half of the bottom ellipse (180 to 360) is dotted and inset by 2 pixels on
      ' each side.
      myGraphics.DrawArc(myPen, rect, 180, 180)

      ' set line back to normal pattern
      myPen.DashPattern = dashEllipse

      ' draw the height fraction
      '------------------------------
      Dim gs As GraphicsState
      Dim m1 As Matrix
      Dim offsetX As Single
      Dim offsetY As Single
      Dim translateX As Single
      Dim translateY As Single

      ' When printing, the offset already in the graphics transform is kept; on screen, only the
      ' scroll offsets are used.
      If toPrinter Then
        offsetX = myGraphics.Transform.OffsetX - offsetLeft
        offsetY = myGraphics.Transform.OffsetY - offsetTop
      Else
        offsetX = -offsetLeft
        offsetY = -offsetTop
      End If

      ' The transform is saved so the rotation applies only to the height label, and it is
      ' restored before the diameter label is drawn.
      gs = myGraphics.Save()
      m1 = New Matrix
      m1.Translate(offsetX, offsetY)
      'translate to center of height label
      translateX = (m_fractionHeight.Left + CSng(m_fractionHeight.Width / 2)) * zoom
      translateY = (m_fractionHeight.Top + CSng(m_fractionHeight.Height / 2)) * zoom
      ' Rotates by 270 degrees about the label's zoomed centre, so the height label reads upward
      ' along the left side. Because the offsets are in the matrix, the label is drawn with
      ' offsets of 0.
      m1.RotateAt(270, New PointF(translateX, translateY))
      myGraphics.Transform = m1

      m_fractionHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
      myGraphics.Restore(gs)
      m1.Dispose()

      ' draw diameter fraction
      '-------------------------
      m_fractionDiameter.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

      myPen.Dispose()
      myPen = Nothing

    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone copies only the references, so both labels are cloned separately to keep the
    ''' copy from sharing them with the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim copy As Cylinder = CType(MyBase.MemberwiseClone, Cylinder)
      copy.m_fractionDiameter = CType(m_fractionDiameter.Clone, XFractionLabel)
      copy.m_fractionHeight = CType(m_fractionHeight.Clone, XFractionLabel)
      Return copy
    End Function

#End Region

  End Class
End Namespace
