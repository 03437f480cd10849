' Draws the mirror image of the plain right triangle: the right angle is at the bottom-right, the
' vertical side runs up the right edge, and the hypotenuse rises from bottom-left to top-right.
' Side lengths come from a PythagoreanTheoremValueSet in SetValues, which hides one side behind
' placeholder symbols and keeps a copy of its real value for AcquireValueForMissingSide.
' CalculateDimensions has to run before SetLocationLeft and SetLocationTop, since labels are
' placed from their measured width and height. AdjustLocationLeft and AdjustLocationTop then move
' every part by one delta.
Imports ZallaLor.MathResourceStudio7.Components

Namespace Geometry.Pythagorean

    ''' <summary>   Triangle Right Flip shape.   </summary>
    Public Class ShapeTriangleRightFlip
        Inherits Shape

        Private _fractionBase As XFractionLabel = New XFractionLabel()
        Private _fractionSide As XFractionLabel = New XFractionLabel()
        Private _fractionHypotenuse As XFractionLabel = New XFractionLabel()

        ''' <summary>
        ''' Never drawn or positioned; it keeps the hidden side's real value, and each SetValues
        ''' call replaces it with a new object.
        ''' </summary>
        Private _fractionMissingSide As XFractionLabel = New XFractionLabel()
        Private _lineBase As XLine = New XLine()
        Private _lineSide As XLine = New XLine()
        Private _lineHypotenuse As XLine = New XLine()

        Public Sub New()
            ' Distinguishes this shape from the unflipped one, named triangleRight.
            Name = "triangleRightFlip"
        End Sub

        ''' <summary> Set values for labels and lines.     </summary>
        ''' <param name="valueSet">   values of the problem.</param>
        Public Overrides Sub SetValues(ByVal valueSet As PythagoreanTheoremValueSet)
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
            Me.Width = valueSet.ShapeWidth
            Me.Height = valueSet.ShapeHeight
            Dim adjustment As Decimal = valueSet.ValuesAdjustment
            ' Never assigned, so the labels below get zero for the whole and numerator arguments
            ' next to the decimal length.
            Dim baseWhole, sideWhole, hypotenuseWhole As Integer
            Dim baseNumerator, sideNumerator, hypotenuseNumerator As Integer
            Dim valueSmallSide, valueLargeSide, hypotenuse As Integer
            Dim trueValueSmallSide, trueValueLargeSide, trueHypotenuse As Decimal
            ' CInt on a Decimal rounds half to even: height 90 at adjustment 0.05 gives 4.5, which
            ' becomes 4. Results outside the Integer range throw OverflowException.
            valueSmallSide = CInt(Me.Width * adjustment)
            valueLargeSide = CInt(Me.Height * adjustment)
            ' Rounded to a whole number, so legs 5 and 12 give exactly 13, while legs 1 and 2 give
            ' about 2.236, which becomes 2.
            hypotenuse = CInt(Math.Sqrt(Math.Pow(valueSmallSide, 2) + Math.Pow(valueLargeSide, 2)))
            trueValueSmallSide = valueSmallSide
            trueValueLargeSide = valueLargeSide
            trueHypotenuse = hypotenuse

            ' A hidden leg is derived from the rounded hypotenuse and the other leg. With legs 1
            ' and 2 and hypotenuse 2, hiding the vertical side gives the square root of 4 minus 1,
            ' about 1.732. The rounded hypotenuse is never below either leg, so the square root
            ' never gets a negative number.
            Select Case valueSet.MissingSide
                Case 0
                    trueValueSmallSide = CDec(Math.Sqrt(Math.Pow(hypotenuse, 2) - Math.Pow(valueLargeSide, 2)))
                Case 1
                    trueValueLargeSide = CDec(Math.Sqrt(Math.Pow(hypotenuse, 2) - Math.Pow(valueSmallSide, 2)))
                Case 2
                    ' The hidden hypotenuse uses the unrounded root, so legs 1 and 2 give 2.236
                    ' here, while the other cases show 2.
                    trueHypotenuse = CDec(Math.Sqrt(Math.Pow(valueSmallSide, 2) + Math.Pow(valueLargeSide, 2)))
            End Select
            ' Three decimals with ties away from zero, so 1.7320508 becomes 1.732.
            trueValueSmallSide = Decimal.Round(trueValueSmallSide, 3, MidpointRounding.AwayFromZero)
            trueValueLargeSide = Decimal.Round(trueValueLargeSide, 3, MidpointRounding.AwayFromZero)
            trueHypotenuse = Decimal.Round(trueHypotenuse, 3, MidpointRounding.AwayFromZero)
            _fractionBase.SetValuesForShapes(baseWhole, baseNumerator, trueValueSmallSide)
            _fractionSide.SetValuesForShapes(sideWhole, sideNumerator, trueValueLargeSide)
            _fractionHypotenuse.SetValuesForShapes(hypotenuseWhole, hypotenuseNumerator, trueHypotenuse)

            ' Cloning first keeps the real value in the answer; only then is the visible label
            ' overwritten with placeholders. A MissingSide outside 0 to 2 hides nothing and leaves
            ' the previous answer in place.
            Select Case valueSet.MissingSide
                Case 0
                    _fractionMissingSide = DirectCast(_fractionBase.Clone, XFractionLabel)
                    _fractionBase.Numerator.Text = My.Resources.SymbolNumber
                    _fractionBase.Denominator.Text = My.Resources.SymbolNumber
                    _fractionBase.CardinalNumber.Text = My.Resources.SymbolQuestionMark
                Case 1
                    _fractionMissingSide = DirectCast(_fractionSide.Clone, XFractionLabel)
                    _fractionSide.Numerator.Text = My.Resources.SymbolNumber
                    _fractionSide.Denominator.Text = My.Resources.SymbolNumber
                    _fractionSide.CardinalNumber.Text = My.Resources.SymbolQuestionMark
                Case 2
                    _fractionMissingSide = DirectCast(_fractionHypotenuse.Clone, XFractionLabel)
                    _fractionHypotenuse.Numerator.Text = My.Resources.SymbolNumber
                    _fractionHypotenuse.Denominator.Text = My.Resources.SymbolNumber
                    _fractionHypotenuse.CardinalNumber.Text = My.Resources.SymbolQuestionMark
            End Select

        End Sub

        ''' <summary>   Value of the missing side.  </summary>
        Public Overrides Function AcquireValueForMissingSide() As XFractionLabel
            ' A new clone on every call, never the stored label itself.
            Return DirectCast(_fractionMissingSide.Clone(), XFractionLabel)
        End Function

        ''' <summary>   Set measurement unit of all sides.  </summary>
        ''' <param name="measurementUnit">   unit name.</param>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            ' The stored answer label is not touched, so changing the unit after SetValues leaves
            ' it as it was cloned.
            _fractionBase.Unit.Text = measurementUnit
            _fractionSide.Unit.Text = measurementUnit
            _fractionHypotenuse.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' Restyles the lines and the three drawn labels; the answer label keeps its previous
        ''' styling.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal lineColor As System.Drawing.Color)
            Me.LineColor = lineColor
            Me.Color = color
            _lineBase.Color = lineColor
            _lineSide.Color = lineColor
            _lineHypotenuse.Color = lineColor

            _fractionBase.Update(font, reducedFont, color, keyColor)
            _fractionSide.Update(font, reducedFont, color, keyColor)
            _fractionHypotenuse.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>   Calculate dimensions.	</summary>
        Public Overrides Sub CalculateDimensions()
            ' Label sizes must be known before SetLocationLeft and SetLocationTop use them to
            ' right-align and centre labels.
            _fractionBase.CalculateDimensions()
            _fractionSide.CalculateDimensions()
            _fractionHypotenuse.CalculateDimensions()
            CalculateWidth()
            CalculateHeight()
        End Sub

        ''' <summary>   Calculate width.	</summary>
        Private Sub CalculateWidth()
            ' Only the triangle's own box counts; labels that reach past the lines add nothing to
            ' the outer size.
            OuterWidth = Width
        End Sub

        ''' <summary>   Calculate height.	</summary>
        Private Sub CalculateHeight()
            OuterHeight = Height
        End Sub

        ''' <summary>   Set location left.	</summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left

            _lineBase.X1 = left
            _lineBase.X2 = left + Width
            ' Both ends of the vertical side sit on the right edge, which puts the right angle at
            ' the bottom-right.
            _lineSide.X1 = left + Width
            _lineSide.X2 = left + Width
            _lineHypotenuse.X1 = left
            _lineHypotenuse.X2 = left + Width

            ' Right-aligns the side label against the right edge: with Width 120 and a label 30
            ' wide it starts at left plus 90.
            _fractionSide.SetHorizontalLeft(left + Width - _fractionSide.Width)
            ' Centres the label on the base; with Width 120 and a label 30 wide it starts at left
            ' plus 45.
            _fractionBase.SetHorizontalLeft(left + Width \ 2 - _fractionBase.Width \ 2)

            ' The label ends at the hypotenuse's horizontal midpoint, so it lies to the left of
            ' it; with Width 120 and a label 40 wide it starts at left plus 20.
            _fractionHypotenuse.SetHorizontalLeft(left + Width \ 2 - _fractionHypotenuse.Width)
        End Sub

        ''' <summary>   Set location top.	</summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            _lineBase.Y1 = top + Height
            _lineBase.Y2 = top + Height
            _lineSide.Y1 = top
            _lineSide.Y2 = top + Height
            ' Runs from bottom-left to top-right, mirroring the plain triangle's top-left to
            ' bottom-right line.
            _lineHypotenuse.Y1 = top + Height
            _lineHypotenuse.Y2 = top

            ' CInt rounds Height times 0.5 half to even; the label's top sits at mid-height beside
            ' the right line.
            _fractionSide.SetLocationTop(CInt(top + (Height * 0.5)))
            ' The label's bottom rests on the base line, inside the triangle.
            _fractionBase.SetLocationTop(top + Height - _fractionBase.Height)
            ' The bottom edge is at mid-height, so the label sits above and to the left of the
            ' hypotenuse's midpoint, outside the triangle.
            _fractionHypotenuse.SetLocationTop(top + Height \ 2 - _fractionHypotenuse.Height)
        End Sub

        ''' <summary>
        ''' Moves every line and drawn label by the same amount, keeping the offsets from
        ''' SetLocationLeft; the answer label stays where it is.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            _lineBase.AdjustLocationLeft(leftAdjustment)
            _lineSide.AdjustLocationLeft(leftAdjustment)
            _lineHypotenuse.AdjustLocationLeft(leftAdjustment)

            _fractionSide.AdjustLocationLeft(leftAdjustment)
            _fractionBase.AdjustLocationLeft(leftAdjustment)
            _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Moves every part vertically by the same amount, so the offsets from SetLocationTop are
        ''' kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            _lineBase.AdjustLocationTop(topAdjustment)
            _lineSide.AdjustLocationTop(topAdjustment)
            _lineHypotenuse.AdjustLocationTop(topAdjustment)

            _fractionSide.AdjustLocationTop(topAdjustment)
            _fractionBase.AdjustLocationTop(topAdjustment)
            _fractionHypotenuse.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>	set color.	</summary>
        Public Overrides Sub SetColor(ByVal color As System.Drawing.Color)
            ' Colours only the labels; the lines keep the line colour from RefreshStructureFormat.
            Me.Color = color
            _fractionSide.SetColor(color)
            _fractionBase.SetColor(color)
            _fractionHypotenuse.SetColor(color)
        End Sub

        ''' <summary>
        ''' The three lines are drawn first and the labels over them. The answer label is never
        ''' drawn, so the hidden side shows only its placeholders.
        ''' </summary>
        Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

            _fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        ''' <summary>   Creates a new object that is a copy of the current instance. </summary>
        ''' <returns>
        ''' A new object that is a copy of this instance.
        ''' </returns>
        Public Overrides Function Clone() As Object
            ' Each line and drawn label is replaced by its own clone so the copy does not share
            ' them with the original. _fractionMissingSide stays shared until either object runs
            ' SetValues and assigns a new one.
            Dim s As ShapeTriangleRightFlip = DirectCast(MyBase.MemberwiseClone(), ShapeTriangleRightFlip)
            s._lineBase = DirectCast(_lineBase.Clone(), XLine)
            s._lineSide = DirectCast(_lineSide.Clone(), XLine)
            s._lineHypotenuse = DirectCast(_lineHypotenuse.Clone(), XLine)

            s._fractionSide = DirectCast(_fractionSide.Clone(), XFractionLabel)
            s._fractionBase = DirectCast(_fractionBase.Clone(), XFractionLabel)
            s._fractionHypotenuse = DirectCast(_fractionHypotenuse.Clone(), XFractionLabel)

            Return s
        End Function

    End Class

End Namespace
