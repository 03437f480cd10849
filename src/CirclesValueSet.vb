' Holds the inputs and results of one circle problem: the radius, which quantity to solve, the
' approximation of pi, which measurement to show and the unit. CalculateSolution turns the radius
' into circumference and area answer strings, and SetDisplayValue turns it into the number printed
' on the circle. Both have to be rerun after the radius changes. The values are saved as
' attributes of a single XML element and read back in the same fixed order.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class CirclesValueSet
    Implements ICloneable

    ''' <summary>
    ''' The defaults are a radius of 5, both answers and pi as 3.14; the solution and display
    ''' strings stay empty until CalculateSolution and SetDisplayValue run.
    ''' </summary>
    Dim _radius As Decimal = 5
    Dim _solutionCircumference As String = String.Empty
    Dim _solutionArea As String = String.Empty
    Dim _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    ''' <summary>
    ''' Pi is kept as the text the user chose, and CalculateSolution maps it to a Decimal.
    ''' </summary>
    Dim _piValue As String = "3.14"
    Dim _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.RadiusAndDiameter
    Dim _displayValue As String = String.Empty
    Dim _measurementUnit As String = String.Empty

    Property Radius() As Decimal
        Get
            Return _radius
        End Get
        Set(ByVal value As Decimal)
            _radius = value
        End Set
    End Property

    Property SolutionCircumference() As String
        Get
            Return _solutionCircumference
        End Get
        Set(ByVal value As String)
            _solutionCircumference = value
        End Set
    End Property

    Property SolutionArea() As String
        Get
            Return _solutionArea
        End Get
        Set(ByVal value As String)
            _solutionArea = value
        End Set
    End Property

    Property Task() As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As CirclesTaskEnumeration)
            _task = value
        End Set
    End Property

    Property PiValue() As String
        Get
            Return _piValue
        End Get
        Set(ByVal value As String)
            _piValue = value
        End Set
    End Property

    Property DisplayedValue() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValue
        End Get
        Set(ByVal value As CirclesDisplayedValuesEnumeration)
            _displayedValue = value
        End Set
    End Property

    Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal value As String)
            _displayValue = value
        End Set
    End Property

    Property MeasurementUnit() As String
        Get
            Return _measurementUnit
        End Get
        Set(ByVal value As String)
            _measurementUnit = value
        End Set
    End Property

    Public Sub CalculateSolution()
        Dim piDecimalValue As Decimal
        ' Only the four listed strings are recognised; any other text, an empty one included,
        ' falls back to 3.14.
        Select Case PiValue
            Case "3.14"
                piDecimalValue = 3.14D
            Case "3.142"
                piDecimalValue = 3.142D
            Case "3.1416"
                piDecimalValue = 3.1416D
            Case "3.14159"
                piDecimalValue = 3.14159D
            Case Else
                piDecimalValue = 3.14D
        End Select

        ' With a radius of 5 and pi 3.14 the circumference is 3.14 × 10 = 31.4 and the area 3.14 ×
        ' 25 = 78.5. The power operator yields a Double, which CDec turns back into a Decimal
        ' before the multiplication.
        Dim circumference As Decimal = piDecimalValue * (Radius * 2)
        Dim area As Decimal = piDecimalValue * CDec(Radius ^ 2)

        Dim strCircumference As String = Utilities.NumberToCurrentCultureFormat(circumference)
        Dim strArea As String = Utilities.NumberToCurrentCultureFormat(area)

        ' Each answer is a prefix, the number formatted for the current culture, a space and the
        ' unit; with unit "cm" the area reads "A=" plus the formatted 78.5 and " cm²".
        SolutionCircumference = "C=" & strCircumference & " " & MeasurementUnit
        ' ChrW(&HB2) is the superscript two and marks square units.
        SolutionArea = "A=" & strArea & " " & MeasurementUnit & ChrW(&HB2)
    End Sub

    Public Sub SetDisplayValue()
        Dim displayV As Decimal
        Select Case DisplayedValue
            Case Is = CirclesDisplayedValuesEnumeration.Diameter
                ' Diameter shows twice the radius, so a radius of 5 displays as 10; Radius shows
                ' it unchanged.
                displayV = (Radius * 2)
            Case Is = CirclesDisplayedValuesEnumeration.Radius
                displayV = Radius
        End Select
        DisplayValue = Utilities.NumberToCurrentCultureFormat(displayV)
    End Sub

    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' The radius is written in the invariant culture so the file reads back the same under
            ' any locale, and the enums are stored as their integer values.
            writer.WriteAttributeString("radius", Radius.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solutionCircumference", SolutionCircumference)
            writer.WriteAttributeString("solutionArea", SolutionArea)
            writer.WriteAttributeString("task", CStr(CInt(Task)))
            writer.WriteAttributeString("piValue", PiValue)
            writer.WriteAttributeString("displayedValue", CStr(CInt(DisplayedValue)))
            writer.WriteAttributeString("displayValue", DisplayValue)
            writer.WriteAttributeString("measurementUnit", MeasurementUnit)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, not by name, so they must appear in exactly the order
    ''' WriteXml writes them. A Nothing iterator leaves every value as it was.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Radius = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            SolutionCircumference = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            SolutionArea = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            ' The integer is cast straight to the enum, so an unknown number is kept as it stands
            ' and later falls through the Select Case statements.
            Task = CType(CInt(iterator.Current.Value), CirclesTaskEnumeration)
            iterator.Current.MoveToNextAttribute()
            PiValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            DisplayedValue = CType(CInt(iterator.Current.Value), CirclesDisplayedValuesEnumeration)
            iterator.Current.MoveToNextAttribute()
            DisplayValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            MeasurementUnit = iterator.Current.Value
        End If
    End Sub

#Region "ICopyable Support"

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Every field is a value type, an enum or a string, so a memberwise copy already gives a
        ' fully independent value set.
        Return MemberwiseClone()
    End Function

#End Region

End Class
