' Holds one fraction problem: a fraction, its decimal value, a flag choosing whether the answer is
' shown as a decimal, and a rounding setting. CalculateSolution must run after Fraction is set so
' the formatting methods read a current DecimalValue. WriteXml and ReadXml round-trip these fields
' as a valueSet element with the fraction as its first child element. ReadXml reads attributes by
' position, so their order must match WriteXml's.
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class FractionsDecimalsValueSet
  Implements ICloneable

#Region "Class Variables"
  Private _decimalValue As Decimal
  Private _fraction As Fractions.Fraction
  Private _fractionToDecimal As Boolean
  Private _roundDecimalAnswers As Integer
#End Region

  Public Sub New()
    ' Default setting 2, which AcquireFormattedDecimal maps to four decimal places.
    _roundDecimalAnswers = 2
  End Sub

#Region "Properties"

  Public Property DecimalValue As Decimal
    Get
      Return _decimalValue
    End Get
    Set(value As Decimal)
      _decimalValue = value
    End Set
  End Property

  Public Property Fraction As Fractions.Fraction
    Get
      Return _fraction
    End Get
    Set(value As Fractions.Fraction)
      _fraction = value
    End Set
  End Property

  Public Property FractionToDecimal As Boolean
    Get
      Return _fractionToDecimal
    End Get
    Set(value As Boolean)
      _fractionToDecimal = value
    End Set

  End Property

  Public Property RoundDecimalAnswers As Integer
    Get
      Return _roundDecimalAnswers
    End Get
    Set(value As Integer)
      _roundDecimalAnswers = value
    End Set
  End Property
#End Region

#Region "Methods"

  Public Sub CalculateSolution()
    ' DecimalValue stays stale until this runs again after Fraction changes.
    DecimalValue = Fraction.ToDecimal
  End Sub


  Public Function AcquireFormattedSolution() As String
    If FractionToDecimal Then
      Return AcquireFormattedDecimal()
    Else
      Return Fraction.ToString
    End If
  End Function

  Public Function AcquireFormattedDecimal() As String

    If FractionToDecimal Then

      ' The setting is an index, not a digit count: 0 rounds to 2 places, 1 to 3 and 2 to 4, so
      ' 1/3 with setting 1 gives 0.333.
      Select Case RoundDecimalAnswers
        Case 0
          Dim r As Decimal = Decimal.Round(DecimalValue, 2)
          Return Utilities.NumberToCurrentCultureFormat(r)
        Case 1
          Dim r As Decimal = Decimal.Round(DecimalValue, 3)
          Return Utilities.NumberToCurrentCultureFormat(r)
        Case 2
          Dim r As Decimal = Decimal.Round(DecimalValue, 4)
          Return Utilities.NumberToCurrentCultureFormat(r)
      End Select
      ' Any other setting, such as 3 or -1, yields a formatted zero instead of the value.
      Return Utilities.NumberToCurrentCultureFormat(Decimal.Zero)
    Else
      ' When the answer is a fraction, the decimal is always shown to 3 places, whatever the
      ' setting.
      Dim r As Decimal = Decimal.Round(DecimalValue, 3)
      Return Utilities.NumberToCurrentCultureFormat(r)
    End If
  End Function

  Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
    If writer IsNot Nothing Then
      writer.WriteStartElement("valueSet")
      writer.WriteAttributeString("fractionToDecimal", CStr(FractionToDecimal))
      ' Invariant culture keeps the stored decimal independent of the machine's culture.
      writer.WriteAttributeString("decimalValue", DecimalValue.ToString(Globalization.CultureInfo.InvariantCulture))
      writer.WriteAttributeString("roundDecimal", CStr(RoundDecimalAnswers))
      writer = Fraction.WriteXml(writer)
      writer.WriteEndElement()
    End If
    Return writer
  End Function

  Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)
    If iterator IsNot Nothing Then

      ' First we extract the value set attributes
      iterator.Current.MoveToFirstAttribute()
      ' Position order here is fractionToDecimal, decimalValue, roundDecimal, as written by
      ' WriteXml.
      FractionToDecimal = CBool(iterator.Current.Value)
      iterator.Current.MoveToNextAttribute()
      DecimalValue = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
      iterator.Current.MoveToNextAttribute()
      Dim rd As Integer
      ' An unparsable value falls back to 0, meaning two places, not the constructor's default of
      ' 2.
      If Integer.TryParse(iterator.Current.Value, rd) Then
        RoundDecimalAnswers = rd
      Else
        ' Default setting
        RoundDecimalAnswers = 0
      End If

      ' Now we are ready to read the Fraction's attributes
      iterator.Current.MoveToParent()
      ' Takes the first child element as the fraction and assumes its first three attributes are
      ' whole number, numerator and denominator.
      Dim subIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
      subIterator.MoveNext()

      subIterator.Current.MoveToFirstAttribute()

      Dim wholeNumber As Integer = Utilities.IntegerStringToInvariantInteger(subIterator.Current.Value)
      subIterator.Current.MoveToNextAttribute()
      Dim numerator As Integer = Utilities.IntegerStringToInvariantInteger(subIterator.Current.Value)
      subIterator.Current.MoveToNextAttribute()
      Dim denominator As Integer = Utilities.IntegerStringToInvariantInteger(subIterator.Current.Value)
      ' The constructor takes numerator, denominator, whole number: not the reading order.
      Fraction = New Fractions.Fraction(CLng(numerator), CLng(denominator), CLng(wholeNumber))

    End If

  End Sub

#End Region

#Region "Interface Implementation"

  ' ICloneable
  Public Function Clone() As Object Implements ICloneable.Clone

    Dim FDVS As FractionsDecimalsValueSet = DirectCast(Me.MemberwiseClone, FractionsDecimalsValueSet)
    ' MemberwiseClone copies the fraction reference, so it is replaced with the result of
    ' Fraction.Clone.
    FDVS.Fraction = CType(Fraction.Clone, Fractions.Fraction)

    Return FDVS

  End Function

#End Region

End Class
