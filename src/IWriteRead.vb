Imports System.Xml
Imports System.Xml.XPath

Public Interface IWriteRead
    Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
    Sub ReadXml(ByVal myIterator As XPathNodeIterator)
End Interface
