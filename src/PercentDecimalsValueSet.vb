Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' One percent (a whole number with an optional fraction, e.g. 12 3/4 %) and its decimal, and
''' which of the two the exercise asks for.
''' </summary>
Public Class PercentDecimalsValueSet
    Implements ICloneable

    ''' <summary>
    ''' Holds the percent itself as a fraction, e.g. 12 3/4 for 12 3/4 %.
    ''' </summary>
    Public Property Percent As Fractions.Fraction = New Fractions.Fraction
    Public Property DecimalValue As Decimal
    ''' <summary>
    ''' When True the exercise asks for the decimal, so AcquireFormattedSolution returns the
    ''' decimal. When False it returns the percent followed by %.
    ''' </summary>
    Public Property PercentToDecimal As Boolean = True
    Public Property MaxDecimalPlaces As Integer = 3

    ''' <summary>
    ''' Decimal.Round rounds midpoints to even. With MaxDecimalPlaces 3, the 0.1275 of 12 3/4 % is
    ''' stored as 0.128.
    ''' </summary>
    Public Sub CalculateSolution()
        ' 12 3/4 % is 0.1275.
        DecimalValue = Decimal.Round(Percent.ToDecimal / 100D, MaxDecimalPlaces)
    End Sub

    Public Function AcquireDecimalSolution() As String
        Return Utilities.NumberToCurrentCultureFormat(DecimalValue)
    End Function

    Public Function AcquireFormattedSolution() As String
        If PercentToDecimal Then Return AcquireDecimalSolution()
        Return Percent.ToString & "%"
    End Function

    Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("percentToDecimal", CStr(PercentToDecimal))
            writer.WriteAttributeString("maxDecimalPlaces", CStr(MaxDecimalPlaces))
            writer = Percent.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>Reads from the children of the valueSet element: the percent fraction.</summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        ' Values change only when the valueSet element has a child to read; otherwise everything
        ' stays as it was.
        If iterator Is Nothing OrElse Not iterator.MoveNext() Then Return
        Percent = New Fractions.Fraction
        Percent.ReadXml(iterator)
        Dim parent As Xml.XPath.XPathNavigator = iterator.Current.Clone
        parent.MoveToParent()
        ' The attributes sit on the parent valueSet element. Any value other than CStr(False),
        ' including a missing attribute, counts as True. An unparsable maxDecimalPlaces keeps the
        ' current value.
        PercentToDecimal = (parent.GetAttribute("percentToDecimal", String.Empty) <> CStr(False))
        Dim places As Integer
        If Integer.TryParse(parent.GetAttribute("maxDecimalPlaces", String.Empty), places) Then MaxDecimalPlaces = places
        CalculateSolution()
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As PercentDecimalsValueSet = DirectCast(Me.MemberwiseClone, PercentDecimalsValueSet)
        ' Percent is cloned so the copy and the original don't share one fraction.
        copy.Percent = DirectCast(Percent.Clone, Fractions.Fraction)
        Return copy
    End Function

End Class
