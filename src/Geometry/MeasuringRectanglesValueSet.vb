' Holds one rectangle's raw base size and turns it into a drawn size snapped to a measuring step,
' plus exact answers as Fraction values. A caller sets BaseWidth, BaseHeight and MeasureToNearest,
' then calls SetDimensions. SetDimensions picks a step length, a minimum size and a count of steps
' per whole, then runs the same snap-and-split routine for width and then for height.
' CalculatePerimeterArea builds the perimeter and area from the two solution fractions, so its
' results are only current after SetDimensions. Only the two base sizes go to and come back from
' XML; everything else is derived or set by the caller.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Geometry

    Public Class MeasuringRectanglesValueSet
        Implements ICloneable


#Region "Variables"

        ''' <summary>
        ''' Raw size that CalculateDimension snaps; only the two base sizes are serialized.
        ''' </summary>
        Private _baseWidth As Integer
        Private _baseHeight As Integer
        ''' <summary>
        ''' Snapped size, a rounded multiple of the step length that is never below the case's
        ''' minimum once SetDimensions has run a matching case.
        ''' </summary>
        Private _width As Integer
        Private _height As Integer
        ''' <summary>
        ''' Selects the case in SetDimensions; any value other than the eight listed strings leaves
        ''' every derived value unchanged.
        ''' </summary>
        Private _measureToNearest As String
        ''' <summary>
        ''' Width expressed as a whole part plus a numerator over the steps-per-whole count, built
        ''' in CalculateWidth.
        ''' </summary>
        Private _solutionWidth As Fraction
        Private _solutionHeight As Fraction
        ''' <summary>
        ''' Filled only by CalculatePerimeterArea.
        ''' </summary>
        Private _solutionPerimeter As Fraction
        Private _solutionArea As Fraction
        ''' <summary>
        ''' Set to "cm" or "mm" for the metric cases and to an empty string for the whole and
        ''' fraction cases.
        ''' </summary>
        Private _unit As String = String.Empty
        Private _perimeter As Boolean = True
        Private _area As Boolean = True

#End Region

#Region "Properties"

        Public Property BaseWidth As Integer
            Get
                Return _baseWidth
            End Get
            Set(value As Integer)
                _baseWidth = value
            End Set
        End Property

        Public Property BaseHeight As Integer
            Get
                Return _baseHeight
            End Get
            Set(value As Integer)
                _baseHeight = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
            End Set
        End Property

        Public Property MeasureToNearest As String
            Get
                Return _measureToNearest
            End Get
            Set(value As String)
                _measureToNearest = value
            End Set
        End Property

        Public Property SolutionWidth As Fraction
            Get
                Return _solutionWidth
            End Get
            Set(value As Fraction)
                _solutionWidth = value
            End Set
        End Property

        Public Property SolutionHeight As Fraction
            Get
                Return _solutionHeight
            End Get
            Set(value As Fraction)
                _solutionHeight = value
            End Set
        End Property

        Public Property SolutionPerimeter As Fraction
            Get
                Return _solutionPerimeter
            End Get
            Set(value As Fraction)
                _solutionPerimeter = value
            End Set
        End Property

        Public Property SolutionArea As Fraction
            Get
                Return _solutionArea
            End Get
            Set(value As Fraction)
                _solutionArea = value
            End Set
        End Property

        Public Property Unit As String
            Get
                Return _unit
            End Get
            Set(value As String)
                _unit = value
            End Set
        End Property

        Public Property Perimeter As Boolean
            Get
                Return _perimeter
            End Get
            Set(value As Boolean)
                _perimeter = value
            End Set
        End Property

        Public Property Area As Boolean
            Get
                Return _area
            End Get
            Set(value As Boolean)
                _area = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Sets the dimensions and solution values based on MeasureToNearest.
        ''' </summary>
        Public Sub SetDimensions()

            ' Each case passes the minimum snapped size, the step length and the steps per whole.
            ' For "1" a whole is 100 with no sub-steps. For "1/2" and "1/4" a step is 100 divided
            ' by the denominator. From "1/8" to "1/32" the step keeps shrinking while the minimum
            ' stays 25, so the smallest rectangle is 2, 4 or 8 steps. The metric cases use 0 steps
            ' per whole, so their solution is a plain whole count.
            Select Case MeasureToNearest
                Case "cm"
                    CalculateDimensions(39, 39.37D, 0)
                    Unit = "cm"
                Case "mm"
                    CalculateDimensions(28, 3.937D, 0)
                    Unit = "mm"
                Case "1"
                    CalculateDimensions(100, 100D, 0)
                    Unit = ""
                Case "1/2"
                    CalculateDimensions(50, 50D, 2)
                    Unit = ""
                Case "1/4"
                    CalculateDimensions(25, 25D, 4)
                    Unit = ""
                Case "1/8"
                    CalculateDimensions(25, 12.5D, 8)
                    Unit = ""
                Case "1/16"
                    CalculateDimensions(25, 6.25D, 16)
                    Unit = ""
                Case "1/32"
                    CalculateDimensions(25, 3.125D, 32)
                    Unit = ""
            End Select

        End Sub

        ''' <summary>
        ''' Sets SolutionPerimeter and SolutionArea (fractions).
        ''' </summary>
        Public Sub CalculatePerimeterArea()
            ' Perimeter is 2 × (width + height), built by adding each side twice with Fraction
            ' addition. Both solution values come from SetDimensions, so call that first. A 1 1/4
            ' by 2 rectangle gives a perimeter of 6 1/2 and an area of 2 1/2.
            SolutionPerimeter = SolutionWidth + SolutionHeight + SolutionWidth + SolutionHeight
            SolutionPerimeter.Normalize(True)
            SolutionArea = SolutionWidth * SolutionHeight
            SolutionArea.Normalize(True)
        End Sub

