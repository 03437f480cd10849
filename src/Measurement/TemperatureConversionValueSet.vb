' Holds one temperature conversion exercise: the input value, the direction in Task, the computed
' result and the display text for question and answer. Set Task and ConversionValue first, then
' call CalculateConversion to fill ConvertedValue, FormattedQuestion and FormattedSolution.
' WriteXml and ReadXml hand persistence of the properties to XmlUtilities under the "General"
' name. Clone gives a copy that shares nothing mutable, since every field is a value type or an
' immutable string.
Imports System.Xml


Namespace Measurement
Public Class TemperatureConversionValueSet
    Implements ICloneable

    Private _task As Integer     '0 = F-C, 1=C-F
    Private _conversionValue As Decimal
    Private _convertedValue As Decimal
    Private _formattedSolution As String
    Private _formattedQuestion As String
    ''' <summary>
    ''' Sets how many decimals FormattedSolution shows; CalculateConversion passes it to
    ''' Decimal.Round, which only accepts 0 to 28.
    ''' </summary>
    Private _maxDecimalPlaces As Integer = 6

    <System.ComponentModel.Browsable(True)> _
    Public Property Task() As Integer
        Get
            Return _task
        End Get
        Set(ByVal value As Integer)
            _task = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    Public Property ConversionValue() As Decimal
        Get
            Return _conversionValue
        End Get
        Set(ByVal value As Decimal)
            _conversionValue = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    Public Property ConvertedValue() As Decimal
        Get
            Return _convertedValue
        End Get
        Set(ByVal value As Decimal)
            _convertedValue = value
        End Set
    End Property
    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal value As String)
            _formattedSolution = value
        End Set
    End Property
    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal value As String)
            _formattedQuestion = value
        End Set
    End Property
    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(ByVal value As Integer)
            _maxDecimalPlaces = value
        End Set
    End Property
    Public Sub CalculateConversion()
        'Task 0 = F-C, 1=C-F
        If Task = TemperatureConversionTaskEnumeration.FahrenheitToCelsius Then
            ' Any Task value other than FahrenheitToCelsius falls to the Celsius-to-Fahrenheit
            ' branch. Example: 212 gives (212 - 32) * 5 / 9 = 100, and 100 gives 68 * 5 / 9 =
            ' 37.777… in Decimal arithmetic.
            ConvertedValue = (ConversionValue - 32) * 5 / 9
            ' The question shows the input with the degree sign and its own scale letter, while
            ' the solution text carries no unit.
            FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(ConversionValue) & " " & Chr(176) & "F"
        Else
            ' Example: 100 gives 100 * 9 / 5 + 32 = 212.
            ConvertedValue = (ConversionValue * 9 / 5) + 32
            FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(ConversionValue) & " " & Chr(176) & "C"
        End If
        ' Rounding only affects the displayed text, and ConvertedValue keeps full precision;
        ' 37.7777… at 6 places shows as 37.777778. Decimal.Round rounds exact midpoints to the
        ' even digit.
        FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(Decimal.Round(ConvertedValue, MaxDecimalPlaces))
    End Sub

    Public Function WriteXml(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter
        myWriter.WriteStartElement("ValueSet")
        ' The writer returned by WriteProperties is the one used to close the element and the one
        ' returned.
        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
        myWriter.WriteEndElement()

        Return myWriter
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' A Nothing iterator is ignored and leaves every property as it was.
        If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, "General", False)
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
End Class
End Namespace
