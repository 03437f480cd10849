' Holds one measuring-line exercise. A raw length is stored and serialized, and CalculateSolution
' turns it, according to MeasureToNearest, into a snapped LineLength, a Solution fraction and a
' Unit label. CalculateSolution relies on the shared CalculateLineLength helper to snap the length
' to a whole number of steps before it counts those steps. Only RawLineLength survives WriteXml
' and ReadXml, so after loading, CalculateSolution must run again before LineLength, Solution or
' Unit mean anything.
Imports ZallaLor.MathResourceStudio7.Fractions
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Geometry
Public Class MeasuringLinesValueSet
    Implements ICloneable

    ''' <summary>
    ''' Unsnapped length, in the same units as unitLength in CalculateSolution, and the only value
    ''' persisted to XML.
    ''' </summary>
    Private _rawLineLength As Integer
    ''' <summary>
    ''' Set only by CalculateSolution, to RawLineLength snapped to a whole number of steps and never
    ''' below that case's minimum.
    ''' </summary>
    Private _lineLength As Integer
    Private _measureToNearest As String
    Private _solution As Fraction
    ''' <summary>
    ''' Starts empty; CalculateSolution sets "cm" or "mm" for metric steps and empty text for inch
    ''' fractions.
    ''' </summary>
    Private _unit As String = String.Empty

    Public Property RawLineLength() As Integer
        Get
            Return Me._rawLineLength
        End Get
        Set(ByVal value As Integer)
            Me._rawLineLength = value
        End Set
    End Property

    Public Property LineLength() As Integer
        Get
            Return Me._lineLength
        End Get
        Set(ByVal value As Integer)
            Me._lineLength = value
        End Set
    End Property

    Public Property MeasureToNearest() As String
        Get
            Return Me._measureToNearest
        End Get
        Set(ByVal value As String)
            Me._measureToNearest = value
        End Set
    End Property

    Public Property Solution() As Fraction
        Get
            Return Me._solution
        End Get
        Set(ByVal value As Fraction)
            Me._solution = value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return Me._unit
        End Get
        Set(ByVal value As String)
            Me._unit = value
        End Set
    End Property

    ''' <summary>
    ''' Each case picks a step length and a minimum length, snaps the raw length, counts the steps
    ''' in the snapped length, and builds Solution from that count. Fractional-inch cases split the
    ''' count into whole inches and leftover parts.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim unitLength As Decimal
        Dim minLineLength As Integer
        Dim unitCount As Integer
        Dim wholeInches As Integer
        Dim leftoverParts As Integer

        ' A MeasureToNearest value that matches no case, including Nothing, leaves LineLength,
        ' Solution and Unit unchanged.
        Select Case Me.MeasureToNearest
            Case "cm"
                minLineLength = 39
                ' Decimal(lo, mid, hi, negative, scale) with scale 2 gives 39.37, the raw length
                ' of one step; the other scaled cases work the same way, e.g. 3.937 for mm and
                ' 12.5 for 1/8.
                unitLength = New Decimal(3937, 0, 0, False, CType(2, Byte))
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                ' Integer / Decimal divides in Decimal, and because LineLength is a rounded
                ' multiple of unitLength, rounding again recovers the step count: raw 100 gives
                ' 100/39.37 ≈ 2.54 → 3 steps, LineLength 118, then 118/39.37 ≈ 2.997 → 3.
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                Me.Solution = New Fraction(0, 0, unitCount)
                Me.Unit = "cm"
            Case "mm"
                minLineLength = 28
                unitLength = New Decimal(3937, 0, 0, False, CType(3, Byte))
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                Me.Solution = New Fraction(0, 0, unitCount)
                Me.Unit = "mm"
            Case "1"
                minLineLength = 100
                unitLength = New Decimal(100)
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                Me.Solution = New Fraction(0, 0, unitCount)
                Me.Unit = ""
            Case "1/2"
                minLineLength = 50
                unitLength = New Decimal(50)
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                ' Splits the half-step count into whole inches and a remainder: raw 130 gives
                ' 130/50 = 2.6 → 3 steps and LineLength 150, so 1 whole and 1 left over, passed as
                ' Fraction(1, 2, 1).
                wholeInches = unitCount \ 2
                leftoverParts = unitCount Mod 2
                Me.Solution = New Fraction(CLng(leftoverParts), 2, CLng(wholeInches))
                Me.Solution.Normalize(True)
                Me.Unit = ""
            Case "1/4"
                minLineLength = 25
                unitLength = New Decimal(25)
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                wholeInches = unitCount \ 4
                leftoverParts = unitCount Mod 4
                Me.Solution = New Fraction(CLng(leftoverParts), 4, CLng(wholeInches))
                Me.Solution.Normalize(True)
                Me.Unit = ""
            Case "1/8"
                minLineLength = 25
                unitLength = New Decimal(125, 0, 0, False, CType(1, Byte))
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                wholeInches = unitCount \ 8
                leftoverParts = unitCount Mod 8
                Me.Solution = New Fraction(CLng(leftoverParts), 8, CLng(wholeInches))
                Me.Solution.Normalize(True)
                Me.Unit = ""
            Case "1/16"
                minLineLength = 25
                unitLength = New Decimal(625, 0, 0, False, CType(2, Byte))
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                wholeInches = unitCount \ 16
                leftoverParts = unitCount Mod 16
                Me.Solution = New Fraction(CLng(leftoverParts), 16, CLng(wholeInches))
                Me.Solution.Normalize(True)
                Me.Unit = ""
            Case "1/32"
                minLineLength = 25
                unitLength = New Decimal(3125, 0, 0, False, CType(3, Byte))
                Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, minLineLength)
                unitCount = Convert.ToInt32(Me.LineLength / unitLength)
                wholeInches = unitCount \ 32
                leftoverParts = unitCount Mod 32
                Me.Solution = New Fraction(CLng(leftoverParts), 32, CLng(wholeInches))
                Me.Solution.Normalize(True)
                Me.Unit = ""
        End Select
    End Sub

    ''' <summary>
    ''' Rounds rawLineLength to the nearest whole number of steps with Convert.ToInt32, which rounds
    ''' halves to even, then converts back to a rounded integer length. Anything below minLineLength
    ''' is raised to that minimum, so a raw length under half a step does not come out as 0.
    ''' </summary>
    Private Shared Function CalculateLineLength(ByVal rawLineLength As Integer, ByVal unitLength As Decimal, ByVal minLineLength As Integer) As Integer
        Dim unitCount As Integer = Convert.ToInt32(rawLineLength / unitLength)
        Dim lineLength As Integer = Convert.ToInt32(unitCount * unitLength)
        If lineLength < minLineLength Then lineLength = minLineLength
        Return lineLength
    End Function

    ''' <summary>
    ''' Writes a valueSet element that carries only rawLineLength. A Nothing writer is returned with
    ''' nothing written, and returning the writer lets callers chain further writes.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("rawLineLength", RawLineLength.ToString(CultureInfo.InvariantCulture))

            ' End of value set.
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the current node's first attribute as RawLineLength, so rawLineLength must stay the
    ''' first attribute that WriteXml emits; the derived properties are not restored here.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.RawLineLength = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies each field value, so the clone shares the same Solution object
    ''' whenever Fraction is a reference type.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
End Namespace
