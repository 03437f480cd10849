' Holds one unit-conversion exercise: an amount, a metric unit code and a US or imperial unit
' code, plus the computed answer and the question and answer text built from them.
' CalculateSolution uses ConversionDirection to decide which unit code selects the family (length,
' mass or volume). It calls the matching private converter, then fills FormattedQuestion and
' FormattedSolution. Each converter multiplies the amount by two table factors that pass through a
' shared base unit. WriteXml and ReadXml carry only the two unit codes and the amount, in a fixed
' attribute order, so direction, type, decimal places and results keep their current values after
' a load until CalculateSolution runs again.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace MetricConversion
''' <summary>
''' Every backing field is a String, Decimal or Integer, so the copy made by Clone shares no mutable
''' state with the source.
''' </summary>
Public Class MetricConversionValueSet
    Implements ICloneable

    ''' <summary>
    ''' On the MetricToUs branch this code chooses the converter family; on the other branch it is
    ''' only the target unit looked up inside the converter.
    ''' </summary>
    Public Property UnitMetric() As String
        Get
            Return _unitMetric
        End Get
        Set(ByVal value As String)
            _unitMetric = value
        End Set
    End Property
    ''' <summary>
    ''' Starts empty, so a fresh instance matches no Case in CalculateSolution and ValueConversion
    ''' stays zero.
    ''' </summary>
    Private _unitMetric As String = String.Empty

    ''' <summary>
    ''' Plays the opposite role to UnitMetric: it selects the family when converting to metric and
    ''' is the target unit otherwise.
    ''' </summary>
    Public Property UnitUS() As String
        Get
            Return _unitUS
        End Get
        Set(ByVal value As String)
            _unitUS = value
        End Set
    End Property
    Private _unitUS As String = String.Empty

    ''' <summary>
    ''' The source amount, shown unrounded in FormattedQuestion.
    ''' </summary>
    Public Property ValueConvert() As Decimal
        Get
            Return _valueConvert
        End Get
        Set(ByVal value As Decimal)
            _valueConvert = value
        End Set
    End Property
    Private _valueConvert As Decimal

    ''' <summary>
    ''' Holds the full-precision result; rounding to MaxDecimalPlaces is applied only to the text in
    ''' FormattedSolution.
    ''' </summary>
    Public Property ValueConversion() As Decimal
        Get
            Return _valueConversion
        End Get
        Set(ByVal value As Decimal)
            _valueConversion = value
        End Set
    End Property
    Private _valueConversion As Decimal

    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal value As String)
            _formattedSolution = value
        End Set
    End Property
    ''' <summary>
    ''' This field and _formattedQuestion stay Nothing until CalculateSolution first runs.
    ''' </summary>
    Private _formattedSolution As String

    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal value As String)
            _formattedQuestion = value
        End Set
    End Property
    Private _formattedQuestion As String

    ''' <summary>
    ''' Passed to Decimal.Round in CalculateSolution, which throws ArgumentOutOfRangeException for
    ''' values below 0 or above 28.
    ''' </summary>
    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(ByVal value As Integer)
            _maxDecimalPlaces = value
        End Set
    End Property
    Private _maxDecimalPlaces As Integer

    ''' <summary>
    ''' Only a value equal to ConversionDirectionEnumeration.MetricToUs takes the metric-to-US path;
    ''' every other value converts US or imperial to metric.
    ''' </summary>
    Public Property ConversionDirection() As Integer
        Get
            Return _conversionDirection
        End Get
        Set(ByVal value As Integer)
            _conversionDirection = value
        End Set
    End Property
    Private _conversionDirection As Integer

    ''' <summary>
    ''' For volume a value equal to ConversionTypeEnumeration.USCustomary selects the US tables, and
    ''' any other value selects the imperial ones.
    ''' </summary>
    Public Property ConversionType() As Integer
        Get
            Return _conversionType
        End Get
        Set(ByVal value As Integer)
            _conversionType = value
        End Set
    End Property
    Private _conversionType As Integer

    ''' <summary>
    ''' Fills ValueConversion, FormattedQuestion and FormattedSolution from the unit codes and
    ''' ValueConvert. If the selecting code matches no Case, ValueConversion keeps whatever it held
    ''' before, but both text properties are still rebuilt.
    ''' </summary>
    Public Sub CalculateSolution()

        If ConversionDirection = ConversionDirectionEnumeration.MetricToUs Then
            Select Case UnitMetric
                Case "mm", "cm",
                     "dm", "m",
                     "dam", "hm",
                     "km"

                    ' Example: 250 cm to ft gives 0.00001 km per cm times 3280.8398950131 ft per
                    ' km, which is 0.032808398950131, times 250 = 8.20209973753275.
                    ValueConversion = ConvertLengthFromMetricToUS(UnitMetric, UnitUS, ValueConvert)

                Case "mg", "cg",
                     "dg", "g",
                     "dag", "hg",
                     "kg"

                    ValueConversion = ConvertMassFromMetricToUS(UnitMetric, UnitUS, ValueConvert)

                Case "ml", "cl",
                     "dl", "l",
                     "dal", "hl",
                     "kl"

                    ' Only the volume family has separate US customary and imperial tables,
                    ' because the two systems define those units differently.
                    If ConversionType = ConversionTypeEnumeration.USCustomary Then
                        ValueConversion = ConvertVolumeFromMetricToUS(UnitMetric, UnitUS, ValueConvert)
                    Else
                        ValueConversion = ConvertVolumeFromMetricToImperial(UnitMetric, UnitUS, ValueConvert)
                    End If

            End Select
            ' The question shows the amount exactly as entered, without rounding.
            FormattedQuestion = MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(ValueConvert) & " " & UnitMetric
            ' Decimal.Round without a MidpointRounding argument rounds halves to even, so 2.345
            ' with MaxDecimalPlaces 2 becomes 2.34 and 2.355 becomes 2.36.
            FormattedSolution = MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(Decimal.Round(ValueConversion, MaxDecimalPlaces)) & " " & UnitUS
        Else
            Select Case UnitUS
                Case "in", "ft", "yd",
                     "rd", "mi"

                    ' Example: 3 ft to m is 304.800000000002 mm per ft times 0.001 m per mm times
                    ' 3 = 0.914400000000006, shown as 0.91 with two decimal places.
                    ValueConversion = ConvertLengthFromUSToMetric(UnitUS, UnitMetric, ValueConvert)

                Case "oz", "lb", "t"

                    ' Example: 2 lb to kg is 453592.369999995 mg times 0.000001 times 2 =
                    ' 0.90718473999999.
                    ValueConversion = ConvertMassFromUSToMetric(UnitUS, UnitMetric, ValueConvert)

                Case "drop", "dash",
                     "pinch", "tsp",
                     "tbsp", "fl oz",
                     "c", "pt",
                     "qt", "gal"

                    If ConversionType = ConversionTypeEnumeration.USCustomary Then
                        ' Example: 2 c to l is 236.5882365 ml times 0.001 times 2 = 0.473176473.
                        ValueConversion = ConvertVolumeFromUSToMetric(UnitUS, UnitMetric, ValueConvert)
                    Else
                        ' Example: 1 pt to l with the imperial table is 568.26125 ml times 0.001 =
                        ' 0.56826125.
                        ValueConversion = ConvertVolumeFromImperialToMetric(UnitUS, UnitMetric, ValueConvert)
                    End If
            End Select
            FormattedQuestion = MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(ValueConvert) & " " & UnitUS
            FormattedSolution = MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(Decimal.Round(ValueConversion, MaxDecimalPlaces)) & " " & UnitMetric
        End If

    End Sub

    ''' <summary>
    ''' Converts in two steps through kilometres: tempValue1 is km per source unit, tempValue2 is
    ''' target units per km scaled by tempValue1, and the amount is multiplied last. An unrecognised
    ''' code on either side leaves its factor at zero, so the result is zero.
    ''' </summary>
    Private Function ConvertLengthFromMetricToUS(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal

        'used to convert fromUnit to common unit(km)
        Dim tempValue1 As Decimal = 0

        'used to convert from common unit(km) to toUnit
        Dim tempValue2 As Decimal = 0

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "mm"
                tempValue1 = 0.000001D
            Case "cm"
                tempValue1 = 0.00001D
            Case "dm"
                tempValue1 = 0.0001D
            Case "m"
                tempValue1 = 0.001D
            Case "dam"
                tempValue1 = 0.01D
            Case "hm"
                tempValue1 = 0.1D
            Case "km"
                tempValue1 = 1D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            Case "in"
                ' Each constant here is the number of target units in one kilometre, so
                ' multiplying by tempValue1 gives target units per one source unit.
                tempValue2 = 39370.078740157D * tempValue1

            Case "ft"
                tempValue2 = 3280.8398950131D * tempValue1

            Case "yd"
                tempValue2 = 1093.6132983377D * tempValue1

            Case "rd"
                tempValue2 = 198.83878151595D * tempValue1

            Case "mi"
                tempValue2 = 0.62137119224D * tempValue1

        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue2 * fromValue

        'return value
        Return value
    End Function

    ''' <summary>
    ''' Same two-step scheme as the length converter, with kilograms as the shared unit and target
    ''' factors given per kilogram. An unmatched unit code yields zero.
    ''' </summary>
    Private Function ConvertMassFromMetricToUS(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal

        'used to convert fromUnit to common unit(kg)
        Dim tempValue1 As Decimal = 0

        'used to convert from common unit(kg) to toUnit
        Dim tempValue2 As Decimal

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "mg"
                tempValue1 = 0.000001D
            Case "cg"
                tempValue1 = 0.00001D
            Case "dg"
                tempValue1 = 0.0001D
            Case "g"
                tempValue1 = 0.001D
            Case "dag"
                tempValue1 = 0.01D
            Case "hg"
                tempValue1 = 0.1D
            Case "kg"
                tempValue1 = 1D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            Case "oz"
                tempValue2 = 35.27396194958D * tempValue1

            Case "lb"
                tempValue2 = 2.2046226218488D * tempValue1

            ' Both branches apply the same factor per kilogram, so ConversionType has no effect on
            ' the result for "t".
            Case "t"
                If ConversionType = ConversionTypeEnumeration.USCustomary Then
                    tempValue2 = 0.0011023113109244D * tempValue1
                Else
                    'convert from kg to short ton(US Customary)
                    tempValue2 = 0.0011023113109244D * tempValue1
                End If
        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue2 * fromValue

        'return value
        Return value

    End Function

    ''' <summary>
    ''' Uses kilolitres as the shared unit with US customary target factors. Example: 500 ml to fl
    ''' oz is 0.000001 times 33814.022701843 = 0.033814022701843, times 500 = 16.9070113509215.
    ''' </summary>
    Private Function ConvertVolumeFromMetricToUS(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal

        'used to convert fromUnit to common unit(kl)
        Dim tempValue1 As Decimal

        'used to convert from common unit(kl) to toUnit
        Dim tempValue2 As Decimal

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "ml"
                tempValue1 = 0.000001D
            Case "cl"
                tempValue1 = 0.00001D
            Case "dl"
                tempValue1 = 0.0001D
            Case "l"
                tempValue1 = 0.001D
            Case "dal"
                tempValue1 = 0.01D
            Case "hl"
                tempValue1 = 0.1D
            Case "kl"
                tempValue1 = 1D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            Case "drop"
                tempValue2 = 12173048.1769855D * tempValue1

            Case "dash"
                tempValue2 = 3246146.17947572D * tempValue1

            Case "pinch"
                tempValue2 = 1623073.08973786D * tempValue1

            Case "tsp"
                tempValue2 = 202884.136209D * tempValue1

            Case "tbsp"
                tempValue2 = 67628.0454034573D * tempValue1

            Case "fl oz"
                tempValue2 = 33814.022701843D * tempValue1

            Case "c"
                tempValue2 = 4226.75283773D * tempValue1

            Case "pt"
                tempValue2 = 2113.37641886519D * tempValue1

            Case "qt"
                tempValue2 = 1056.68820943259D * tempValue1

            Case "gal"
                tempValue2 = 264.172052358148D * tempValue1

        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue2 * fromValue

        'return value
        Return value
    End Function

    ''' <summary>
    ''' Same prefix table as the US customary version, but the target constants are imperial units
    ''' per kilolitre. For example, an imperial gallon factor of 219.969248299088 gives 1 kl = about
    ''' 219.97 gal.
    ''' </summary>
    Private Function ConvertVolumeFromMetricToImperial(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal

        'used to convert fromUnit to common unit(kl)
        Dim tempValue1 As Decimal

        'used to convert from common unit(kl) to toUnit
        Dim tempValue2 As Decimal

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "ml"
                tempValue1 = 0.000001D
            Case "cl"
                tempValue1 = 0.00001D
            Case "dl"
                tempValue1 = 0.0001D
            Case "l"
                tempValue1 = 0.001D
            Case "dal"
                tempValue1 = 0.01D
            Case "hl"
                tempValue1 = 0.1D
            Case "kl"
                tempValue1 = 1D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            Case "drop"
                tempValue2 = 10136182.9630489D * tempValue1

            Case "dash"
                tempValue2 = 2702982.12311441D * tempValue1

            Case "pinch"
                tempValue2 = 1351491.06155721D * tempValue1

            Case "tsp"
                tempValue2 = 168936.382694651D * tempValue1

            Case "tbsp"
                tempValue2 = 56312.1275645665D * tempValue1

            Case "fl oz"
                tempValue2 = 35195.079727854D * tempValue1

            Case "c"
                tempValue2 = 3519.507973D * tempValue1

            Case "pt"
                tempValue2 = 1759.7539863927D * tempValue1

            Case "qt"
                tempValue2 = 879.876993196351D * tempValue1

            Case "gal"
                tempValue2 = 219.969248299088D * tempValue1
        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue2 * fromValue

        'return value
        Return value

    End Function

    ''' <summary>
    ''' Reverses the direction through millimetres: tempValue1 is mm per source unit and tempValue2
    ''' is target units per mm, and both multiply the amount. An unmatched code on either side makes
    ''' the product zero.
    ''' </summary>
    Private Function ConvertLengthFromUSToMetric(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal

        'used to convert fromUnit to common unit(mm)
        Dim tempValue1 As Decimal = 0

        'used to convert from common unit(mm) to toUnit
        Dim tempValue2 As Decimal = 0

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "in"
                tempValue1 = 25.4000000000003D
            Case "ft"
                tempValue1 = 304.800000000002D
            Case "yd"
                tempValue1 = 914.400000000006D
            Case "rd"
                tempValue1 = 5029.19999999992D
            Case "mi"
                tempValue1 = 1609344.00000001D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            ' These factors are reciprocals of millimetres per metric unit; for example, 0.001
            ' means one millimetre is a thousandth of a metre.
            Case "mm"
                tempValue2 = 1D
            Case "cm"
                tempValue2 = 0.1D
            Case "dm"
                tempValue2 = 0.01D
            Case "m"
                tempValue2 = 0.001D
            Case "dam"
                tempValue2 = 0.0001D
            Case "hm"
                tempValue2 = 0.00001D
            Case "km"
                tempValue2 = 0.000001D
        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue1 * tempValue2 * fromValue

        'return value
        Return value

    End Function

    ''' <summary>
    ''' Passes through milligrams. The "t" factor is 2000 times the "lb" factor, and an unmatched
    ''' unit code leaves a zero factor and a zero result.
    ''' </summary>
    Private Function ConvertMassFromUSToMetric(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal
        'used to convert fromUnit to common unit(mg)
        Dim tempValue1 As Decimal = 0

        'used to convert from common unit(mg) to toUnit
        Dim tempValue2 As Decimal = 0

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "oz"
                tempValue1 = 28349.5231250003D
            Case "lb"
                tempValue1 = 453592.369999995D
            Case "t"
                ' 453592.37 mg per lb times 2000 = 907184740 mg, matching this constant to within
                ' its last digits.
                tempValue1 = 907184739.99999D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            Case "mg"
                tempValue2 = 1D
            Case "cg"
                tempValue2 = 0.1D
            Case "dg"
                tempValue2 = 0.01D
            Case "g"
                tempValue2 = 0.001D
            Case "dag"
                tempValue2 = 0.0001D
            Case "hg"
                tempValue2 = 0.00001D
            Case "kg"
                tempValue2 = 0.000001D
        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue1 * tempValue2 * fromValue

        'return value
        Return value

    End Function

    ''' <summary>
    ''' Passes through millilitres using US customary sizes for the source units. The metric side
    ''' reuses the same reciprocal prefix table as the length and mass converters.
    ''' </summary>
    Private Function ConvertVolumeFromUSToMetric(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal

        'used to convert fromUnit to common unit(ml)
        Dim tempValue1 As Decimal

        'used to convert from common unit(ml) to toUnit
        Dim tempValue2 As Decimal

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "drop"
                tempValue1 = 0.0821486932D
            Case "dash"
                tempValue1 = 0.3080575996D
            Case "pinch"
                tempValue1 = 0.6161151992D
            Case "tsp"
                tempValue1 = 4.9289215938D
            Case "tbsp"
                tempValue1 = 14.7867647813D
            Case "fl oz"
                tempValue1 = 29.5735295625D
            Case "c"
                tempValue1 = 236.5882365D
            Case "pt"
                tempValue1 = 473.176473D
            Case "qt"
                tempValue1 = 946.352946D
            Case "gal"
                tempValue1 = 3785.411784D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            Case "ml"
                tempValue2 = 1D
            Case "cl"
                tempValue2 = 0.1D
            Case "dl"
                tempValue2 = 0.01D
            Case "l"
                tempValue2 = 0.001D
            Case "dal"
                tempValue2 = 0.0001D
            Case "hl"
                tempValue2 = 0.00001D
            Case "kl"
                tempValue2 = 0.000001D
        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue1 * tempValue2 * fromValue

        'return value
        Return value
    End Function

    ''' <summary>
    ''' Identical in shape to the US customary version, but with imperial millilitre sizes. For
    ''' example, 1 gal is 4546.09 ml, which times 0.001 gives 4.54609 l.
    ''' </summary>
    Private Function ConvertVolumeFromImperialToMetric(fromUnit As String, toUnit As String, fromValue As Decimal) As Decimal

        'value after conversion calculations
        Dim value As Decimal

        'used to convert fromUnit to common unit(ml)
        Dim tempValue1 As Decimal

        'used to convert from common unit(ml) to toUnit
        Dim tempValue2 As Decimal

        'conversion from fromUnit to common unit
        Select Case fromUnit
            Case "drop"
                tempValue1 = 0.098656467D
            Case "dash"
                tempValue1 = 0.3699617513D
            Case "pinch"
                tempValue1 = 0.7399235026D
            Case "tsp"
                tempValue1 = 5.9193880208D
            Case "tbsp"
                tempValue1 = 17.7581640625D
            Case "fl oz"
                tempValue1 = 28.4130625D
            Case "c"
                tempValue1 = 284.130625D
            Case "pt"
                tempValue1 = 568.26125D
            Case "qt"
                tempValue1 = 1136.5225D
            Case "gal"
                tempValue1 = 4546.09D
        End Select

        'conversion from common unit to toUnit
        Select Case toUnit
            Case "ml"
                tempValue2 = 1D
            Case "cl"
                tempValue2 = 0.1D
            Case "dl"
                tempValue2 = 0.01D
            Case "l"
                tempValue2 = 0.001D
            Case "dal"
                tempValue2 = 0.0001D
            Case "hl"
                tempValue2 = 0.00001D
            Case "kl"
                tempValue2 = 0.000001D
        End Select

        'calculation from fromUnit value to toUnit value
        value = tempValue1 * tempValue2 * fromValue

        'return value
        Return value
    End Function

    ''' <summary>
    ''' Writes one valueSet element with three attributes and returns the same writer so calls can
    ''' be chained. Direction, type, decimal places and results are not written.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter

        ' With a Nothing writer nothing is written, and Nothing is returned.
        If writer IsNot Nothing Then

            'begin the value set tag
            writer.WriteStartElement("valueSet")

            'write value set information
            writer.WriteAttributeString("unitMetric", UnitMetric)
            writer.WriteAttributeString("unitUS", UnitUS)
            ' The invariant culture always writes a period as the decimal separator, so the value
            ' reads back the same on any machine culture.
            writer.WriteAttributeString("valueConvert", ValueConvert.ToString(CultureInfo.InvariantCulture))

            'end the value set tag
            writer.WriteEndElement()

        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads the attributes by position, not by name, so it depends on the order WriteXml uses:
    ''' unitMetric, then unitUS, then valueConvert. Attributes added or reordered in the source XML
    ''' would shift which value lands in which property.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            'move to attributes
            iterator.Current.MoveToFirstAttribute()

            'read unit metric
            UnitMetric = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()

            'read unit US
            UnitUS = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()

            'read value convert
            ValueConvert = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field as is; since strings are immutable and the rest are value
    ''' types, later changes to either object do not affect the other.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
End Namespace
