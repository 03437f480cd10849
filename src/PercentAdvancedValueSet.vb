' Holds the inputs and result of one percent exercise and formats them for display in the current
' culture. It saves and loads them as attributes of a valueSet XML element using the invariant
' culture. CalculateSolution must be called after Percent or Number changes, because Solution is
' only stored, never derived when read. ReadXml reads the attributes by position, so it depends on
' the attribute order WriteXml writes.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class PercentAdvancedValueSet
    Implements ICloneable

    '-------------------------
    ' class fields
    '-------------------------
    Private _number As Decimal
    Private _percent As Decimal
    Private _solution As Decimal
    Private _currency As Boolean
    ''' <summary>
    ''' Passed by the exercise to DrawHiddenValue as the style for drawing the hidden label.
    ''' </summary>
    Private _hiddenValueStyle As Integer

    ' which column (or row) is hidden in an advanced exercise? (0 = percent, 1 = number, 2 = solution)
    Private _hiddenValue As Integer

    Private _widestPercent As Integer
    Private _widestNumber As Integer
    Private _widestAnswer As Integer

    '-------------------------
    ' public properties
    '-------------------------
    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(ByVal value As Decimal)
            _number = value
        End Set
    End Property

    Public Property Percent() As Decimal
        Get
            Return _percent
        End Get
        Set(ByVal value As Decimal)
            _percent = value
        End Set
    End Property

    Public Property Solution() As Decimal
        Get
            Return _solution
        End Get
        Set(ByVal value As Decimal)
            _solution = value
        End Set
    End Property

    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(value As Boolean)
            _currency = value
        End Set
    End Property

    Public Property HiddenValueStyle() As Integer
        Get
            Return _hiddenValueStyle
        End Get
        Set(value As Integer)
            _hiddenValueStyle = value
        End Set
    End Property

    Public Property HiddenValue() As Integer
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As Integer)
            _hiddenValue = value
        End Set
    End Property

    Public Property WidestPercent() As Integer
        Get
            Return _widestPercent
        End Get
        Set(ByVal value As Integer)
            _widestPercent = value
        End Set
    End Property

    Public Property WidestNumber() As Integer
        Get
            Return _widestNumber
        End Get
        Set(ByVal value As Integer)
            _widestNumber = value
        End Set
    End Property

    Public Property WidestAnswer() As Integer
        Get
            Return _widestAnswer
        End Get
        Set(ByVal value As Integer)
            _widestAnswer = value
        End Set
    End Property

    '-------------------------
    ' public methods
    '-------------------------
    Public Sub CalculateSolution()
        ' multiply percent (as decimal) by number to get solution
        Dim tempDec As Decimal = CDec(CDbl(Percent) * 0.01)
        Solution = tempDec * Number
    End Sub
    Public Function AcquireFormattedNumericValue() As String

        ' any value but the percent
        If Currency = True Then
            ' C2 gives the current culture's currency symbol with exactly two decimals, rounding
            ' away any further digits.
            Return Number.ToString("C2", CultureInfo.CurrentCulture)
        Else
            ' Custom format with 29 optional decimal places, enough for any Decimal scale, so
            ' nothing is rounded and trailing zeros are dropped; e.g. 12.50 shows as 12.5 and
            ' 20.000 as 20.
            Return Number.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If

    End Function

    Public Function AcquireFormattedPercent() As String
        ' Percent ignores Currency and always gets a percent sign after the culture-formatted
        ' number.
        Return Utilities.NumberToCurrentCultureFormat(Percent) & "%"
    End Function

    Public Function AcquireFormattedSolution() As String

        ' any value but the percent
        If Currency = True Then
            Return Solution.ToString("C2", CultureInfo.CurrentCulture)
        Else
            Return Solution.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If

    End Function

    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        ' A null writer is returned unchanged with nothing written.
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' The invariant culture keeps the decimal point fixed, so a file saved under one
            ' locale reads back correctly under another.
            writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Percent.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Solution.ToString(CultureInfo.InvariantCulture))
            ' CStr of a Boolean writes True or False, which CBool in ReadXml reads back.
            writer.WriteAttributeString("currency", CStr(Currency))
            ' HiddenValueStyle and the Widest fields are not written, so a loaded value set keeps
            ' whatever values those fields already hold.
            writer.WriteAttributeString("hiddenValue", HiddenValue.ToString(CultureInfo.InvariantCulture))

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then

            ' The iterator's current node must be the valueSet element. Its attributes are read
            ' strictly in WriteXml's order (number, percent, solution, currency, hiddenValue)
            ' without checking names, so reordered or missing attributes shift values into the
            ' wrong properties.
            iterator.Current.MoveToFirstAttribute()

            Number = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()

            Percent = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()

            Solution = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()

            Currency = CBool(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()

            HiddenValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End If  'not iterator is nothing
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy is a full copy here, because every field is a Decimal, Boolean or Integer
        ' value.
        Return Me.MemberwiseClone
    End Function

End Class
