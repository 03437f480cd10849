Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' An object that writes itself to a document's XML and reads itself back.
''' </summary>
Public Interface IWriteRead
    Function WriteXml(myWriter As XmlWriter) As XmlWriter
    Sub ReadXml(myIterator As XPathNodeIterator)
End Interface

''' <summary>
''' The place of a property among those of its category in the property grid.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public NotInheritable Class PropertyOrderAttribute
    Inherits Attribute

    Public ReadOnly Property Order As Integer

    Public Sub New(order As Integer)
        Me.Order = order
    End Sub

End Class
