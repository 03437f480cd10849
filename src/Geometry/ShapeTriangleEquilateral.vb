' Draws an equilateral triangle for perimeter and area exercises: a base and two slopes, a dotted
' height line, and fraction labels for the three sides and the height. SetValues derives the pixel
' height as the square root of 3 over 2 times the width. It takes the displayed side and height
' values from the value set, scaled by ValuesAdjustment and rounded according to FractionalValues,
' and turns them into fractions in Common mode. AcquirePerimeter and AcquireArea compute their
' answers from the side-1 and height labels, so SetValues must run first. Formatting,
' CalculateDimensions and SetLocationLeft/Top then size and place the parts, and the Adjust
' methods move every part by one delta.
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Components

Namespace Geometry
Public Class ShapeTriangleEquilateral
	Inherits Shape

#Region "Private variables"

	Private _fractionSide1 As New XFractionLabel
	Private _fractionSide2 As New XFractionLabel
	Private _fractionSide3 As New XFractionLabel
	Private _fractionHeight As New XFractionLabel
	Private _lineSide1 As New XLine
	Private _lineSide2 As New XLine
	Private _lineSide3 As New XLine
	Private _lineHeight As New XLine
	''' <summary>
	''' Pixel height of the drawing, set by SetValues and used by SetLocationTop for the base and
	''' apex rows; for Width 100 it is about 86.6.
	''' </summary>
	Private m_triangleHeight As Decimal ' Total height of triangle
#End Region

#Region "Construction"

	Public Sub New()
		Me.Name = "triangleEquilateral"
	End Sub

#End Region

