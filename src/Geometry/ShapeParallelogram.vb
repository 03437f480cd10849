' Builds a randomly slanted parallelogram for perimeter and area exercises. SetValues picks a
' random horizontal offset for the slanted sides and derives the base, height and slanted side
' lengths from the pixel size scaled by an adjustment. It stores these lengths, rounded or turned
' into fractions, in three fraction labels, and AcquirePerimeter and AcquireArea read them back to
' compute the answers. SetValues must run before layout, because SetLocationLeft and
' SetLocationTop place five lines and the labels using the offset and a random lean direction that
' SetValues chooses. RefreshStructureFormat and CalculateDimensions should come before
' positioning, since label sizes feed the placement.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Geometry
    Public Class ShapeParallelogram
        Inherits Shape

#Region "state"
        ''' <summary>
        ''' The three labels hold the horizontal base length, the vertical height and the slanted
        ''' side length, each as numerator, denominator and decimal.
        ''' </summary>
        Private m_fractionBase As XFractionLabel = New XFractionLabel
        Private m_fractionHeight As XFractionLabel = New XFractionLabel
        Private m_fractionSide As XFractionLabel = New XFractionLabel
        ''' <summary>
        ''' Top and base are the horizontal edges and the two sides are the slanted edges. The
        ''' height line is a dotted vertical that is drawn only for area tasks.
        ''' </summary>
        Private m_lineBase As New XLine
        Private m_lineTop As New XLine
        Private m_lineHeight As New XLine
        Private m_lineSide1 As New XLine
        Private m_lineSide2 As New XLine
        ''' <summary>
        ''' Holds 0 or 1, set in SetValues, and selects SetLocationLeftFlip1 or
        ''' SetLocationLeftFlip2.
        ''' </summary>
        Private m_flipPosition As Integer
        ''' <summary>
        ''' Shared, so every parallelogram draws its offset and flip from one generator sequence.
        ''' </summary>
        Private Shared m_random As New Random
        ''' <summary>
        ''' Horizontal run of each slanted side in pixels. Width minus this value is the pixel
        ''' length of the base and top edges.
        ''' </summary>
        Private m_hypotenuseBase As Integer
#End Region

        Public Sub New()
            Name = "parallelogram"
        End Sub


#Region "set"
        ''' <summary>
        ''' Derives the three displayed lengths from the pixel geometry and loads them into the
        ''' labels; valueSet must not be Nothing.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            ' The 26 pixels of Height below the drawn shape hold the base label, which
            ' SetLocationTop places at top + ShapeHeight.
            ShapeHeight = Height - 26
            FractionalValues = valueSet.FractionalValues
            Dim adjustment As Decimal = valueSet.ValuesAdjustment
            ' These numerators and denominators pass to the labels unchanged unless the Common
            ' case overwrites them.
            Dim n1 As Long = valueSet.Numerator1
            Dim n2 As Long = valueSet.Numerator2
            Dim n3 As Long = valueSet.Numerator3
            Dim d1 As Long = valueSet.Denominator1
            Dim d2 As Long = valueSet.Denominator2
            Dim d3 As Long = valueSet.Denominator3

            ' The Double bounds are converted to Integer, and the upper bound is exclusive. With
            ' Width 300 the offset falls between 30 and 149.
            m_hypotenuseBase = m_random.Next(Width * 0.1, Width * 0.5)
            Dim pa As Double = Math.Pow(m_hypotenuseBase, 2.0)
            Dim pb As Double = Math.Pow((ShapeHeight), 2.0)
            ' Pythagoras gives the slanted side. For example, offset 60 and ShapeHeight 80 give
            ' 100, and the base becomes Width - 60.
            Dim c As Double = Math.Sqrt(pa + pb)
            Dim baseBase As Double = Width - m_hypotenuseBase
            Dim baseHeight As Double = ShapeHeight
            Dim length As Double = c

            ' Pixel lengths times the adjustment give the displayed values. With Width 300, offset
            ' 60 and adjustment 0.1, the base is 24.
            Dim base_Decimal As Decimal = baseBase * adjustment
            Dim height_Decimal As Decimal = baseHeight * adjustment
            Dim hyp_Decimal = length * adjustment
            Dim decimal_number_base As Decimal
            Dim decimal_number_height As Decimal
            Dim decimal_number_length As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' Whole numbers only; the valueSet numerators and denominators are passed
                    ' through as given.
                    decimal_number_base = Math.Round(base_Decimal, 0)
                    decimal_number_height = Math.Round(height_Decimal, 0)
                    decimal_number_length = Math.Round(CType(hyp_Decimal, Decimal), 0)

                Case PerimeterAreaFractionalEnumeration.Decimals
                    'decimal rounding enabled with setting of 2
                    decimal_number_base = Math.Round(base_Decimal, 2)
                    ' Two decimal places, with no fraction conversion.
                    decimal_number_height = Math.Round(height_Decimal, 2)
                    decimal_number_length = Math.Round(CType(hyp_Decimal, Decimal), 2)

                Case PerimeterAreaFractionalEnumeration.Common
                    'decimal rounding enabled with setting of 2
                    decimal_number_base = Math.Round(base_Decimal, 2)
                    decimal_number_height = Math.Round(height_Decimal, 2)
                    decimal_number_length = Math.Round(CType(hyp_Decimal, Decimal), 2)
                    ' convert to fraction object
                    Dim f_base = New Fraction(decimal_number_base, False)
                    'normalize fraction
                    f_base.Normalize(True)
                    ' Each rounded decimal becomes a Fraction that is normalized before its parts
                    ' are read.
                    Dim f_height = New Fraction(decimal_number_height, False)
                    'normalize fraction
                    f_height.Normalize(True)
                    Dim f_hyp = New Fraction(decimal_number_length, False)
                    'normalize fraction
                    f_hyp.Normalize(True)
                    'get normalized numbers
                    decimal_number_base = f_base.CardinalNumber
                    ' The normalized fraction parts replace the valueSet ones, so the labels show
                    ' the fraction form of the rounded length.
                    n1 = f_base.Numerator
                    d1 = f_base.Denominator
                    decimal_number_height = f_height.CardinalNumber
                    n2 = f_height.Numerator
                    d2 = f_height.Denominator
                    decimal_number_length = f_hyp.CardinalNumber
                    n3 = f_hyp.Numerator
                    d3 = f_hyp.Denominator

            End Select

            ' The pairing is fixed here: n1/d1 goes with the base, n2/d2 with the height and n3/d3
            ' with the slanted side.
            m_fractionBase.SetValuesForShapes(n1, d1, decimal_number_base)
            m_fractionHeight.SetValuesForShapes(n2, d2, decimal_number_height)
            m_fractionSide.SetValuesForShapes(n3, d3, decimal_number_length)

            'determine flip position
            Select Case m_random.Next(2)
                ' Next(2) yields only 0 or 1, so these two cases cover every result.
                Case 0
                    m_flipPosition = 0
                Case 1
                    m_flipPosition = 1
            End Select
        End Sub


        ''' <summary>
        ''' All three labels share one unit text.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            m_fractionBase.Unit.Text = measurementUnit
            m_fractionHeight.Unit.Text = measurementUnit
            m_fractionSide.Unit.Text = measurementUnit
        End Sub
