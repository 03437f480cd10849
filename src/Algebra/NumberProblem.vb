' Keeps one numbered problem with a text value and an on/off flag, and persists it as a "problem"
' XML element. Only the index and the active flag go into the XML; the text value is not written
' or read.
Imports System.Xml.XPath

Namespace Algebra
Public Class NumberProblem
    Implements ICloneable

    Public Property Index As Integer
    Public Property Value As String
    Public Property Active As Boolean

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then Return Nothing

        writer.WriteStartElement("problem")
        writer.WriteAttributeString("index", Index.ToString(System.Globalization.CultureInfo.InvariantCulture))
        ' The Boolean is implicitly converted to its string form ("True" or "False"), which the
        ' CType in ReadXml converts back.
        writer.WriteAttributeString("active", Active)
        writer.WriteEndElement()

        Return writer
    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        ' Reads attributes by position, not name, so it depends on index coming before active, as
        ' WriteXml writes them.
        iterator.Current.MoveToFirstAttribute()
        Index = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Active = CType(iterator.Current.Value, Boolean)
    End Sub
End Class
End Namespace