#Region "Public procedures"

	Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
		If valueSet Is Nothing Then
			Throw New ArgumentNullException("valueSet")
		End If
		' Height is replaced at the end of this method with the computed triangle height, so the
		' value set's ShapeHeight does not survive this call.
		Me.Width = valueSet.ShapeWidth
		Me.Height = valueSet.ShapeHeight
		Me.FractionalValues = valueSet.FractionalValues
		Dim valueGenAdjustment As Decimal = valueSet.ValuesAdjustment
		' These value-set fractions reach the labels unchanged in None and Decimals modes; Common
		' mode replaces them.
		Dim num1 As Long = valueSet.Numerator1
		Dim num2 As Long = valueSet.Numerator2
		Dim den1 As Long = valueSet.Denominator1
		Dim den2 As Long = valueSet.Denominator2
		Dim sideLengthWidth As Decimal = CDec(Me.Width)
		Dim sideLengthHeight As Decimal = CDec(Me.Height)
		m_triangleHeight = CDec(Math.Sqrt(3) / 2 * Me.Width)
		' h = Math.Sqrt(3) / 2 * a
		Dim adjustedLengthWidth As Decimal
		Dim adjustedLengthHeight As Decimal
		' The size of breadth and height should be stored as adjusted numbers.
		Dim fractionThemeWidth As Decimal
		Dim fractionThemeHeight As Decimal
		Select Case Me.FractionalValues
			Case PerimeterAreaFractionalEnumeration.None
				' In None mode, Width 100 and adjustment 0.1 give a side of 10 and a height of
				' 8.660 after rounding to three places.
				adjustedLengthWidth = sideLengthWidth * valueGenAdjustment
				adjustedLengthWidth = Math.Round(adjustedLengthWidth, 0)
				adjustedLengthHeight = CDec(Math.Sqrt(3) / 2 * adjustedLengthWidth)
				adjustedLengthHeight = Math.Round(adjustedLengthHeight, 3)
				fractionThemeWidth = adjustedLengthWidth
				fractionThemeHeight = adjustedLengthHeight
			Case PerimeterAreaFractionalEnumeration.Decimals
				' Decimals mode keeps one decimal place: Width 100 and adjustment 0.037 give a
				' side of 3.7 and a height of 3.204.
				adjustedLengthWidth = sideLengthWidth * valueGenAdjustment
				adjustedLengthWidth = Math.Round(adjustedLengthWidth, 1)
				adjustedLengthHeight = CDec(Math.Sqrt(3) / 2 * adjustedLengthWidth)
				adjustedLengthHeight = Math.Round(adjustedLengthHeight, 3)
				fractionThemeWidth = adjustedLengthWidth
				fractionThemeHeight = adjustedLengthHeight
			Case PerimeterAreaFractionalEnumeration.Common
				' For common (frac) mode, also adjust and store value for the width and height of the shape. This 
				' is necessary to ensure that the same values are used for the perimeter (shape sides), area height.
				' In addition, another step is needed to ensure that sides and bases will calculate to a whole
				' perimeter value.
				' Step 1: Adjust side and base:
				adjustedLengthWidth = sideLengthWidth * valueGenAdjustment
				adjustedLengthWidth = Math.Round(adjustedLengthWidth, 1)
				' Step 2: Adjust height:
				adjustedLengthHeight = CDec(Math.Sqrt(3) / 2 * adjustedLengthWidth)
				adjustedLengthHeight = Math.Round(adjustedLengthHeight, 3)
				' The rounded side and height become Fraction objects, whose numerator,
				' denominator and CardinalNumber then replace the value-set numbers for the
				' labels.
				Dim myFractionWidth As New Fraction(adjustedLengthWidth, False)
				myFractionWidth.Normalize(True)
				Dim myFractionHeight As New Fraction(adjustedLengthHeight, False)
				myFractionHeight.Normalize(True)
				fractionThemeWidth = CDec(myFractionWidth.CardinalNumber)
				num1 = myFractionWidth.Numerator
				den1 = myFractionWidth.Denominator
				fractionThemeHeight = CDec(myFractionHeight.CardinalNumber)
				num2 = myFractionHeight.Numerator
				den2 = myFractionHeight.Denominator
		End Select
		' CInt rounds the decimal height to whole pixels, e.g. 86.6 to 87, so the height line
		' ending at top plus Height meets the base row that SetLocationTop sets from
		' m_triangleHeight.
		Me.Height = CInt(m_triangleHeight)
		' All three side labels get the same values because the sides are equal; only the height
		' label takes the second pair.
		_fractionSide1.SetValuesForShapes(CDec(num1), CDec(den1), fractionThemeWidth)
		_fractionSide2.SetValuesForShapes(CDec(num1), CDec(den1), fractionThemeWidth)
		_fractionSide3.SetValuesForShapes(CDec(num1), CDec(den1), fractionThemeWidth)
		_fractionHeight.SetValuesForShapes(CDec(num2), CDec(den2), fractionThemeHeight)
	End Sub

	Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
		_fractionSide1.Unit.Text = measurementUnit
		_fractionSide2.Unit.Text = measurementUnit
		_fractionSide3.Unit.Text = measurementUnit
		_fractionHeight.Unit.Text = measurementUnit
	End Sub

	Public Overrides Function AcquirePerimeter() As XFractionLabel
		Dim myNumerator As Long
		Dim myDenominator As Long
		Dim fractionTheme As Decimal
		Dim myFractionLabel As XFractionLabel
		Dim lengthSide As Decimal
		Select Case Me.FractionalValues
			Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
				' In None and Decimals modes the side is parsed back from the label text, e.g.
				' "10" gives a perimeter of 30, while numerator and denominator stay zero.
				lengthSide = CDec(_fractionSide1.CardinalNumber.Text)
				fractionTheme = lengthSide + lengthSide + lengthSide
			Case PerimeterAreaFractionalEnumeration.Common
				' Common mode adds the side-1 fraction to itself three times and normalises the
				' sum.
				Dim localFraction1 As New Fraction(_fractionSide1)
				Dim localFractionPerimeter As Fraction = localFraction1 + localFraction1 + localFraction1
				localFractionPerimeter.Normalize(True)
				myNumerator = localFractionPerimeter.Numerator
				myDenominator = localFractionPerimeter.Denominator
				fractionTheme = CDec(localFractionPerimeter.CardinalNumber)
		End Select
		myFractionLabel = New XFractionLabel
		myFractionLabel.SetValuesForShapes(CDec(myNumerator), CDec(myDenominator), fractionTheme)
		Return myFractionLabel
	End Function

	Public Overrides Function AcquireArea() As XFractionLabel
		' Calculate fraction theme
		Dim myNumerator As Long
		Dim myDenominator As Long
		Dim fractionTheme As Decimal
		Dim myFractionLabel As XFractionLabel
		Select Case Me.FractionalValues
			Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
				' Area is half of base times height, rounded to two places: 10 times 8.660 times
				' 0.5 gives 43.30.
				fractionTheme = CDec(CDec(_fractionSide1.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text) * 0.5)
				fractionTheme = Math.Round(fractionTheme, 2)
			Case PerimeterAreaFractionalEnumeration.Common
				Dim localFractionBase As New Fraction(_fractionSide1)
				Dim localFractionHeight As New Fraction(_fractionHeight)

				Dim localFractionHalf As New Fraction(1, 2, 0)
				' Common mode multiplies the side and height fractions by a one-half fraction and
				' normalises the product.
				Dim localFractionArea As Fraction = localFractionBase * localFractionHeight * localFractionHalf
				localFractionArea.Normalize(True)
				myNumerator = localFractionArea.Numerator
				myDenominator = localFractionArea.Denominator
				fractionTheme = CDec(localFractionArea.CardinalNumber)
		End Select
		myFractionLabel = New XFractionLabel
		myFractionLabel.SetValuesForShapes(CDec(myNumerator), CDec(myDenominator), fractionTheme)
		Return myFractionLabel
	End Function

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
		' A missing font falls back to Arial 12 regular.
		If font Is Nothing Then font = FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)
		Me.LineColor = lineColor
		Me.Color = color
		_lineSide1.Color = lineColor
		_lineSide2.Color = lineColor
		_lineSide3.Color = lineColor
		_lineHeight.Color = lineColor
		' The height line is dotted so it reads as a construction line rather than a side.
		_lineHeight.DashStyle = Drawing2D.DashStyle.Dot

		_fractionSide1.Update(font, reducedFont, color, keyColor)
		_fractionSide2.Update(font, reducedFont, color, keyColor)
		_fractionSide3.Update(font, reducedFont, color, keyColor)
		_fractionHeight.Update(font, reducedFont, color, keyColor)
	End Sub

	Public Overrides Sub CalculateDimensions()
		' Labels are measured first because SetLocationLeft and SetLocationTop offset them by
		' their Width and Height.
		_fractionSide1.CalculateDimensions()
		_fractionSide2.CalculateDimensions()
		_fractionSide3.CalculateDimensions()
		_fractionHeight.CalculateDimensions()
		CalculateWidth()
		CalculateHeight()
	End Sub

	Private Sub CalculateWidth()
		' The outer box equals the triangle itself; labels placed outside it do not enlarge it.
		Me.OuterWidth = Me.Width
	End Sub

	Private Sub CalculateHeight()
		Me.OuterHeight = Me.Height
	End Sub

	Public Overrides Sub SetLocationLeft(ByVal left As Integer)
		Me.Left = left
		' The apex and the foot of the height lie at half the width by integer division, e.g.
		' Width 101 gives 50.
		_lineHeight.X1 = left + Me.Width \ 2
		_lineHeight.X2 = left + Me.Width \ 2
		' _lineSide1 is the base, _lineSide2 runs from the bottom-left corner up to the apex, and
		' _lineSide3 runs from the apex down to the bottom-right corner; their rows come from
		' SetLocationTop.
		_lineSide1.X1 = left
		_lineSide1.X2 = left + Me.Width
		_lineSide2.X1 = left
		_lineSide2.X2 = left + Me.Width \ 2
		_lineSide3.X1 = left + Me.Width \ 2
		_lineSide3.X2 = left + Me.Width
		_fractionHeight.SetHorizontalLeft(left + Me.Width \ 2)
		' With left 0, Width 100 and labels 30 wide, _fractionSide1 starts at -5 so it ends at the
		' quarter mark left of the left slope, _fractionSide2 starts at 15 so it is centred at 30,
		' and _fractionSide3 starts at 75 beside the right slope.
		_fractionSide1.SetHorizontalLeft(CInt(left + (Me.Width * 0.25) - _fractionSide1.Width))
		_fractionSide2.SetHorizontalLeft(CInt(left + (Me.Width * 0.3) - _fractionSide2.Width \ 2))
		_fractionSide3.SetHorizontalLeft(CInt(left + (Me.Width * 0.75)))
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		Me.Top = top
		' The base row is top plus the decimal height, rounded once by CInt, while the apex row is
		' top itself.
		_lineSide1.Y1 = CInt(top + m_triangleHeight)
		_lineSide1.Y2 = CInt(top + m_triangleHeight)
		_lineSide2.Y1 = CInt(top + m_triangleHeight)
		_lineSide2.Y2 = top
		_lineHeight.Y1 = top
		_lineHeight.Y2 = top + Me.Height
		_lineSide3.Y1 = top
		_lineSide3.Y2 = CInt(top + m_triangleHeight)
		' The height label is centred 70 percent of the way down, the two slope labels are centred
		' at 40 percent, and _fractionSide2 rests just above the base.
		_fractionHeight.SetLocationTop(CInt((top + Me.Height * 0.7) - _fractionHeight.Height \ 2))
		_fractionSide1.SetLocationTop(CInt((top + m_triangleHeight * 0.4) - _fractionSide1.Height \ 2))
		_fractionSide2.SetLocationTop(CInt(top + m_triangleHeight - _fractionSide2.Height))
		_fractionSide3.SetLocationTop(CInt((top + m_triangleHeight * 0.4) - _fractionSide3.Height \ 2))
	End Sub

	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		' Every line and label moves by the same delta, so the positions set by SetLocationLeft
		' keep their relations without recomputing.
		Me.Left += leftAdjustment
		_lineSide1.AdjustLocationLeft(leftAdjustment)
		_lineSide2.AdjustLocationLeft(leftAdjustment)
		_lineSide3.AdjustLocationLeft(leftAdjustment)
		_lineHeight.AdjustLocationLeft(leftAdjustment)
		_fractionHeight.AdjustLocationLeft(leftAdjustment)
		_fractionSide1.AdjustLocationLeft(leftAdjustment)
		_fractionSide2.AdjustLocationLeft(leftAdjustment)
		_fractionSide3.AdjustLocationLeft(leftAdjustment)
	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		Me.Top += topAdjustment
		_lineSide1.AdjustLocationTop(topAdjustment)
		_lineSide2.AdjustLocationTop(topAdjustment)
		_lineSide3.AdjustLocationTop(topAdjustment)
		_lineHeight.AdjustLocationTop(topAdjustment)
		_fractionHeight.AdjustLocationTop(topAdjustment)
		_fractionSide1.AdjustLocationTop(topAdjustment)
		_fractionSide2.AdjustLocationTop(topAdjustment)
		_fractionSide3.AdjustLocationTop(topAdjustment)
	End Sub

	Public Overrides Sub SetColor(ByVal color As Color)
		' Only the labels take the new colour; the lines keep LineColor from
		' RefreshStructureFormat.
		Me.Color = color
		_fractionHeight.SetColor(color)
		_fractionSide1.SetColor(color)
		_fractionSide2.SetColor(color)
		_fractionSide3.SetColor(color)
	End Sub

	Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		' Lines are drawn before labels so the text paints over any line it overlaps.
		_lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineSide3.Draw(graphics, offsetLeft, offsetTop, zoom)
		_fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		_fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		_fractionSide3.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		' The height line and its label appear only in area tasks that show the height.
		If Me.IsAreaTask = True AndAlso Me.ShowHeightForArea = True Then
			_lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
			_fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		End If
	End Sub

	Public Overrides Function Clone() As Object
		' MemberwiseClone copies m_triangleHeight and the other value fields; lines and labels are
		' cloned so the copy can be placed and formatted on its own.
		Dim myNewTriangleEquilateral As ShapeTriangleEquilateral = CType(MyBase.MemberwiseClone, ShapeTriangleEquilateral)
		myNewTriangleEquilateral._lineSide1 = CType(_lineSide1.Clone, XLine)
		myNewTriangleEquilateral._lineSide2 = CType(_lineSide2.Clone, XLine)
		myNewTriangleEquilateral._lineSide3 = CType(_lineSide3.Clone, XLine)
		myNewTriangleEquilateral._lineHeight = CType(_lineHeight.Clone, XLine)
		myNewTriangleEquilateral._fractionHeight = CType(_fractionHeight.Clone, XFractionLabel)
		myNewTriangleEquilateral._fractionSide1 = CType(_fractionSide1.Clone, XFractionLabel)
		myNewTriangleEquilateral._fractionSide2 = CType(_fractionSide2.Clone, XFractionLabel)
		myNewTriangleEquilateral._fractionSide3 = CType(_fractionSide3.Clone, XFractionLabel)
		Return myNewTriangleEquilateral
	End Function

#End Region

End Class
End Namespace
