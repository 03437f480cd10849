' Holds one basic percent problem: a whole-number percent and value, the computed solution,
' whether amounts show as currency, and which part is hidden and in what style. CalculateSolution
' has to run after Percent or NumericValue change, because Solution is stored rather than computed
' on read. The Formatted methods turn values into current-culture text for display. WriteXml and
' ReadXml store them with the invariant culture, so saved numbers read back the same under any
' locale.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities

''' <summary>
''' Stores values used in creating a Basic Percent problem set.
''' </summary>
Public Class PercentBasicValueSet
    Implements ICloneable

#Region " Private Members "
    Private _numericValue As Integer
    Private _percent As Integer
    Private _solution As Double
    Private _currency As Boolean
    ''' <summary>
    ''' Passed unchanged to the label's DrawHiddenValue by the exercise; it is not among the
    ''' attributes WriteXml saves.
    ''' </summary>
    Private _hiddenValueStyle As Integer
    Private _hiddenValue As Integer
    Private _widestPercent As Integer
    Private _widestNumber As Integer
    Private _widestAnswer As Integer
#End Region    ' Private Members

#Region " Properties "
    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal Value As Integer)
            _numericValue = Value
        End Set
    End Property

    Public Property Percent() As Integer
        Get
            Return _percent
        End Get
        Set(ByVal Value As Integer)
            _percent = Value
        End Set
    End Property

    Public Property Solution() As Double
        Get
            Return _solution
        End Get
        Set(ByVal Value As Double)
            _solution = Value
        End Set
    End Property

    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal Value As Boolean)
            _currency = Value
        End Set
    End Property

    Public Property HiddenValueStyle() As Integer
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal Value As Integer)
            _hiddenValueStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' 0-Percent, 1-Number, 2-Solution
    ''' </summary>
    Public Property HiddenValue() As Integer
        Get
            Return _hiddenValue
        End Get
        Set(ByVal Value As Integer)
            _hiddenValue = Value
        End Set
    End Property

    Public Property WidestPercent() As Integer
        Get
            Return _widestPercent
        End Get
        Set(ByVal Value As Integer)
            _widestPercent = Value
        End Set
    End Property

    Public Property WidestNumber() As Integer
        Get
            Return _widestNumber
        End Get
        Set(ByVal Value As Integer)
            _widestNumber = Value
        End Set
    End Property

    Public Property WidestAnswer() As Integer
        Get
            Return _widestAnswer
        End Get
        Set(ByVal Value As Integer)
            _widestAnswer = Value
        End Set
    End Property
#End Region    ' Properties

#Region " Constructor "
    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region    ' Constructor

    ''' <summary>
    ''' Solution is Percent / 100 times NumericValue. For example, Percent 50 and NumericValue 80
    ''' give 0.5 * 80 = 40. The result can be fractional, which is why Solution is a Double.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim percentFactor As Double = Me.Percent * 0.01
        Dim solutionValue As Double = percentFactor * Me.NumericValue
        Me.Solution = solutionValue
    End Sub

#Region " Utilities "
    ''' <summary>
    ''' Returns the numeric value as a string.
    ''' </summary>
    ''' <returns></returns>
    Public Function FormattedNumericValue() As String
        If Me.Currency Then
            ' C2 gives the culture's currency symbol and two decimals; n0 gives group separators
            ' and no decimals, so 1234 shows as 1,234 in an English culture.
            Return (Me.NumericValue).ToString("C2", Globalization.CultureInfo.CurrentCulture)
        Else
            Return (Me.NumericValue).ToString("n0", Globalization.CultureInfo.CurrentCulture)
        End If
    End Function
    ''' <summary>
    ''' Returns the percent value as a string.
    ''' </summary>
    ''' <returns></returns>
    Public Function FormattedPercent() As String
        ' The percent sign is appended literally rather than using the P format, which would
        ' multiply the value by 100.
        Return (Me.Percent).ToString("n0", Globalization.CultureInfo.CurrentCulture) & "%"
    End Function
    ''' <summary>
    ''' Returns the solution value as a string.
    ''' </summary>
    ''' <returns></returns>
    Public Function FormattedSolution() As String
        If Me.Currency Then
            Return Me.Solution.ToString("C2", Globalization.CultureInfo.CurrentCulture)
        Else
            ' The custom format prints up to 29 decimals and drops trailing zeros and a bare
            ' decimal point, so 40 prints as 40 and 12.5 as 12.5.
            Return Me.Solution.ToString("0.#############################", Globalization.CultureInfo.CurrentCulture)
        End If
    End Function
#End Region    ' Utilities

#Region " XML File Input / Output "
    ''' <summary>
    ''' Writes object members to XML output file.
    ''' </summary>
    ''' <param name="writer"></param>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Attributes are written in a fixed order that ReadXml depends on, since it reads them
            ' by position rather than by name.
            writer.WriteAttributeString("numericValue", Me.NumericValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Me.Percent.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Me.Solution.ToString(Globalization.CultureInfo.InvariantCulture))
            ' Currency is converted implicitly to its Boolean text, which ReadXml turns back with
            ' an implicit conversion.
            writer.WriteAttributeString("currency", Me.Currency)
            writer.WriteAttributeString("hiddenValue", Me.HiddenValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads from XML input file into object members.
    ''' </summary>
    ''' <param name="iterator"></param>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' The iterator must already sit on a valueSet element. Each MoveToNextAttribute steps
            ' to the next attribute in written order, so an extra or reordered attribute would
            ' shift every later value.
            iterator.Current.MoveToFirstAttribute()
            Me.NumericValue = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Percent = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' Solution is read back rather than recomputed, so it keeps exactly the value that was
            ' saved.
            Me.Solution = Double.Parse(iterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
            iterator.Current.MoveToNextAttribute()
            Me.Currency = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.HiddenValue = IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub
#End Region    ' XML File Input / Output

#Region " Clone "
    ''' <summary>
    ''' Clones the valueSet object.
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone is enough here because every field is a value type, so the copy shares
        ' no state with the original.
        Return MemberwiseClone()
    End Function
#End Region    ' Clone
End Class
