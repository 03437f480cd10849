Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions

    ''' <summary>
    ''' A mixed number: CardinalNumber and Numerator/Denominator. A whole number has numerator and
    ''' denominator 0. A negative value carries its sign on the cardinal number, or on the
    ''' numerator when the cardinal number is 0.
    ''' </summary>
    <Serializable()>
    Partial Public Class Fraction
        Implements ICloneable, IWriteRead

        ''' <summary>
        ''' Numerator and Denominator are 0 together for a whole number, and ImproperDenominator
        ''' counts a Denominator of 0 as 1.
        ''' </summary>
        Public Property Numerator As Long
        Public Property Denominator As Long
        Public Property CardinalNumber As Long
        ''' <summary>True shows a zero cardinal number as "0" beside the fraction.</summary>
        Public Property AllowCardinalNumberZero As Boolean
        Public Property HiddenNumerator As Boolean
        Public Property HiddenDenominator As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stores the three parts as given, with no sign check or reduction; Normalize brings such
        ''' a value into the mixed form.
        ''' </summary>
        Public Sub New(ByVal numerator As Long, ByVal denominator As Long, ByVal cardinalNumber As Long)
            Me.Numerator = numerator
            Me.Denominator = denominator
            Me.CardinalNumber = cardinalNumber
        End Sub

        ''' <summary>The fraction numerator/denominator with no cardinal number.</summary>
        Public Sub New(ByVal numerator As Long, ByVal denominator As Long)
            Me.New(numerator, denominator, 0)
        End Sub

        ''' <summary>
        ''' The fraction of a decimal value, in tenths, hundredths, ... or, with inThirds, in the
        ''' nearest third (0.33 gives 1/3).
        ''' </summary>
        Public Sub New(ByVal value As Decimal, ByVal inThirds As Boolean)
            ' Decimal.Truncate cuts toward zero, so -1.5 gives whole -1 and part 0.5; the part is
            ' made positive and the sign stays on the cardinal number.
            Dim whole As Decimal = Decimal.Truncate(value)
            Dim part As Decimal = Math.Abs(value - whole)
            CardinalNumber = CLng(whole)
            ' A whole decimal leaves Numerator and Denominator at 0, the whole-number form.
            If part = 0 Then Return
            If inThirds Then
                ' Example: 2.67 gives part 0.67, and 0.67 × 3 = 2.01 rounds to 2, so the result is
                ' 2 2/3.
                Numerator = CLng(Math.Round(part * 3, MidpointRounding.AwayFromZero))
                Denominator = 3
            Else
                Denominator = 1
                ' Shifts the part one decimal digit at a time until no fraction is left: 0.75
                ' becomes 7.5 over 10, then 75 over 100. The result is not reduced, and the loop
                ' ends because a Decimal has finitely many digits.
                Do While part <> Decimal.Truncate(part)
                    part *= 10
                    Denominator *= 10
                Loop
                Numerator = CLng(part)
            End If
            ' Rounding to thirds can reach a whole: 0.99 × 3 = 2.97 rounds to 3, giving 3/3. That
            ' is carried as one more unit away from zero, so -0.99 gives -1.
            If Numerator = Denominator Then
                CardinalNumber += If(value < 0, -1, 1)
                Numerator = 0
                Denominator = 0
            ElseIf value < 0 AndAlso CardinalNumber = 0 Then
                Numerator = -Numerator
            End If
        End Sub

        ''' <summary>
        ''' Euclid's algorithm on absolute values, so the result is never negative. Gcd(a, 0) is |a|
        ''' and Gcd(0, 0) is 0, so callers guard against zero before dividing by it.
        ''' </summary>
        Private Shared Function Gcd(ByVal a As Long, ByVal b As Long) As Long
            a = Math.Abs(a)
            b = Math.Abs(b)
            Do While b <> 0
                Dim t As Long = a Mod b
                a = b
                b = t
            Loop
            Return a
        End Function

        Private ReadOnly Property IsNegative As Boolean
            Get
                ' Follows the sign rule of the class: the cardinal number's sign counts when it is
                ' nonzero, otherwise the numerator's sign counts.
                Return CardinalNumber < 0 OrElse (CardinalNumber = 0 AndAlso Numerator < 0)
            End Get
        End Property

        ''' <summary>The value as one signed improper numerator over ImproperDenominator.</summary>
        Private Function ImproperNumerator() As Long
            ' Works on magnitudes and applies the sign once at the end. For -2 1/3 it computes 2 ×
            ' 3 + 1 = 7 and returns -7; for a whole 5 it computes 5 × 1 + 0 = 5.
            Dim n As Long = Math.Abs(CardinalNumber) * ImproperDenominator() + Math.Abs(Numerator)
            Return If(IsNegative, -n, n)
        End Function

        Private Function ImproperDenominator() As Long
            ' Never returns 0 or a negative number, so the arithmetic and comparisons that
            ' multiply by it keep their sign.
            Return If(Denominator = 0, 1, Math.Abs(Denominator))
        End Function

        Private Sub SetValue(ByVal signedNumerator As Long, ByVal positiveDenominator As Long)
            ' Leaves an improper fraction with the sign on the numerator, which ImproperNumerator
            ' reads back as the same value.
            CardinalNumber = 0
            Numerator = signedNumerator
            Denominator = positiveDenominator
        End Sub

        Public Function ToDecimal() As Decimal
            ' Example: -2 1/3 gives -7 / 3.
            Return CDec(ImproperNumerator()) / ImproperDenominator()
        End Function

        Public Sub ToLowestTerms()
            ' Whole numbers and zero numerators are left as they are. Gcd works on magnitudes, so
            ' the numerator keeps its sign: -2/4 becomes -1/2.
            If Numerator = 0 OrElse Denominator = 0 Then Return
            Dim divisor As Long = Gcd(Numerator, Denominator)
            Numerator \= divisor
            Denominator \= divisor
        End Sub

        Public Sub NormalizeNumerator()
            ToLowestTerms()
        End Sub

        Public Sub ToImproperFraction()
            ' With a zero cardinal number the value is already a single fraction; otherwise 2 3/4,
            ' for example, becomes 11/4.
            If CardinalNumber = 0 Then Return
            SetValue(ImproperNumerator(), ImproperDenominator())
        End Sub

        ''' <summary>Carries the whole part of the numerator into the cardinal number.</summary>
        Public Sub ToMixedNumber()
            ' A whole number has no fraction part to carry from.
            If Denominator = 0 Then Return
            Dim n As Long = ImproperNumerator(), d As Long = ImproperDenominator()
            Dim negative As Boolean = n < 0
            n = Math.Abs(n)
            ' Example: -11/4 gives n = 11, cardinal number 2 and numerator 3 over 4, and then the
            ' sign goes back on the cardinal number: -2 3/4. For -3/4 the cardinal number is 0, so
            ' the sign goes on the numerator instead.
            CardinalNumber = n \ d
            Numerator = n Mod d
            Denominator = d
            If negative Then
                If CardinalNumber <> 0 Then CardinalNumber = -CardinalNumber Else Numerator = -Numerator
            End If
        End Sub

        ''' <summary>
        ''' A mixed number with a positive denominator; in lowest terms when lowestTerms is set.
        ''' A whole result has numerator and denominator 0.
        ''' </summary>
        Public Sub Normalize(ByVal lowestTerms As Boolean)
            ' The sign of a negative denominator moves to the numerator first, because
            ' ImproperDenominator drops the denominator's sign. Example: 6/-4 becomes -6/4, then
            ' -1 2/4, then -1 1/2.
            If Denominator < 0 Then
                Denominator = -Denominator
                Numerator = -Numerator
            End If
            ToMixedNumber()
            If lowestTerms Then ToLowestTerms()
            ' Clears the leftover denominator, so an exact whole such as 8/4 ends as 2 with 0/0.
            If Numerator = 0 Then Denominator = 0
        End Sub

        ''' <summary>Keeps the whole number only.</summary>
        Public Sub ToStandAloneWholeNumber()
            ' Drops the fraction part without rounding: 2 3/4 becomes 2.
            Numerator = 0
            Denominator = 0
        End Sub

        Public Sub ToNegative()
            ' Zero is left unchanged, because it has no nonzero part to carry a sign.
            If IsNegative Then Return
            If CardinalNumber <> 0 Then CardinalNumber = -CardinalNumber Else Numerator = -Numerator
        End Sub

        ''' <summary>
        ''' Builds an improper result with cardinal number 0 and the sign on the numerator; the
        ''' operators return it in this unreduced form.
        ''' </summary>
        Private Shared Function FromImproper(ByVal n As Long, ByVal d As Long) As Fraction
            If d < 0 Then
                n = -n
                d = -d
            End If
            Dim result As New Fraction(n, d, 0)
            Return result
        End Function

        Public Shared Operator +(ByVal f1 As Fraction, ByVal f2 As Fraction) As Fraction
            ' Dividing by the gcd of the denominators makes the common denominator their lcm.
            ' Example: 1/4 + 1/6 gives g = 2, then (6 + 4) \ 2 = 5 over 24 \ 2 = 12, so 5/12. The
            ' gcd divides both products exactly.
            Dim g As Long = Gcd(f1.ImproperDenominator(), f2.ImproperDenominator())
            Return FromImproper((f1.ImproperNumerator() * f2.ImproperDenominator() + f2.ImproperNumerator() * f1.ImproperDenominator()) \ g, f1.ImproperDenominator() * f2.ImproperDenominator() \ g)
        End Operator

        Public Shared Operator -(ByVal f1 As Fraction, ByVal f2 As Fraction) As Fraction
            ' Uses the same lcm step as addition: 1/4 - 1/6 gives (6 - 4) \ 2 = 1 over 12.
            Dim g As Long = Gcd(f1.ImproperDenominator(), f2.ImproperDenominator())
            Return FromImproper((f1.ImproperNumerator() * f2.ImproperDenominator() - f2.ImproperNumerator() * f1.ImproperDenominator()) \ g, f1.ImproperDenominator() * f2.ImproperDenominator() \ g)
        End Operator

        Public Shared Operator *(ByVal f1 As Fraction, ByVal f2 As Fraction) As Fraction
            ' The product is left unreduced: 1 1/2 × 2/3 is 3/2 × 2/3, which gives 6/6.
            Return FromImproper(f1.ImproperNumerator() * f2.ImproperNumerator(), f1.ImproperDenominator() * f2.ImproperDenominator())
        End Operator

        Public Shared Operator /(ByVal f1 As Fraction, ByVal f2 As Fraction) As Fraction
            ' Multiplies by the reciprocal. A negative divisor gives a negative denominator here,
            ' and FromImproper moves that sign onto the numerator.
            Return FromImproper(f1.ImproperNumerator() * f2.ImproperDenominator(), f1.ImproperDenominator() * f2.ImproperNumerator())
        End Operator

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Every field is a Long or a Boolean value, so the copy shares nothing with the
            ' original.
            Return MemberwiseClone()
        End Function

        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
            ' With no writer, nothing is written and Nothing is returned.
            If writer IsNot Nothing Then
                writer.WriteStartElement("fraction")
                ' The activities' readers take the attributes by position in this order.
                writer.WriteAttributeString("cardinalNumber", CardinalNumber.ToString(CultureInfo.InvariantCulture))
                ' Numbers use the invariant culture so a file reads the same in any locale. CStr
                ' writes the Booleans as "True" or "False", the text that ReadXml compares
                ' against.
                writer.WriteAttributeString("numerator", Numerator.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("denominator", Denominator.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("hiddenNumerator", CStr(HiddenNumerator))
                writer.WriteAttributeString("hiddenDenominator", CStr(HiddenDenominator))
                writer.WriteAttributeString("allowCardinalNumberZero", CStr(AllowCardinalNumberZero))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Reads the fraction element the iterator stands on, or else its first fraction child.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator Is Nothing OrElse iterator.Current Is Nothing Then Return
            ' Works on a clone, so moving to a child does not move the caller's iterator.
            Dim nav As XPathNavigator = iterator.Current.Clone()
            If nav.LocalName <> "fraction" Then
                ' Looks in the current element's namespace. If no fraction child is found, the
                ' object is left unchanged.
                Dim children As XPathNodeIterator = nav.SelectChildren("fraction", nav.NamespaceURI)
                If Not children.MoveNext() Then Return
                nav = children.Current
            End If
            ' Attributes are found by name, so their order does not matter here. A missing or
            ' non-numeric attribute reads as 0 (see ReadLong).
            Numerator = ReadLong(nav, "numerator")
            Denominator = ReadLong(nav, "denominator")
            CardinalNumber = ReadLong(nav, "cardinalNumber")
            ' Only the exact text "True" sets a flag; a missing attribute reads as an empty string
            ' and gives False.
            AllowCardinalNumberZero = nav.GetAttribute("allowCardinalNumberZero", String.Empty) = CStr(True)
            HiddenNumerator = nav.GetAttribute("hiddenNumerator", String.Empty) = CStr(True)
            HiddenDenominator = nav.GetAttribute("hiddenDenominator", String.Empty) = CStr(True)
        End Sub

        Private Shared Function ReadLong(ByVal nav As XPathNavigator, ByVal name As String) As Long
            Dim value As Long
            ' TryParse sets value to 0 when parsing fails, so 0 is returned in that case.
            Long.TryParse(nav.GetAttribute(name, String.Empty), NumberStyles.Integer, CultureInfo.InvariantCulture, value)
            Return value
        End Function

    End Class

End Namespace