#Region "Private Methods"

        ''' <summary>
        ''' Calculate dimension values.
        ''' </summary>
        Private Sub CalculateDimensions(minDimension As Integer, unitLength As Decimal, secondaryUnits As Integer)
            ' Width is done before height, but the two are independent: each reads only its own
            ' base size and the shared case parameters.
            CalculateWidth(minDimension, unitLength, secondaryUnits)
            CalculateHeight(minDimension, unitLength, secondaryUnits)
        End Sub

        Private Sub CalculateWidth(minDimension As Integer, unitLength As Decimal, secondaryUnits As Integer)

            ' Snaps the raw width, then counts how many steps it holds. For "1/4" (step 25, 4 per
            ' whole) with BaseWidth 130, the snap gives 125 and 125 / 25 = 5 steps. The whole part
            ' is 5 \ 4 = 1 and the numerator is 5 Mod 4 = 1, giving 1 1/4.
            Width = CalculateDimension(BaseWidth, unitLength, minDimension)
            Dim intWholeNumbers, intNumerator, intDenominator As Integer
            Dim decDividendOne As Decimal = Width / unitLength

#Disable Warning BC42016 ' Conversion from 'Decimal' to 'Integer' may cause loss of precision.
            ' Decimal-to-Integer conversion rounds to the nearest integer, with halves going to
            ' the even neighbour, rather than truncating. Width sits within half a unit of a step
            ' multiple and every step length here is at least 3.125, so this rounding recovers the
            ' step count.
            Dim intDividendOne As Integer = decDividendOne

            ' With no sub-steps (the metric and "1" cases), the step count becomes the whole
            ' number and the numerator and denominator stay 0.
            If secondaryUnits > 0 Then  'Room for fractions

                'Calculate whole numbers only.
                intWholeNumbers = intDividendOne \ secondaryUnits

                'Calculate numerator and denominator only if the remainder is more than zero.
                If (intDividendOne - intWholeNumbers) > 0 Then
                    ' When the count is an exact multiple, the numerator is set to 0 over the
                    ' denominator; for example, 8 quarter steps give 2 with 0/4.
                    intNumerator = intDividendOne Mod secondaryUnits
                    intDenominator = secondaryUnits
                End If

            Else

                'Numerator and denominator zero by default.
                intWholeNumbers = intDividendOne

            End If
#Enable Warning BC42016 ' Conversion from 'Decimal' to 'Integer' may cause loss of precision.

            ' Fraction arguments are passed as numerator, denominator and whole part, in that
            ' order.
            SolutionWidth = New Fraction(intNumerator, intDenominator, intWholeNumbers)
            SolutionWidth.Normalize(True)

        End Sub

        Private Sub CalculateHeight(minDimension As Integer, unitLength As Decimal, secondaryUnits As Integer)

            ' Same procedure as CalculateWidth, applied to BaseHeight; any change to the
            ' step-splitting logic has to be made in both.
            Height = CalculateDimension(BaseHeight, unitLength, minDimension)
            Dim intWholeNumbers, intNumerator, intDenominator As Integer
            Dim decDividendOne As Decimal = Height / unitLength

#Disable Warning BC42016 ' Conversion from 'Decimal' to 'Integer' may cause loss of precision.
            Dim intDividendOne As Integer = decDividendOne

            If secondaryUnits > 0 Then  'Room for fractions

                'Calculate whole numbers only.
                intWholeNumbers = intDividendOne \ secondaryUnits

                'Calculate numerator and denominator only if the remainder is more than zero.
                If (intDividendOne - intWholeNumbers) > 0 Then
                    intNumerator = intDividendOne Mod secondaryUnits
                    intDenominator = secondaryUnits
                End If

            Else

                'Numerator and denominator zero by default.
                intWholeNumbers = intDividendOne

            End If
#Enable Warning BC42016 ' Conversion from 'Decimal' to 'Integer' may cause loss of precision.

            SolutionHeight = New Fraction(intNumerator, intDenominator, intWholeNumbers)
            SolutionHeight.Normalize(True)

        End Sub

        Private Shared Function CalculateDimension(rawDimension As Integer, unitLength As Decimal, minDimension As Integer) As Integer

            ' Divides, rounds to the nearest step count (halves to even), multiplies back, rounds
            ' again to an Integer, then raises the result to the minimum. For "cm" (step 39.37,
            ' minimum 39) with raw 200: 200 / 39.37 ≈ 5.08 → 5 steps, and 5 × 39.37 = 196.85 →
            ' 197. For "1/8", 3 steps give 37.5 → 38. A raw size of 0 or below ends at the
            ' minimum.
            Dim decCardinal As Decimal = (rawDimension / unitLength)

#Disable Warning BC42016 ' Conversion from 'Decimal' to 'Integer' may cause loss of precision.
            Dim intCardinal As Integer = decCardinal
#Enable Warning BC42016 ' Conversion from 'Decimal' to 'Integer' may cause loss of precision.

            Dim intResult As Integer = intCardinal * unitLength
            ' The clamp keeps at least one step (cm, "1", "1/2", "1/4") or several steps (mm,
            ' "1/8" and finer), so the solution is never zero.
            If intResult < minDimension Then intResult = minDimension
            Return intResult

        End Function

#End Region

#Region "ICloneable, XPath"

        Public Function WriteXml(writer As XmlWriter) As XmlWriter
            ' Returns Nothing instead of throwing when no writer is given. Otherwise it writes one
            ' valueSet element holding only the two base sizes in invariant culture and returns
            ' the same writer.
            If writer Is Nothing Then Return Nothing
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("baseWidth", BaseWidth.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("baseHeight", BaseHeight.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
            Return writer
        End Function

        Public Sub ReadXml(iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return
            ' Attributes are read by position, not by name: the first becomes BaseWidth and the
            ' next BaseHeight, matching the order WriteXml writes them. Reordering attributes in
            ' either method breaks the round trip. Derived values are not restored here;
            ' SetDimensions has to run again with MeasureToNearest set to rebuild them.
            iterator.Current.MoveToFirstAttribute()
            BaseWidth = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            BaseHeight = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone

            ' Shallow copy: every field, including the Fraction solutions, is copied as is rather
            ' than cloned.
            Return MyBase.MemberwiseClone()

        End Function

#End Region

#End Region

    End Class

End Namespace
