' Holds one place-value question: a decimal value, its digit breakdown, the randomly chosen digit
' and the answer text. ValueToDigits must run first, because DetermineSelectedDigitIndex and
' SelectPlaceValue both read DigitizedNumber.Digits. SelectPlaceValue then sets Solution from the
' selected digit and PlaceValueNames. The XML form stores only the value and the selected index,
' so after ReadXml the digits must be rebuilt with ValueToDigits.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Public Class PlaceValueValueSet
    Implements ICloneable

    Private _decimalValue As Decimal
    Private _decimalPlaces As Integer
    Private _digitizedNumber As New PlaceValueDigitizedNumber
    Private _placeValueNames As New MyCollections.TCollection(Of PlaceValueName)
    Private _solution As String
    Private _selectedDigitIndex As Integer
    Private _includeNumberValue As Boolean

    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal value As Decimal)
            _decimalValue = value
        End Set
    End Property
    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property
    Public Property DigitizedNumber() As PlaceValueDigitizedNumber
        Get
            Return _digitizedNumber
        End Get
        Set(ByVal value As PlaceValueDigitizedNumber)
            _digitizedNumber = value
        End Set
    End Property
    Public Property PlaceValueNames() As MyCollections.TCollection(Of PlaceValueName)
        Get
            Return _placeValueNames
        End Get
        Set(ByVal value As MyCollections.TCollection(Of PlaceValueName))
            _placeValueNames = value
        End Set
    End Property
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property
    Public Property SelectedDigitIndex() As Integer
        Get
            Return _selectedDigitIndex
        End Get
        Set(ByVal value As Integer)
            _selectedDigitIndex = value
        End Set
    End Property
    Public Property IncludeNumberValue() As Boolean
        Get
            Return _includeNumberValue
        End Get
        Set(ByVal value As Boolean)
            _includeNumberValue = value
        End Set
    End Property
    Public Sub ValueToDigits()
        Dim myValue = MyMath.Utilities.RemoveTrailingZerosInDecimal(DecimalValue)
        Dim decPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(myValue)

        ' DecimalPlaces has to be set before FormattedValue runs, because that method builds its
        ' format string from it. For example, 12.500 is trimmed to 12.5, which gives 1 place and
        ' the format N1 or F1.
        DecimalPlaces = decPlaces
        DigitizedNumber.NumberToDigits(FormattedValue, decPlaces)
    End Sub
    Public Sub DetermineSelectedDigitIndex()
        Dim r As Integer
        Dim loops As Integer = 0

        Do
            ' The loop tries at most 101 random positions, skipping non-numeric entries in the
            ' digit list. If none are numeric, SelectedDigitIndex keeps its previous value.
            r = MyMath.Utilities.GetRandomInteger(0, DigitizedNumber.Digits.Count)
            If DigitizedNumber.Digits(r).IsNumericValue Then
                SelectedDigitIndex = r
                Exit Do
            End If
            loops += 1
        Loop While loops <= 100

    End Sub
    Public Sub SelectPlaceValue()
        Dim i As Integer

        ' Every digit is cleared first, so exactly one digit ends up selected when the index is
        ' valid.
        For i = 0 To DigitizedNumber.Digits.Count - 1
            DigitizedNumber.Digits(i).Selected = False
        Next

        Try
            Dim digit = DigitizedNumber.Digits(SelectedDigitIndex)
            digit.Selected = True
            Solution = PlaceValueUtilities.GetSelectedPlaceValue(digit, PlaceValueNames, IncludeNumberValue)

        Catch ex As ArgumentOutOfRangeException
            Solution = "Error"
        End Try

    End Sub
    Private Function FormattedValue() As String
        ' With grouping on, N adds culture group separators; for example, 12345.5 with N1 gives
        ' "12,345.5" under en-US.
        If FormWorkspace.AppSettings.DigitGrouping Then
            Dim form As String = "N" & CStr(DecimalPlaces)
            Return DecimalValue.ToString(form, CultureInfo.CurrentCulture)
        Else
            ' Without grouping, the F format still uses the current culture and takes the
            ' place count from DecimalPlaces.
            Dim form As String = "F" & CStr(DecimalPlaces)
            Return DecimalValue.ToString(form, CultureInfo.CurrentCulture)
        End If
    End Function

    Public Sub Clear()
        DigitizedNumber.Clear()
    End Sub

    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Return Nothing
        writer.WriteStartElement("valueSet")
        ' The invariant culture keeps the saved text independent of the machine's locale when it
        ' is read back.
        writer.WriteAttributeString("value", DecimalValue.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("selectedDigitIndex", SelectedDigitIndex.ToString(CultureInfo.InvariantCulture))
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ' Attributes are read by position, not by name, so ReadXml depends on WriteXml writing
        ' value before selectedDigitIndex.
        iterator.Current.MoveToFirstAttribute()
        DecimalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        SelectedDigitIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone is shallow, so the clone shares the PlaceValueNames collection.
        ' DigitizedNumber is cloned separately so that digit selection on the copy does not alter
        ' the original.
        Dim nv As PlaceValueValueSet = CType(MemberwiseClone(), PlaceValueValueSet)
        nv.DigitizedNumber = CType(DigitizedNumber.Clone, PlaceValueDigitizedNumber)
        Return nv
    End Function

End Class
