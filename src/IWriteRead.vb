Imports System.Xml
Imports System.Xml.XPath

Public Interface IWriteRead
    Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
    Sub ReadXml(ByVal myIterator As XPathNodeIterator)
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