#End Region


#Region "get"


        ''' <summary>
        ''' Perimeter is twice the base plus twice the slanted side; the height plays no part. Base
        ''' 24 and side 10 give 68. In None and Decimals mode, n_out and d_out stay 0 and the label
        ''' text is parsed as Decimal under the current culture.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            Dim n_out As Long
            Dim d_out As Long
            Dim dec_out As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    Dim n1 As Decimal = CType(m_fractionBase.CardinalNumber.Text, Decimal)
                    Dim n2 As Decimal = CType(m_fractionSide.CardinalNumber.Text, Decimal)
                    'calculate perimeter
                    dec_out = (n1 * 2) + (n2 * 2)

                Case PerimeterAreaFractionalEnumeration.Common
                    ' Common mode rebuilds Fractions from the labels and adds them with Fraction
                    ' arithmetic, so the sum stays exact.
                    Dim f1 = New Fraction(m_fractionBase)
                    Dim f2 = New Fraction(m_fractionSide)
                    'calculate perimeter
                    Dim perimFraction = f1 + f1 + f2 + f2
                    'normalize fraction
                    perimFraction.Normalize(True)

                    n_out = perimFraction.Numerator
                    d_out = perimFraction.Denominator

                    dec_out = perimFraction.CardinalNumber
            End Select

            'return Fraction Label
            Dim returnFractionLabel = New XFractionLabel
            returnFractionLabel.SetValuesForShapes(n_out, d_out, dec_out)
            Return returnFractionLabel
        End Function

        ''' <summary>
        ''' Area is base times vertical height, not base times the slanted side. Base 24 and height
        ''' 8 give 192. None and Decimals compute it identically.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel
            Dim n_out As Long
            Dim d_out As Long
            Dim dec_out As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    dec_out = CType(m_fractionBase.CardinalNumber.Text, Decimal) * CType(m_fractionHeight.CardinalNumber.Text, Decimal)

                Case PerimeterAreaFractionalEnumeration.Decimals
                    dec_out = CType(m_fractionBase.CardinalNumber.Text, Decimal) * CType(m_fractionHeight.CardinalNumber.Text, Decimal)

                Case PerimeterAreaFractionalEnumeration.Common
                    ' Multiplies base and height as Fractions, then normalizes before reading the
                    ' parts.
                    Dim f1 = New Fraction(m_fractionBase)
                    Dim f2 = New Fraction(m_fractionHeight)
                    'calculate area
                    Dim areaFraction = f1 * f2
                    'normalize fraction
                    areaFraction.Normalize(True)

                    n_out = areaFraction.Numerator
                    d_out = areaFraction.Denominator

                    dec_out = areaFraction.CardinalNumber
            End Select

            'return Fraction Label
            Dim returnFractionLabel = New XFractionLabel
            returnFractionLabel.SetValuesForShapes(n_out, d_out, dec_out)
            Return returnFractionLabel
        End Function


#End Region


#Region "appearance"


        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            Me.LineColor = lineColor
            Me.Color = color
            m_lineTop.Color = lineColor
            m_lineBase.Color = lineColor
            m_lineHeight.Color = lineColor
            ' Dotted, so the height reads as a measurement rather than as part of the outline.
            m_lineHeight.DashStyle = DashStyle.Dot
            m_lineSide1.Color = lineColor
            m_lineSide2.Color = lineColor
            m_fractionBase.Update(font, reducedFont, color, keyColor)
            m_fractionHeight.Update(font, reducedFont, color, keyColor)
            m_fractionSide.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' Labels are measured first because SetLocationLeft and SetLocationTop subtract their
        ''' Width and Height when placing them.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            'fractions
            m_fractionBase.CalculateDimensions()
            m_fractionHeight.CalculateDimensions()
            m_fractionSide.CalculateDimensions()
            'shape
            CalculateWidth()
            CalculateHeight()
        End Sub

        Private Sub CalculateWidth()
            ' The outer box is exactly the Width and Height from the value set, and the labels are
            ' laid out inside it.
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Height
        End Sub

        ''' <summary>
        ''' Records Left, then delegates to the lean direction chosen in SetValues.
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
        ''' Leans right: the top edge is shifted right by the offset and the base sits flush left.
        ''' With left 0, Width 300 and offset 60, the top runs 60–300 and the base 0–240. Side1 runs
        ''' from (0, bottom) to (60, top), and the height line is at x = 60.
        ''' </summary>
        Private Sub SetLocationLeftFlip1(ByVal left As Integer)

            m_lineTop.X1 = left + m_hypotenuseBase
            m_lineTop.X2 = left + Width

            m_lineBase.X1 = left
            m_lineBase.X2 = left + Width - m_hypotenuseBase

            m_lineHeight.X1 = left + m_hypotenuseBase
            m_lineHeight.X2 = left + m_hypotenuseBase

            m_lineSide1.X1 = left
            m_lineSide1.X2 = left + m_hypotenuseBase

            m_lineSide2.X1 = left + Width
            m_lineSide2.X2 = left + Width - m_hypotenuseBase

            'fractions
            m_fractionHeight.SetHorizontalLeft(left + m_hypotenuseBase)
            ' Centers the base label under the base edge, whose midpoint is (Width - offset) \ 2
            ' from left.
            m_fractionBase.SetHorizontalLeft(left + ((Width - m_hypotenuseBase) \ 2) - m_fractionBase.Width \ 2)
            'height and side
            If Width - (m_hypotenuseBase * 2) > 150 Then
                m_fractionSide.SetHorizontalLeft(CInt(left + Width - (m_hypotenuseBase * 0.6) - m_fractionSide.Width - 2))
            Else
                m_fractionSide.SetHorizontalLeft(CInt(left + Width - (m_hypotenuseBase * 0.5)))
            End If

        End Sub

        ''' <summary>
        ''' Leans left, mirroring Flip1: the top edge sits flush left and the base is shifted right.
        ''' The height line drops from the top-right corner at left + Width - offset.
        ''' </summary>
        Private Sub SetLocationLeftFlip2(ByVal left As Integer)

            m_lineTop.X1 = left
            m_lineTop.X2 = left + Width - m_hypotenuseBase

            m_lineBase.X1 = left + m_hypotenuseBase
            m_lineBase.X2 = left + Width

            m_lineHeight.X1 = left + Width - m_hypotenuseBase
            m_lineHeight.X2 = left + Width - m_hypotenuseBase

            m_lineSide1.X1 = left + m_hypotenuseBase
            m_lineSide1.X2 = left

            m_lineSide2.X1 = left + Width - m_hypotenuseBase
            m_lineSide2.X2 = left + Width


            'fractions
            m_fractionHeight.SetHorizontalLeft(left + Width - m_hypotenuseBase - m_fractionHeight.Width - 1)
            ' The base spans from left + offset to left + Width, so its midpoint is (Width +
            ' offset) \ 2 from left.
            m_fractionBase.SetHorizontalLeft(left + ((Width + m_hypotenuseBase) \ 2) - m_fractionBase.Width \ 2)
            'height and side
            If Width - (m_hypotenuseBase * 2) > 150 Then
                ' Same 150-pixel test as Flip1, measured against the left edge, whose mid-height
                ' point is at offset/2. A wide overlap puts the label inside the shape, otherwise
                ' its right edge ends at that point.
                m_fractionSide.SetHorizontalLeft(CInt(left + m_hypotenuseBase * 0.6))
            Else
                m_fractionSide.SetHorizontalLeft(left + m_hypotenuseBase \ 2 - m_fractionSide.Width)
            End If

        End Sub

        ''' <summary>
        ''' Vertical coordinates are the same for both lean directions; only the X values differ.
        ''' Side1 runs bottom to top and Side2 top to bottom, matching the X pairs set by both flip
        ''' methods.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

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

            'fractions
            m_fractionHeight.SetLocationTop(top + ShapeHeight \ 2 - m_fractionHeight.Height \ 2)
            m_fractionBase.SetLocationTop(top + ShapeHeight)
            m_fractionSide.SetLocationTop(top + ShapeHeight \ 2)

        End Sub

        ''' <summary>
        ''' Shifts every line and label by the same amount, keeping the layout intact without
        ''' recomputing it from the offset.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left = Left + leftAdjustment
            m_lineTop.AdjustLocationLeft(leftAdjustment)
            m_lineBase.AdjustLocationLeft(leftAdjustment)
            m_lineHeight.AdjustLocationLeft(leftAdjustment)
            m_lineSide1.AdjustLocationLeft(leftAdjustment)
            m_lineSide2.AdjustLocationLeft(leftAdjustment)
            m_fractionHeight.AdjustLocationLeft(leftAdjustment)
            m_fractionBase.AdjustLocationLeft(leftAdjustment)
            m_fractionSide.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top = Top + topAdjustment
            m_lineTop.AdjustLocationTop(topAdjustment)
            m_lineBase.AdjustLocationTop(topAdjustment)
            m_lineHeight.AdjustLocationTop(topAdjustment)
            m_lineSide1.AdjustLocationTop(topAdjustment)
            m_lineSide2.AdjustLocationTop(topAdjustment)
            m_fractionHeight.AdjustLocationTop(topAdjustment)
            m_fractionBase.AdjustLocationTop(topAdjustment)
            m_fractionSide.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Only the labels and Me.Color change; lines keep the lineColor from
        ''' RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            m_fractionHeight.SetColor(color)
            m_fractionBase.SetColor(color)
            m_fractionSide.SetColor(color)
        End Sub

        ''' <summary>
        ''' Lines are drawn before labels so the labels paint over them.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            'lines
            m_lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            m_lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)

            m_fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' A perimeter task needs only the base and side; the height line and label appear only
            ' for area tasks that show the height.
            If IsAreaTask AndAlso ShowHeightForArea Then
                m_lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
                m_fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        End Sub

#End Region

        ''' <summary>
        ''' create a deep clone of this object
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies the offset and flip values, and each line and label is then
            ' replaced by its own clone. Moving or recoloring the copy therefore leaves the
            ' original unchanged.
            Dim s = DirectCast(MemberwiseClone(), ShapeParallelogram)
            s.m_lineTop = DirectCast(m_lineTop.Clone, XLine)
            s.m_lineBase = DirectCast(m_lineBase.Clone, XLine)
            s.m_lineHeight = DirectCast(m_lineHeight.Clone, XLine)
            s.m_lineSide1 = DirectCast(m_lineSide1.Clone, XLine)
            s.m_lineSide2 = DirectCast(m_lineSide2.Clone, XLine)
            s.m_fractionHeight = DirectCast(m_fractionHeight.Clone, XFractionLabel)
            s.m_fractionBase = DirectCast(m_fractionBase.Clone, XFractionLabel)
            s.m_fractionSide = DirectCast(m_fractionSide.Clone, XFractionLabel)

            Return s
        End Function

    End Class
End Namespace
