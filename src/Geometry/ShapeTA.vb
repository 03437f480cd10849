' Models a T-shaped figure as a full-width top bar with a narrower stem centred beneath it, and
' works out its perimeter and area as whole numbers, decimals or common fractions. SetValues takes
' the pixel size and cut ratios from a PerimeterAreaValueSet, stores the split-up dimensions in
' fields, and writes the scaled side lengths into four named labels. AcquirePerimeter and
' AcquireArea read those label texts back, so SetValues must run before either of them. The
' SetLocation methods turn the stored fields into coordinates for eight named lines and place the
' labels, so they also depend on SetValues having run first.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Geometry
Public Class ShapeTA
    Inherits Shape 'Inheriting everything from Shape.vb

    ''' <summary>
    ''' Only ever set to True in Dispose; nothing else reads it here.
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>
    ''' Pixel length of the top bar's underside to the left of the stem. It is set in SetValues and
    ''' used by SetLocationLeft.
    ''' </summary>
    Private m_lengthUnderLeft As Integer
    Private m_lengthUnderRight As Integer
    ''' <summary>
    ''' Pixel height of the stem, always Height minus m_topHeight. SetLocationTop uses it to find
    ''' where the top bar ends.
    ''' </summary>
    Private m_stemHeight As Integer
    Private m_stemWidth As Integer
    Private m_topHeight As Integer

    Public Sub New()
        'Everything else is inherited
        MyBase.New()

        ' Clears whatever lines and labels the base constructor made, then registers eight lines
        ' and four labels under string keys. Every other method looks them up by these exact keys,
        ' so renaming one here breaks those lookups.
        Me.Name = "shapeTA"

        'Empty out lines
        Me.Lines.Clear()

        'Empty out labels
        Me.Labels.Clear()

        'LINES
        Dim line As New XLine

        'left line
        Me.Lines.Add(line, "left")

        'right line
        line = New XLine
        Me.Lines.Add(line, "right")

        'top line
        line = New XLine
        Me.Lines.Add(line, "top")

        'underLeft
        line = New XLine
        Me.Lines.Add(line, "underLeft")

        'underRight
        line = New XLine
        Me.Lines.Add(line, "underRight")

        'stemLeft
        line = New XLine
        Me.Lines.Add(line, "stemLeft")

        'stemRight
        line = New XLine
        Me.Lines.Add(line, "stemRight")

        'stem base
        line = New XLine
        Me.Lines.Add(line, "stemBase")

        'LABELS
        'width
        Dim label As New XFractionLabel

        'top width
        Me.Labels.Add(label, "width")

        'stem height
        label = New XFractionLabel
        Me.Labels.Add(label, "stemHeight")

        'stem width
        label = New XFractionLabel
        Me.Labels.Add(label, "stemWidth")

        'top height
        label = New XFractionLabel
        Me.Labels.Add(label, "topHeight")
    End Sub

    ''' <summary>
    ''' Splits the shape into bar and stem in pixels, then scales each side by ValuesAdjustment to
    ''' get the numbers shown. Example: Width 100, Height 80, CutVertical 0.5, MidCutHorizontal 0.3
    ''' gives topHeight 40, stemHeight 40, stemWidth 30, underLeft 35 and underRight 35.
    ''' </summary>
    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Me.Width = valueSet.ShapeWidth
        Me.Height = valueSet.ShapeHeight
        FractionalValues = valueSet.FractionalValues
        m_topHeight = CInt(Me.Height * valueSet.CutVertical)
        m_stemWidth = CInt(Me.Width * valueSet.MidCutHorizontal)
        m_stemHeight = Me.Height - m_topHeight

        ' Integer division puts any odd pixel on the right. For example, Width 101 with stemWidth
        ' 30 gives underLeft 35 and underRight 36, so the three pieces still add up to Width.
        m_lengthUnderLeft = (Me.Width - m_stemWidth) \ 2
        m_lengthUnderRight = Me.Width - m_stemWidth - m_lengthUnderLeft

        'Get values
        Dim adjustment As Decimal = valueSet.ValuesAdjustment
        Dim num1 As Integer = valueSet.Numerator1
        Dim num2 As Integer = valueSet.Numerator2
        Dim num3 As Integer = valueSet.Numerator3
        Dim num4 As Integer = valueSet.Numerator4
        Dim den1 As Integer = valueSet.Denominator1
        Dim den2 As Integer = valueSet.Denominator2
        Dim den3 As Integer = valueSet.Denominator3
        Dim den4 As Integer = valueSet.Denominator4

        ' Only the values shown in the labels are scaled. The pixel fields stay unscaled, because
        ' they drive drawing.
        Dim tempWidth As Decimal = Me.Width * adjustment
        Dim tempTopHeight As Decimal = m_topHeight * adjustment
        Dim tempStemWidth As Decimal = m_stemWidth * adjustment
        Dim tempStemHeight As Decimal = m_stemHeight * adjustment

        'VARIOUS FRACTIONAL SCENARIO - SET WIDTH, TOP HEIGHT, STEM WIDTH, STEM HEIGHT
        Dim width As Decimal
        Dim topHeight As Decimal
        Dim stemWidth As Decimal
        Dim stemHeight As Decimal
        ' None and Common both round to whole numbers with CInt, which rounds halves to the
        ' nearest even number (2.5 becomes 2). Decimals keeps the full scaled value. Any other
        ' enum value leaves all four at zero.
        Select Case (FractionalValues)
            Case PerimeterAreaFractionalEnumeration.None
                'WIDTH
                width = CInt(tempWidth)

                'TOP HEIGHT
                topHeight = CInt(tempTopHeight)

                'STEM WIDTH
                stemWidth = CInt(tempStemWidth)

                'STEM HEIGHT
                stemHeight = CInt(tempStemHeight)
                Exit Select
            Case PerimeterAreaFractionalEnumeration.Decimals
                'WIDTH
                width = tempWidth

                'TOP HEIGHT
                topHeight = tempTopHeight

                'STEM WIDTH
                stemWidth = tempStemWidth

                'STEM HEIGHT
                stemHeight = tempStemHeight
                Exit Select
            Case PerimeterAreaFractionalEnumeration.Common
                'WIDTH
                width = CInt(tempWidth)

                'TOP HEIGHT
                topHeight = CInt(tempTopHeight)

                'STEM WIDTH
                stemWidth = CInt(tempStemWidth)

                'STEM HEIGHT
                stemHeight = CInt(tempStemHeight)
                Exit Select
        End Select

        'Assign values to labels
        'TOP DIMENSIONS
        'width
        Labels("width").SetValuesForShapes(num1, den1, width)
        Labels("topHeight").SetValuesForShapes(num2, den2, topHeight)
        Labels("stemWidth").SetValuesForShapes(num3, den3, stemWidth)
        Labels("stemHeight").SetValuesForShapes(num4, den4, stemHeight)

    End Sub

    ''' <summary>
    ''' Every label shares the same unit text. Lines have no unit.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        'Set the labels
        For Each label As XFractionLabel In Me.Labels
            label.Unit.Text = measurementUnit
        Next
    End Sub

    ''' <summary>
    ''' Works from the label texts rather than the fields, so the result matches what is displayed.
    ''' The perimeter of the T is 2·width + 2·topHeight + 2·stemHeight, because the two undersides
    ''' plus the stem base add up to width. For example, 100, 40 and 40 give 360. Text that is not
    ''' numeric makes the conversions throw.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As XFractionLabel
        Dim num As Long
        Dim den As Long
        Dim cardinal As Decimal

        'SET VALUES DEPENDING ON FRACTION SCENARIO
        Select Case FractionalValues
            ' In these modes num and den stay zero, so the result label carries only the decimal
            ' value.
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                'ALGEBRAIC OPERATION
                Dim width As Decimal = CDec(Me.Labels("width").CardinalNumber.Text)
                Dim stemHeight As Decimal = CDec(Me.Labels("stemHeight").CardinalNumber.Text)
                Dim topHeight As Decimal = CDec(Me.Labels("topHeight").CardinalNumber.Text)
                cardinal = stemHeight + width + stemHeight + width + topHeight + topHeight
                Exit Select

            ' Rebuilds each side as a mixed number from the label's whole, numerator and
            ' denominator texts, then adds them with Fraction arithmetic so the fractional parts
            ' are summed exactly.
            Case PerimeterAreaFractionalEnumeration.Common
                'ALGEBRAIC OPERATION
                'width
                Dim number As Integer = CInt(Me.Labels("width").CardinalNumber.Text)
                Dim numerator As Integer = CInt(Me.Labels("width").Numerator.Text)
                Dim denominator As Integer = CInt(Me.Labels("width").Denominator.Text)
                Dim width As Fraction = New Fraction(numerator, denominator, number)

                'stem height
                number = CInt(Me.Labels("stemHeight").CardinalNumber.Text)
                numerator = CInt(Me.Labels("stemHeight").Numerator.Text)
                denominator = CInt(Me.Labels("stemHeight").Denominator.Text)
                Dim stemHeight As Fraction = New Fraction(numerator, denominator, number)

                'top height
                number = CInt(Me.Labels("topHeight").CardinalNumber.Text)
                numerator = CInt(Me.Labels("topHeight").Numerator.Text)
                denominator = CInt(Me.Labels("topHeight").Denominator.Text)
                Dim topHeight As Fraction = New Fraction(numerator, denominator, number)

                Dim perim As Fraction = stemHeight + width + stemHeight + width + topHeight + topHeight
                ' The sum is normalized before its numerator, denominator and whole part are
                ' copied into the result.
                perim.Normalize(True)
                num = perim.Numerator
                den = perim.Denominator
                cardinal = New Decimal(perim.CardinalNumber)
                Exit Select
        End Select

        Dim result As XFractionLabel = New XFractionLabel
        result.SetValuesForShapes(num, den, cardinal)
        Return result
    End Function

    ''' <summary>
    ''' Area is the stem rectangle plus the full-width top bar: stemWidth·stemHeight +
    ''' width·topHeight. For example, 30·40 + 100·40 gives 5200. The area under the bar beside the
    ''' stem is not counted.
    ''' </summary>
    Public Overrides Function AcquireArea() As XFractionLabel
        Dim num As Long
        Dim den As Long
        Dim cardinal As Decimal

        'SET VALUES DEPENDING ON FRACTION SCENARIO
        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                'width
                Dim width As Decimal = CDec(Me.Labels("width").CardinalNumber.Text)

                'stem height
                Dim stemHeight As Decimal = CDec(Me.Labels("stemHeight").CardinalNumber.Text)

                'stem width
                Dim stemWidth As Decimal = CDec(Me.Labels("stemWidth").CardinalNumber.Text)

                'top height
                Dim topHeight As Decimal = CDec(Me.Labels("topHeight").CardinalNumber.Text)

                'ALGEBRAIC OPERATION
                cardinal = (stemWidth * stemHeight) + (width * topHeight)
                Exit Select

            ' Each product is normalized before the two are added, and the sum is normalized again
            ' before its parts are read out.
            Case PerimeterAreaFractionalEnumeration.Common
                'width
                Dim number As Integer = CInt(Me.Labels("width").CardinalNumber.Text)
                Dim numerator As Integer = CInt(Me.Labels("width").Numerator.Text)
                Dim denominator As Integer = CInt(Me.Labels("width").Denominator.Text)
                Dim width As Fraction = New Fraction(numerator, denominator, number)

                'stem height
                number = CInt(Me.Labels("stemHeight").CardinalNumber.Text)
                numerator = CInt(Me.Labels("stemHeight").Numerator.Text)
                denominator = CInt(Me.Labels("stemHeight").Denominator.Text)
                Dim stemHeight As Fraction = New Fraction(numerator, denominator, number)

                'stem width
                number = CInt(Me.Labels("stemWidth").CardinalNumber.Text)
                numerator = CInt(Me.Labels("stemWidth").Numerator.Text)
                denominator = CInt(Me.Labels("stemWidth").Denominator.Text)
                Dim stemWidth As Fraction = New Fraction(numerator, denominator, number)

                'top height
                number = CInt(Me.Labels("topHeight").CardinalNumber.Text)
                numerator = CInt(Me.Labels("topHeight").Numerator.Text)
                denominator = CInt(Me.Labels("topHeight").Denominator.Text)
                Dim topHeight As Fraction = New Fraction(numerator, denominator, number)

                'ALGEBRAIC OPERATION
                Dim area1 As Fraction = stemWidth * stemHeight
                area1.Normalize(True)

                Dim area2 As Fraction = width * topHeight
                area2.Normalize(True)

                Dim area As Fraction = area2 + area1
                area.Normalize(True)
                num = area.Numerator
                den = area.Denominator
                cardinal = New Decimal(area.CardinalNumber)
                Exit Select
        End Select

        Dim result As XFractionLabel = New XFractionLabel
        result.SetValuesForShapes(num, den, cardinal)
        Return result
    End Function

    ''' <summary>
    ''' Keeps the colours on the shape itself as well as on its parts. This lets later redraws use
    ''' them without this call being repeated.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat( _
     ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)

        'Set object's color and lineColor for redraws
        Me.LineColor = lineColor
        Me.Color = color

        ' Lines --------------------------------------------------------------------------------
        For Each line As XLine In Me.Lines
            line.Color = lineColor
        Next

        ' Labels -------------------------------------------------------------------------------
        For Each label As XFractionLabel In Me.Labels
            label.Update(font, reducedFont, color, keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Label sizes are worked out first. The outer box is then just the shape's own Width and
    ''' Height, so labels never widen or heighten it.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        For Each label As XFractionLabel In Me.Labels
            label.CalculateDimensions()
        Next label
        Me.CalculateWidth()
        Me.CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
        OuterWidth = Width
    End Sub

    Private Sub CalculateHeight()
        OuterHeight = Height
    End Sub

    ''' <summary>
    ''' Sets only X coordinates. Each line's Y coordinates come from SetLocationTop, so both calls
    ''' are needed before drawing. The stem edges are taken from the underside ends, which keeps the
    ''' stem lined up with the gap between the undersides.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)
        'Set the Left property
        Me.Left = left

        ' SET DIMENSION LINES FIRST
        ' top line
        Me.Lines("top").X1 = left
        Me.Lines("top").X2 = left + Me.Width

        'left line
        Me.Lines("left").X1 = left
        Me.Lines("left").X2 = left

        'right line
        Me.Lines("right").X1 = left + Me.Width
        Me.Lines("right").X2 = left + Me.Width

        'underLeft
        Me.Lines("underLeft").X1 = left
        Me.Lines("underLeft").X2 = left + m_lengthUnderLeft

        'underRight
        Me.Lines("underRight").X1 = left + m_lengthUnderLeft + m_stemWidth
        Me.Lines("underRight").X2 = Me.Lines("underRight").X1 + m_lengthUnderRight

        'stemLeft
        Me.Lines("stemLeft").X1 = Me.Lines("underLeft").X2
        Me.Lines("stemLeft").X2 = Me.Lines("underLeft").X2

        'stemRight
        Me.Lines("stemRight").X1 = Me.Lines("underRight").X1
        Me.Lines("stemRight").X2 = Me.Lines("underRight").X1

        'stemBase
        Me.Lines("stemBase").X1 = Me.Lines("stemLeft").X1
        Me.Lines("stemBase").X2 = Me.Lines("stemBase").X1 + m_stemWidth

        ' Labels
        'width
        Me.Labels("width").SetHorizontalLeft(left + CInt(Me.Width / 2) - CInt(Me.Labels("width").Width / 2))

        'topHeight
        Me.Labels("topHeight").SetHorizontalLeft(left + 2)

        'stemHeight
        Me.Labels("stemHeight").SetHorizontalLeft(CInt(Me.Lines("stemLeft").X1) + 2)

        'stemWidth
        Me.Labels("stemWidth").SetHorizontalLeft(left + m_lengthUnderLeft + m_stemWidth \ 2 - Me.Labels("stemWidth").Width \ 2)
    End Sub

    ''' <summary>
    ''' Sets only Y coordinates. The side lines run from top down to top + topHeight, and the
    ''' undersides and stem tops start there. For example, top 10, Height 80 and stemHeight 40 put
    ''' the undersides at 50 and the stem base at 90.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        'Set the Top property
        Me.Top = top

        ' SET DIMENSION LINES FIRST
        'top line
        Me.Lines("top").Y1 = top
        Me.Lines("top").Y2 = top

        'left line
        Me.Lines("left").Y1 = top
        Me.Lines("left").Y2 = top + Me.Height - m_stemHeight

        'right line
        Me.Lines("right").Y1 = top
        Me.Lines("right").Y2 = top + Me.Height - m_stemHeight

        'underLeft
        Me.Lines("underLeft").Y1 = Me.Lines("left").Y2
        Me.Lines("underLeft").Y2 = Me.Lines("left").Y2

        'underRight
        Me.Lines("underRight").Y1 = Me.Lines("right").Y2
        Me.Lines("underRight").Y2 = Me.Lines("right").Y2

        'stemLeft
        Me.Lines("stemLeft").Y1 = Me.Lines("left").Y2
        Me.Lines("stemLeft").Y2 = Me.Lines("left").Y2 + m_stemHeight

        'stemRight
        Me.Lines("stemRight").Y1 = Me.Lines("right").Y2
        Me.Lines("stemRight").Y2 = Me.Lines("right").Y2 + m_stemHeight

        'stemBase
        Me.Lines("stemBase").Y1 = top + Me.Height
        Me.Lines("stemBase").Y2 = top + Me.Height

        'stemHeight
        Me.Labels("stemHeight").SetLocationTop(CInt(Me.Lines("underLeft").Y2) + m_stemHeight \ 2 - Me.Labels("stemHeight").Height)

        'width
        Me.Labels("width").SetLocationTop(top)

        'topHeight
        Me.Labels("topHeight").SetLocationTop(top + m_topHeight \ 2 - Me.Labels("topHeight").Height \ 2)

        'stemWidth
        Me.Labels("stemWidth").SetLocationTop(top + Me.Height - Me.Labels("stemWidth").Height)
    End Sub

    ''' <summary>
    ''' Moves the shape and every part by the same offset without recomputing the geometry, so their
    ''' relative layout stays as SetLocationLeft left it.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        'Correct the Left
        Me.Left += leftAdjustment

        For Each line As XLine In Me.Lines
            line.AdjustLocationLeft(leftAdjustment)
        Next

        For Each label As XFractionLabel In Me.Labels
            label.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Moves the shape and every part down by the same offset, in the same way as
    ''' AdjustLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        'Correct the Top
        Me.Top += topAdjustment

        For Each line As XLine In Me.Lines
            line.AdjustLocationTop(topAdjustment)
        Next

        For Each label As XFractionLabel In Me.Labels
            label.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Sets the colour on the shape and its labels. Line colours are only changed by
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)
        Me.Color = color
        For Each label As XFractionLabel In Me.Labels
            label.SetColor(color)
        Next
    End Sub

    ''' <summary>
    ''' Lines are drawn before labels, so labels paint over any line they overlap.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        'Lines
        For Each line As XLine In Me.Lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        'Labels
        For Each label As XFractionLabel In Me.Labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the dimension fields but would share the Lines and Labels references.
    ''' Both are replaced with their collections' Clone results.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As ShapeTA = DirectCast(MyBase.MemberwiseClone, ShapeTA)
        copy.Lines = DirectCast(Me.Lines.Clone(), XLineCollection)
        copy.Labels = DirectCast(Me.Labels.Clone(), XFractionLabelCollection)
        Return copy
    End Function

    ''' <summary>
    ''' The base class is disposed first. This class has no extra resources of its own to release.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
End Class
End Namespace
