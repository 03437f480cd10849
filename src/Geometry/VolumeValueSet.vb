' Holds the parameters of one volume exercise: which solid to build, its dimensions, unit value
' range, fraction settings, which answers to ask for and the unit name. Every property is marked
' Browsable so it shows in a property grid. WriteXml wraps the properties in a ValueSet element
' and hands them to XmlUtilities under the category "General". ReadXml passes that same category
' back when loading.
Option Explicit On
Option Infer Off
Imports System.Xml

Namespace Geometry
Public Class VolumeValueSet
    Implements ICloneable

    ''' <summary>
    ''' Only MeasurementUnit gets an explicit default. ShapeType stays Nothing, which
    ''' VolumeExercise's shape selection matches to no shape.
    ''' </summary>
    Public Sub New()
        _measurementUnit = String.Empty
    End Sub

    <ComponentModel.Browsable(True)>
    Public Property ShapeType() As String

    <ComponentModel.Browsable(True)>
    Public Property ShapeWidth() As Integer

    <ComponentModel.Browsable(True)>
    Public Property AdjustedWidth() As Integer

    <ComponentModel.Browsable(True)>
    Public Property ShapeHeight() As Integer

    <ComponentModel.Browsable(True)>
    Public Property AdjustedHeight() As Integer

    <ComponentModel.Browsable(True)>
    Public Property ShapeDepth() As Integer

    <ComponentModel.Browsable(True)>
    Public Property ValuesAdjustment() As Decimal

    <ComponentModel.Browsable(True)>
    Public Property UnitValueLow() As Integer

    <ComponentModel.Browsable(True)>
    Public Property UnitValueHigh() As Integer

    <ComponentModel.Browsable(True)>
    Public Property FractionalValues() As VolumeFractionalEnumeration

    <ComponentModel.Browsable(True)>
    Public Property Denominator1() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Numerator1() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Denominator2() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Numerator2() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Denominator3() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Numerator3() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Denominator4() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Numerator4() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Denominator5() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Numerator5() As Integer

    <ComponentModel.Browsable(True)>
    Public Property Task() As VolumeTaskEnumeration

    <ComponentModel.Browsable(True)>
    Public Property MeasurementUnit() As String

    Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
        myWriter.WriteStartElement("ValueSet")
        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
        myWriter.WriteEndElement()
        Return myWriter
    End Function

    Public Sub ReadXml(ByVal myIterator As XPath.XPathNodeIterator)
        ' A Nothing iterator leaves every value as it was.
        If myIterator IsNot Nothing Then XmlUtilities.ReadProperties(myIterator, Me, "General", False)
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies each property's value, and since strings are immutable, the String,
    ''' Integer and Decimal properties of the copy cannot change through the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
