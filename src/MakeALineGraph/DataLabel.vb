' Holds one name string that is written to XML as a dataLabel element with a single name
' attribute, and is read back from the first attribute of the iterator's current node.
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeALineGraph
Public Class DataLabel
    Implements ICloneable

    Private _name As String = String.Empty

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because the only field is a string.
        Return MemberwiseClone()
    End Function

    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Return Nothing
        writer.WriteStartElement("dataLabel")
        writer.WriteAttributeString("name", Name)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If
        ' If the node has no attributes the navigator stays on the element, so Name then takes the
        ' element's text value.
        iterator.Current.MoveToFirstAttribute()
        Name = iterator.Current.Value
    End Sub
End Class
End Namespace
