Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Which properties of an element are expanded in the property grid: a tree of items matched to
''' the grid's properties by position and display name. It is saved with the element.
''' </summary>
Public Class PropertyExpansion
    Implements ICloneable, IDisposable

    ''' <summary>
    ''' Top-level items in the grid's order; each item holds its own subtree of items.
    ''' </summary>
    Public ReadOnly Property Children As New List(Of PropertyExpansionItem)

    ''' <summary>
    ''' Writes one element, named by prefix in the program's XML namespace, that holds every item
    ''' tree. A Nothing writer is returned as is and nothing is written.
    ''' </summary>
    Public Function WriteProperties(writer As XmlWriter, prefix As String) As XmlWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement(prefix, "http://www.zallalor.com")
        For Each item As PropertyExpansionItem In Children
            item.WriteXml(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary> Reads the PropertyExpansion child of the iterator's current element, if any. </summary>
    Public Sub ReadProperties(iterator As XPathNodeIterator)
        If iterator Is Nothing OrElse iterator.Current Is Nothing Then Return
        ' Only the first child element named PropertyExpansion in that namespace is read.
        Dim parent As XPathNodeIterator = iterator.Current.SelectChildren(NameOf(PropertyExpansion), "http://www.zallalor.com")
        ' With no such child, Children is left as it was and not cleared.
        If Not parent.MoveNext() Then Return
        ' Cleared first, so reading replaces the current tree instead of adding to it.
        Children.Clear()
        PropertyExpansionItem.ReadChildren(parent.Current, Children)
    End Sub

    ''' <summary>
    ''' Deep copy: each item tree is copied through PropertyExpansionItem.Clone, so changing the
    ''' copy's expansion does not touch this one.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As New PropertyExpansion
        For Each item As PropertyExpansionItem In Children
            copy.Children.Add(item.Clone)
        Next
        Return copy
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Children.Clear()
    End Sub

End Class

Public Class PropertyExpansionItem

    Public Property DisplayName As String = String.Empty
    Public Property Expanded As Boolean
    Public ReadOnly Property Children As New List(Of PropertyExpansionItem)

    ''' <summary>
    ''' Each item becomes an item element with name and expanded attributes, and its children are
    ''' nested inside it. ReadChildren reads that same shape back.
    ''' </summary>
    Friend Sub WriteXml(writer As XmlWriter)
        writer.WriteStartElement("item")
        writer.WriteAttributeString("name", DisplayName)
        writer.WriteAttributeString("expanded", If(Expanded, "true", "false"))
        For Each child As PropertyExpansionItem In Children
            child.WriteXml(writer)
        Next
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads every item element directly under node into children, recursing for nested items.
    ''' Elements with any other local name are skipped, whatever their namespace.
    ''' </summary>
    Friend Shared Sub ReadChildren(node As XPathNavigator, children As List(Of PropertyExpansionItem))
        Dim items As XPathNodeIterator = node.SelectChildren(XPathNodeType.Element)
        While items.MoveNext()
            If items.Current.LocalName = "item" Then
                Dim item As New PropertyExpansionItem
                ' A missing attribute reads as an empty string, which gives an empty name here and
                ' Expanded False below.
                item.DisplayName = items.Current.GetAttribute("name", String.Empty)
                ' Only the exact lowercase text true, as WriteXml writes it, sets Expanded.
                item.Expanded = (items.Current.GetAttribute("expanded", String.Empty) = "true")
                ReadChildren(items.Current, item.Children)
                children.Add(item)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Copies the whole subtree recursively, so the copy shares no child list with this item.
    ''' </summary>
    Public Function Clone() As PropertyExpansionItem
        Dim copy As New PropertyExpansionItem
        copy.DisplayName = DisplayName
        copy.Expanded = Expanded
        For Each child As PropertyExpansionItem In Children
            copy.Children.Add(child.Clone)
        Next
        Return copy
    End Function

End Class
