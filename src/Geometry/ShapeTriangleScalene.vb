' Builds, lays out and draws a scalene triangle with labels on its base, its two slanted sides and
' a dotted height, and computes its perimeter and area as fraction labels. SetValues picks a
' random apex offset, derives the side lengths from the pixel width and height, and scales them by
' an adjustment factor into the label values. AcquirePerimeter and AcquireArea later read those
' values back from the labels. Layout runs in order: RefreshStructureFormat, then
' CalculateDimensions (label sizes), then SetLocationLeft and SetLocationTop, which place lines
' and labels using those sizes and the stored apex offset.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Geometry
Public Class ShapeTriangleScalene
	Inherits Shape

	''' <summary>
	''' The labels are the only place the computed side and height values are kept; AcquirePerimeter
	''' and AcquireArea parse the label CardinalNumber text rather than reading separate numeric
	''' fields.
	''' </summary>
	Private _fractionBase As New XFractionLabel()
	Private _fractionHeight As New XFractionLabel()
	Private _fractionSide1 As New XFractionLabel()
	Private _fractionSide2 As New XFractionLabel()

	''' <summary>
	''' Line endpoints are set only by SetLocationLeft and SetLocationTop and are shifted by the
	''' Adjust methods.
	''' </summary>
	Private _lineBase As New XLine()
	Private _lineHeight As New XLine()
	Private _lineSide1 As New XLine()
	Private _lineSide2 As New XLine()

	''' <summary>
	''' Horizontal pixel distance from the shape's left edge to the apex. It splits the base into
	''' the two legs used for the side lengths, and it places the height line and the side and
	''' height labels.
	''' </summary>
	Private m_triangleVertex As Decimal
	Private m_maxWidth As Integer
	Private m_maxHeight As Integer

	Public Sub New()
		Me.Name = "triangleScalene"
	End Sub

	Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
		If valueSet Is Nothing Then Throw New ArgumentNullException(NameOf(valueSet))
		Width = valueSet.ShapeWidth
		Height = valueSet.ShapeHeight
		m_maxWidth = valueSet.MaxWidth
		m_maxHeight = valueSet.MaxHeight
		FractionalValues = valueSet.FractionalValues
		' Scale from pixels to displayed values; for example, a width of 200 with an adjustment of
		' 0.05 gives a base of 10.
		Dim adjustment = valueSet.ValuesAdjustment
		' In None and Decimals modes these value-set numerators and denominators go to the labels
		' unchanged; Common mode replaces them with the normalized fraction parts.
		Dim base_n = valueSet.Numerator1
		Dim side1_n = valueSet.Numerator2
		Dim side2_n = valueSet.Numerator3
		Dim height_n = valueSet.Numerator3
		Dim base_d = valueSet.Denominator1
		Dim side1_d = valueSet.Denominator2
		Dim side2_d = valueSet.Denominator3
		Dim height_d = valueSet.Denominator3
		Dim side1_Width As Decimal
		Dim side2_Width As Decimal
		Dim current_Height As Decimal
		Dim current_Width As Decimal
		Dim base_f As Fraction
		Dim side1_f As Fraction
		Dim side2_f As Fraction
		Dim height_f As Fraction
		Dim base_value As Decimal
		Dim side1_value As Decimal
		Dim side2_value As Decimal
		Dim height_value As Decimal
		Dim base_ad As Decimal
		Dim side1_ad As Decimal
		Dim side2_ad As Decimal
		Dim height_ad As Decimal
		Dim ratio As Decimal
		Dim widthSquared As Decimal
		Dim heightSquared As Decimal
		Dim side1_Length As Decimal
		Dim side2_Length As Decimal

		' Width / Height is Double division, so a zero height gives an infinite or NaN ratio that
		' New Decimal rejects. A ratio in [1, 1.5) halves the height: 240x200 (1.2) becomes
		' 240x100 (2.4).
		ratio = New Decimal(Width / Height)
		If ratio >= 1 AndAlso ratio < 1.5 Then Height = CInt(Height * 0.5)
		' The ratio is recomputed after any height change. A ratio in (0.5, 1] halves the width:
		' 180x200 (0.9) becomes 90x200 (0.45). Near-square shapes are therefore pushed into
		' clearly wide or tall ones.
		ratio = New Decimal(Width / Height)
		If ratio <= 1 AndAlso ratio > 0.5 Then Width = CInt(Width * 0.5)

		current_Height = New Decimal(Height)
		current_Width = New Decimal(Width)
		' The apex falls either in the left band (20% to 40% of the width) or the right band (70%
		' to 90%). For a width of 200 that is 40 to 80 or 140 to 180, which keeps the apex away
		' from the centre.
		If Utilities.GetNewRandom(2) = 0 Then
			m_triangleVertex = New Decimal(Utilities.GetNewRandom(CInt(current_Width * 0.2), CInt(current_Width * 0.4)))
		Else
			m_triangleVertex = New Decimal(Utilities.GetNewRandom(CInt(current_Width * 0.7), CInt(current_Width * 0.9)))
		End If
		' The three modes share the same geometry and differ only in rounding; Common mode also
		' converts to fractions. A value outside these three leaves the computed values at zero.
		Select Case Me.FractionalValues
			Case PerimeterAreaFractionalEnumeration.None
				side1_Width = m_triangleVertex
				side2_Width = current_Width - side1_Width
				' Each slanted side is the hypotenuse of a right triangle whose legs are its share
				' of the base and the height. For a height of 100, an apex at 40 and a width of
				' 200: side1 = sqrt(1600 + 10000) ≈ 107.70 and side2 = sqrt(25600 + 10000) ≈
				' 188.68.
				widthSquared = New Decimal(side1_Width ^ 2)
				heightSquared = New Decimal(current_Height ^ 2)
				side1_Length = CDec(Math.Sqrt(widthSquared + heightSquared))
				widthSquared = New Decimal(side2_Width ^ 2)
				heightSquared = New Decimal(current_Height ^ 2)
				side2_Length = CDec(Math.Sqrt(widthSquared + heightSquared))
				base_ad = current_Width * adjustment
				height_ad = current_Height * adjustment
				side1_ad = side1_Length * adjustment
				side2_ad = side2_Length * adjustment
				' Decimal Math.Round without a MidpointRounding argument rounds halves to even, so
				' 2.5 becomes 2. With an adjustment of 0.05 the example gives a base of 10, side1
				' of 5, side2 of 9 and a height of 5.00.
				base_ad = Math.Round(base_ad, 0)
				side1_ad = Math.Round(side1_ad, 0)
				side2_ad = Math.Round(side2_ad, 0)
				' The height keeps more places than the sides because it only feeds the area.
				height_ad = Math.Round(height_ad, 2)
				base_value = base_ad
				side1_value = side1_ad
				side2_value = side2_ad
				height_value = height_ad
			Case PerimeterAreaFractionalEnumeration.Decimals
				side1_Width = m_triangleVertex
				side2_Width = current_Width - side1_Width
				widthSquared = New Decimal(side1_Width ^ 2)
				heightSquared = New Decimal(current_Height ^ 2)
				side1_Length = CDec(Math.Sqrt(widthSquared + heightSquared))
				widthSquared = New Decimal(side2_Width ^ 2)
				heightSquared = New Decimal(current_Height ^ 2)
				side2_Length = CDec(Math.Sqrt(widthSquared + heightSquared))
				base_ad = current_Width * adjustment
				height_ad = current_Height * adjustment
				side1_ad = side1_Length * adjustment
				side2_ad = side2_Length * adjustment
				' One decimal place here, so the same example gives 10.0, 5.4, 9.4 and a height of
				' 5.000.
				base_ad = Math.Round(base_ad, 1)
				side1_ad = Math.Round(side1_ad, 1)
				side2_ad = Math.Round(side2_ad, 1)
				height_ad = Math.Round(height_ad, 3)
				base_value = base_ad
				side1_value = side1_ad
				side2_value = side2_ad
				height_value = height_ad
			Case PerimeterAreaFractionalEnumeration.Common
				side1_Width = m_triangleVertex
				side2_Width = current_Width - side1_Width
				widthSquared = New Decimal(side1_Width ^ 2)
				heightSquared = New Decimal(current_Height ^ 2)
				side1_Length = CDec(Math.Sqrt(widthSquared + heightSquared))
				widthSquared = New Decimal(side2_Width ^ 2)
				heightSquared = New Decimal(current_Height ^ 2)
				side2_Length = CDec(Math.Sqrt(widthSquared + heightSquared))
				base_ad = current_Width * adjustment
				height_ad = current_Height * adjustment
				side1_ad = side1_Length * adjustment
				side2_ad = side2_Length * adjustment
				base_ad = Math.Round(base_ad, 1)
				side1_ad = Math.Round(side1_ad, 1)
				side2_ad = Math.Round(side2_ad, 1)
				height_ad = Math.Round(height_ad, 2)
				' Each rounded value becomes a normalized Fraction, and its numerator, denominator
				' and cardinal number replace the value-set numbers.
				base_f = New Fraction(base_ad, False)
				base_f.Normalize(True)
				side1_f = New Fraction(side1_ad, False)
				side1_f.Normalize(True)
				side2_f = New Fraction(side2_ad, False)
				side2_f.Normalize(True)
				height_f = New Fraction(height_ad, False)
				height_f.Normalize(True)
				base_value = CDec(base_f.CardinalNumber) 'converting to fraction may change the values
				base_n = base_f.Numerator
				base_d = base_f.Denominator
				side1_value = CDec(side1_f.CardinalNumber) 'converting to fraction may change the values
				side1_n = side1_f.Numerator
				side1_d = side1_f.Denominator
				side2_value = CDec(side2_f.CardinalNumber) 'converting to fraction may change the values
				side2_n = side2_f.Numerator
				side2_d = side2_f.Denominator
				height_value = CDec(height_f.CardinalNumber) 'converting to fraction may change the values
				height_n = height_f.Numerator
				height_d = height_f.Denominator
		End Select

		' These calls store the results; nothing else in the class retains the side or height
		' values.
		_fractionBase.SetValuesForShapes(New Decimal(base_n), New Decimal(base_d), base_value)
		_fractionSide1.SetValuesForShapes(New Decimal(side1_n), New Decimal(side1_d), side1_value)
		_fractionSide2.SetValuesForShapes(New Decimal(side2_n), New Decimal(side2_d), side2_value)
		_fractionHeight.SetValuesForShapes(New Decimal(height_n), New Decimal(height_d), height_value)
	End Sub

	''' <summary>
	''' The unit goes on all four labels, including the height label that Draw may hide.
	''' </summary>
	Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
		_fractionBase.Unit.Text = measurementUnit
		_fractionHeight.Unit.Text = measurementUnit
		_fractionSide1.Unit.Text = measurementUnit
		_fractionSide2.Unit.Text = measurementUnit
	End Sub

	''' <summary>
	''' Only the base and the two sides count; the height is excluded. In None and Decimals modes n
	''' and d stay zero and only c carries the result: 10 + 5 + 9 gives 24.
	''' </summary>
	Public Overrides Function AcquirePerimeter() As XFractionLabel
		Dim n As Long
		Dim d As Long
		Dim c As Decimal
		Select Case Me.FractionalValues
			Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
				' CDec parses label text with the current culture, so the text must hold a number
				' in that culture's format.
				Dim d1 = CDec(_fractionBase.CardinalNumber.Text)
				Dim d2 = CDec(_fractionSide1.CardinalNumber.Text)
				Dim d3 = CDec(_fractionSide2.CardinalNumber.Text)
				c = d1 + d2 + d3
			Case PerimeterAreaFractionalEnumeration.Common
				' Common mode adds exact fractions built from the labels and normalizes the sum,
				' instead of adding rounded decimals.
				Dim f1 As New Fraction(_fractionBase)
				Dim f2 As New Fraction(_fractionSide1)
				Dim f3 As New Fraction(_fractionSide2)
				Dim f4 As Fraction = f1 + f2 + f3
				f4.Normalize(True)
				n = f4.Numerator
				d = f4.Denominator
				c = CDec(f4.CardinalNumber)
		End Select
		Dim f5 As New XFractionLabel()
		f5.SetValuesForShapes(New Decimal(n), New Decimal(d), c)
		Return f5
	End Function

	''' <summary>
	''' Area is base times height over two and never uses the slanted sides. For example, 10 × 5.00
	''' × 0.5 gives 25.00.
	''' </summary>
	Public Overrides Function AcquireArea() As XFractionLabel
		Dim n As Long
		Dim d As Long
		Dim c As Decimal
		Select Case Me.FractionalValues
			Case PerimeterAreaFractionalEnumeration.None
				' The literal 0.5 is a Double, so the product is computed as a Double and
				' converted back with CDec before rounding to two places.
				c = CDec(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text) * 0.5)
				c = Math.Round(c, 2)
			Case PerimeterAreaFractionalEnumeration.Decimals
				c = CDec(CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text) * 0.5)
				c = Math.Round(c, 2)
			Case PerimeterAreaFractionalEnumeration.Common
				Dim f1 As New Fraction(_fractionBase)
				Dim f2 As New Fraction(_fractionHeight)
				' The Fraction one half is the triangle factor; f1 * f2 * f3 keeps the area exact
				' before normalizing.
				Dim f3 As New Fraction(1L, 2L, 0L) 'one half for a triangle
				Dim f4 As Fraction = f1 * f2 * f3
				f4.Normalize(True)
				n = f4.Numerator
				d = f4.Denominator
				c = CDec(f4.CardinalNumber)
		End Select
		Dim f5 As New XFractionLabel()
		f5.SetValuesForShapes(New Decimal(n), New Decimal(d), c)
		Return f5
	End Function

	''' <summary>
	''' A missing main font falls back to Arial 12; reducedFont is passed through unchecked. Lines
	''' take lineColor, while labels take color and keyColor.
	''' </summary>
	Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
		If font Is Nothing Then font = FontUtilities.GetSafeFont("Arial", 12.0F, FontStyle.Regular)
		Me.LineColor = lineColor
		Me.Color = color
		_lineBase.Color = lineColor
		_lineHeight.Color = lineColor
		_lineHeight.DashStyle = DashStyle.Dot
		_lineSide1.Color = lineColor
		_lineSide2.Color = lineColor
		_fractionBase.Update(font, reducedFont, color, keyColor)
		_fractionHeight.Update(font, reducedFont, color, keyColor)
		_fractionSide1.Update(font, reducedFont, color, keyColor)
		_fractionSide2.Update(font, reducedFont, color, keyColor)
	End Sub

	''' <summary>
	''' Label sizes must be computed here before SetLocationLeft and SetLocationTop, because both
	''' read _fraction*.Width and Height to place the labels.
	''' </summary>
	Public Overrides Sub CalculateDimensions()
		_fractionBase.CalculateDimensions()
		_fractionHeight.CalculateDimensions()
		_fractionSide1.CalculateDimensions()
		_fractionSide2.CalculateDimensions()
		Me.CalculateWidth()
		Me.CalculateHeight()
	End Sub

	''' <summary>
	''' The outer size is just the triangle's size; labels that stick out past the edges are not
	''' counted.
	''' </summary>
	Private Sub CalculateWidth()
		OuterWidth = Width
	End Sub

	Private Sub CalculateHeight()
		OuterHeight = Height
	End Sub

	''' <summary>
	''' Example: left 0, width 200, apex 40. The base runs from 0 to 200, the height line stands at
	''' x = 40, side1 runs from 0 to 40 and side2 from 40 to 200.
	''' </summary>
	Public Overrides Sub SetLocationLeft(left As Integer)
		Me.Left = left
		_lineBase.X1 = left
		_lineBase.X2 = left + Width
		_lineHeight.X1 = left + CInt(m_triangleVertex)
		_lineHeight.X2 = left + CInt(m_triangleVertex)
		_lineSide1.X1 = left
		_lineSide1.X2 = left + CInt(m_triangleVertex)
		_lineSide2.X1 = left + CInt(m_triangleVertex)
		_lineSide2.X2 = left + Width
		_fractionBase.SetHorizontalLeft(left + (Width \ 2) - (_fractionBase.Width \ 2))
		' With the apex right of centre, the height label sits left of the height line (its right
		' edge on the line); otherwise it starts at the line, so it stays on the wider inner side.
		If m_triangleVertex > Width / 2 Then
			_fractionHeight.SetHorizontalLeft(left + CInt(m_triangleVertex) - _fractionHeight.Width)
		Else
			_fractionHeight.SetHorizontalLeft(left + CInt(m_triangleVertex))
		End If
		' The side1 label ends at side1's horizontal midpoint (x = 20 in the example), outside the
		' triangle. The side2 label starts at side2's midpoint (x = 120).
		_fractionSide1.SetHorizontalLeft(CInt(left + (m_triangleVertex / 2D) - _fractionSide1.Width))
		_fractionSide2.SetHorizontalLeft(CInt(left + m_triangleVertex + ((Width - m_triangleVertex) / 2D)))
	End Sub

	''' <summary>
	''' top is the apex row and the base lies at top + Height. With top 0, height 100 and labels 20
	''' high: height label top 50, base label top 82, side label tops 30.
	''' </summary>
	Public Overrides Sub SetLocationTop(top As Integer)
		Me.Top = top
		_lineBase.Y1 = top + Height
		_lineBase.Y2 = top + Height
		_lineHeight.Y1 = top
		_lineHeight.Y2 = top + Height
		_lineSide1.Y1 = top + Height
		_lineSide1.Y2 = top
		_lineSide2.Y1 = top
		_lineSide2.Y2 = top + Height
		_fractionHeight.SetLocationTop(CInt(top + (Height * 0.6) - (_fractionHeight.Height \ 2)))
		_fractionBase.SetLocationTop(top + Height - _fractionBase.Height + 2)
		_fractionSide1.SetLocationTop(CInt(top + (Height * 0.5) - _fractionSide1.Height))
		_fractionSide2.SetLocationTop(CInt(top + (Height * 0.5) - _fractionSide2.Height))
	End Sub

	''' <summary>
	''' Everything shifts by the same delta without recalculation, so relative placement is kept;
	''' SetLocationLeft, by contrast, rebuilds positions from scratch.
	''' </summary>
	Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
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

	Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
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
	''' Only the shape and label colours change; the lines keep the lineColor set in
	''' RefreshStructureFormat.
	''' </summary>
	Public Overrides Sub SetColor(color As Color)
		Me.Color = color
		_fractionHeight.SetColor(color)
		_fractionBase.SetColor(color)
		_fractionSide1.SetColor(color)
		_fractionSide2.SetColor(color)
	End Sub

	''' <summary>
	''' Lines are drawn before labels so labels paint over them. The height line and height label
	''' appear only when both IsAreaTask and ShowHeightForArea are true.
	''' </summary>
	Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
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
	''' MemberwiseClone copies the apex offset and size fields. Each line and label reference is
	''' then replaced with its own Clone, so changes to the copy's lines and labels do not touch the
	''' original's.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim x As ShapeTriangleScalene = CType(MemberwiseClone(), ShapeTriangleScalene)
		x._lineBase = CType(_lineBase.Clone(), XLine)
		x._lineHeight = CType(_lineHeight.Clone(), XLine)
		x._lineSide1 = CType(_lineSide1.Clone(), XLine)
		x._lineSide2 = CType(_lineSide2.Clone(), XLine)
		x._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
		x._fractionBase = CType(_fractionBase.Clone(), XFractionLabel)
		x._fractionSide1 = CType(_fractionSide1.Clone(), XFractionLabel)
		x._fractionSide2 = CType(_fractionSide2.Clone(), XFractionLabel)
		Return x
	End Function
End Class
End Namespace
