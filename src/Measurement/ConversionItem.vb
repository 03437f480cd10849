' Holds a pair of unit names, one metric and one US, and round-trips them as the two attributes of
' a single conversionItem element. WriteXml emits the element and hands back the same writer so
' calls can be chained, while ReadXml fills the properties from the attributes of the iterator's
' current node.
Imports System.Xml
Imports System.Xml.XPath
Namespace Measurement
Public Class ConversionItem
    Private _unitMetric As String = String.Empty
    Private _unitUS As String = String.Empty

    Public Property UnitMetric() As String
        Get
            Return _unitMetric
        End Get
        Set(ByVal value As String)
            _unitMetric = value
        End Set
    End Property

    Public Property UnitUS() As String
        Get
            Return _unitUS
        End Get
        Set(ByVal value As String)
            _unitUS = value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        ' With a Nothing writer nothing is written and Nothing is returned.
        If Not writer Is Nothing Then
            writer.WriteStartElement("conversionItem")
            writer.WriteAttributeString("unitMetric", Me.UnitMetric)
            writer.WriteAttributeString("unitUS", Me.UnitUS)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attributes are taken by position, not by name: the first goes to UnitMetric and the second
    ''' to UnitUS, so the attribute order must match the order WriteXml writes them in.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If (iterator Is Nothing = False) Then
            iterator.Current.MoveToFirstAttribute()
            Me.UnitMetric = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.UnitUS = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            ' Moves the shared navigator from the attribute back up to the element, so the
            ' caller's iterator is left on the node it started at.
            iterator.Current.MoveToParent()

        End If
    End Sub
End Class
End Namespace
