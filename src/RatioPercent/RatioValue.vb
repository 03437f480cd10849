' Holds one ratio conversion item: a Fraction, its text as ratio, fraction, decimal and percent, a
' letter label, and a hidden flag for each form. CalculateConversions derives all the text from
' the Fraction, and HideValues then leaves one chosen form visible. WriteXml and ReadXml save and
' restore the text and flags but not the Fraction, with ReadXml reading attributes in the order
' WriteXml writes them.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace RatioPercent
Public Class RatioValue
   Implements System.ICloneable
   ''' <summary>
   ''' Source of every converted string; only CalculateConversions reads it, and it is not written
   ''' to XML.
   ''' </summary>
   Private _fraction As Fraction
   Private _indexValue As String
   Private _ratioValue As String
   Private _percentValue As String
   Private _decimalValue As String
   Private _fractionValue As String
   Private _ratioHidden As Boolean
   Private _percentHidden As Boolean
   Private _decimalHidden As Boolean
   Private _fractionHidden As Boolean

   Public Property Fraction() As Fraction
      Get
         Return _fraction
      End Get
      Set(ByVal Value As Fraction)
         _fraction = Value
      End Set
   End Property
   Public Property IndexValue() As String
      Get
         Return _indexValue
      End Get
      Set(ByVal Value As String)
         _indexValue = Value
      End Set
   End Property
   Public Property Ratio() As String
      Get
         Return _ratioValue
      End Get
      Set(ByVal Value As String)
         _ratioValue = Value
      End Set
   End Property
   Public Property PercentValue() As String
      Get
         Return _percentValue
      End Get
      Set(ByVal Value As String)
         _percentValue = Value
      End Set
   End Property
   Public Property DecimalValue() As String
      Get
         Return _decimalValue
      End Get
      Set(ByVal Value As String)
         _decimalValue = Value
      End Set
   End Property
   Public Property FractionValue() As String
      Get
         Return _fractionValue
      End Get
      Set(ByVal Value As String)
         _fractionValue = Value
      End Set
   End Property
   Public Property RatioHidden As Boolean
      Get
         Return _ratioHidden
      End Get
      Set(Value As Boolean)
         _ratioHidden = Value
      End Set
   End Property
   Public Property PercentHidden As Boolean
      Get
         Return _percentHidden
      End Get
      Set(Value As Boolean)
         _percentHidden = Value
      End Set
   End Property
   Public Property DecimalHidden As Boolean
      Get
         Return _decimalHidden
      End Get
      Set(Value As Boolean)
         _decimalHidden = Value
      End Set
   End Property
   Public Property FractionHidden As Boolean
      Get
         Return _fractionHidden
      End Get
      Set(Value As Boolean)
         _fractionHidden = Value
      End Set
   End Property

   ''' <summary>
   ''' Builds every text form from the Fraction. In PartToWhole mode the denominator is taken as the
   ''' other part, so the whole is numerator plus denominator: a ratio of 1:2 gives fraction 1/3,
   ''' decimal 0.333 and percent 33.3%. The ratio text is numerator:denominator in both modes. CStr
   ''' formats with the current culture, so the decimal separator can vary.
   ''' </summary>
   Public Sub CalculateConversions(index As Integer, ratioAs As RatioConversionsRatioAsEnumeration)
      IndexValue = Utilities.GetLetterForNumber(index).ToLower(CultureInfo.CurrentCulture) + "."

      Dim conversion As Decimal
      If ratioAs = RatioConversionsRatioAsEnumeration.PartToWhole Then
         FractionValue = CStr(Fraction.Numerator) & "/" & CStr(Fraction.Denominator + Fraction.Numerator)
         conversion = CType(Fraction.Numerator / (Fraction.Denominator + Fraction.Numerator), Decimal)
      Else
         FractionValue = CStr(Fraction.Numerator) & "/" & CStr(Fraction.Denominator)
         conversion = CType(Fraction.Numerator / Fraction.Denominator, Decimal)
      End If
      Ratio = CStr(Fraction.Numerator) & ":" & CStr(Fraction.Denominator)
      ' Decimal.Round rounds midpoints to even, so 0.0625 becomes 0.062; the percent is built from
      ' the same rounded value, so both forms agree.
      DecimalValue = CStr(Decimal.Round(conversion, 3))
      Dim newPercent As Decimal = Decimal.Round(conversion, 3) * 100
      Dim newWholePercent As Integer = Decimal.ToInt32(newPercent)
      ' Decimal.ToInt32 truncates, so a non-zero remainder means a fractional percent. 0.375 gives
      ' 37.5 - 37 = 0.5, shown as "37.5%"; 0.6 gives 60.000 - 60 = 0, shown as "60%".
      If (newPercent) - (newWholePercent) > 0 Then
         PercentValue = CStr(Decimal.Round(newPercent, 1)) & My.Resources.Resources.SymbolPercent
      Else
         PercentValue = CStr(newWholePercent) & My.Resources.Resources.SymbolPercent
      End If
   End Sub
   ''' <summary>
   ''' Hides all four forms, then unhides the one chosen. Mixed picks one at random, and an unlisted
   ''' option or a Mixed draw outside 0 to 3 leaves all four hidden.
   ''' </summary>
   Public Sub HideValues(displayedValues As RatioConversionsDisplayedValuesEnumeration)
      PercentHidden = True
      DecimalHidden = True
      FractionHidden = True
      RatioHidden = True
      Select Case displayedValues
         Case RatioConversionsDisplayedValuesEnumeration.Percent
            PercentHidden = False
         Case RatioConversionsDisplayedValuesEnumeration.Decimals
            DecimalHidden = False
         Case RatioConversionsDisplayedValuesEnumeration.Fraction
            FractionHidden = False
         Case RatioConversionsDisplayedValuesEnumeration.Ratio
            RatioHidden = False
         Case RatioConversionsDisplayedValuesEnumeration.Mixed
            Select Case Utilities.GetRandomInteger(0, 4)
               Case 0
                  PercentHidden = False
               Case 1
                  DecimalHidden = False
               Case 2
                  FractionHidden = False
               Case 3
                  RatioHidden = False
            End Select
      End Select
   End Sub

   ''' <summary>
   ''' Writes an empty ratioValues element with every value as an attribute in alphabetical order,
   ''' and booleans become True or False through CStr. A Nothing writer writes nothing and is
   ''' returned as is.
   ''' </summary>
   Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
      If writer IsNot Nothing Then
         writer.WriteStartElement("ratioValues")
         writer.WriteAttributeString("decimalHidden", CStr(_decimalHidden))
         writer.WriteAttributeString("decimalValue", _decimalValue)
         writer.WriteAttributeString("fractionHidden", CStr(_fractionHidden))
         writer.WriteAttributeString("fractionValue", _fractionValue)
         writer.WriteAttributeString("indexValue", _indexValue)
         writer.WriteAttributeString("percentHidden", CStr(_percentHidden))
         writer.WriteAttributeString("percentValue", _percentValue)
         writer.WriteAttributeString("ratioHidden", CStr(_ratioHidden))
         writer.WriteAttributeString("ratioValue", _ratioValue)
         writer.WriteEndElement()
      End If
      Return writer
   End Function
   ''' <summary>
   ''' Reads by position, not by name, so the current node must be a ratioValues element whose
   ''' attributes come in the order WriteXml writes them. Renaming, adding or reordering attributes
   ''' on one side breaks the other. CBool turns the saved True or False back into flags, and
   ''' _fraction is left unchanged.
   ''' </summary>
   Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
      If iterator IsNot Nothing Then
         iterator.Current.MoveToFirstAttribute()
         _decimalHidden = CBool(iterator.Current.Value)
         iterator.Current.MoveToNextAttribute()
         _decimalValue = iterator.Current.Value
         iterator.Current.MoveToNextAttribute()
         _fractionHidden = CBool(iterator.Current.Value)
         iterator.Current.MoveToNextAttribute()
         _fractionValue = iterator.Current.Value
         iterator.Current.MoveToNextAttribute()
         _indexValue = iterator.Current.Value
         iterator.Current.MoveToNextAttribute()
         _percentHidden = CBool(iterator.Current.Value)
         iterator.Current.MoveToNextAttribute()
         _percentValue = iterator.Current.Value
         iterator.Current.MoveToNextAttribute()
         _ratioHidden = CBool(iterator.Current.Value)
         iterator.Current.MoveToNextAttribute()
         _ratioValue = iterator.Current.Value
      End If
   End Sub
   ''' <summary>
   ''' A copy with its own strings and flags; the Fraction, which is only read, is shared.
   ''' </summary>
   Public Function Clone() As Object Implements ICloneable.Clone
      Return MemberwiseClone()
   End Function
End Class
End Namespace
