' Builds collections of SmallImageItem objects from XML, either from an XML resource embedded in
' the assembly or from a file on disk, and supplies one fixed fallback item. Both loaders walk the
' same layout: they find the first ImageItems element in the namespace, and each child element
' becomes one item. The element's first attribute is parsed as the Active flag and its second is
' decoded from base64 into the image. A missing file, an unreadable document or a wrong data type
' yields an empty collection rather than Nothing.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Module ImageSelectorUtilities

    Public Function GetDefaultImageCollection() As TCollection(Of SmallImageItem)
        Dim images As New TCollection(Of SmallImageItem)
        Dim myXml As XmlDocument = GetEmbeddedXml()
        If myXml Is Nothing Then
            Return images
        End If

        Dim xNav As XPathNavigator
        Dim xIt As XPathNodeIterator

        xNav = myXml.CreateNavigator
        xNav = myXml.CreateNavigator
        xIt = xNav.SelectDescendants("ImageItems", "http://www.zallalor.com", True)
        xIt.MoveNext()
        ' From here the iterator yields only the direct element children of that ImageItems
        ' element.
        xIt = xIt.Current.SelectChildren(XPathNodeType.Element)

        If xIt.Count > 0 Then
            Do While xIt.MoveNext()
                'read an ImageItem element
                Dim item As New SmallImageItem

                ' Attributes are read by position, not by name, so the Active value must come
                ' first and the image data second; elements without attributes add no item.
                If xIt.Current.HasAttributes Then
                    xIt.Current.MoveToFirstAttribute()
                    Dim isActive As Boolean
                    If Boolean.TryParse(xIt.Current.Value, isActive) Then
                        item.Active = isActive
                    Else
                        'Do nothing; defaults to inactive
                    End If

                    ' If the element has only one attribute, this move fails and the navigator
                    ' stays on the first attribute, so that value is what gets decoded as the
                    ' image.
                    xIt.Current.MoveToNextAttribute()
                    item.MyImage = ImageUtilities.ImageFromBase64String(xIt.Current.Value)

                    images.Add(item)
                    ' Moves the iterator's current navigator from the attribute back to the
                    ' element, so the next MoveNext steps to the following sibling.
                    xIt.Current.MoveToParent()
                End If
            Loop

        End If
        Return images
    End Function

    Public Function GetImageCollection(filePath As String) As TCollection(Of SmallImageItem)
        Dim images As New TCollection(Of SmallImageItem)
        ' A missing file returns an empty collection without calling the XML helpers.
        If Not File.Exists(filePath) Then
            Return images
        End If

        Dim myXml As New XmlDocument()
        'Fix for improperformed XHTML
        myXml = XmlUtilities.GetNewXmlDocumentForRead(filePath)

        If myXml Is Nothing Then
            Return images
        End If

        Dim xNav As XPathNavigator
        Dim xIt As XPathNodeIterator

        xNav = myXml.CreateNavigator
        ' Files whose declared data type is not ImageItemCollection are rejected with an empty
        ' collection.
        If Not XmlUtilities.DataFileTypeIsMatch(xNav, "ImageItemCollection") Then
            Return images
        End If

        xNav = myXml.CreateNavigator
        xIt = xNav.SelectDescendants("ImageItems", "http://www.zallalor.com", True)
        xIt.MoveNext()
        xIt = xIt.Current.SelectChildren(XPathNodeType.Element)

        If xIt.Count > 0 Then
            Do While xIt.MoveNext()
                'read an ImageItem element
                Dim item As New SmallImageItem

                If xIt.Current.HasAttributes Then
                    xIt.Current.MoveToFirstAttribute()
                    Dim isActive As Boolean
                    If Boolean.TryParse(xIt.Current.Value, isActive) Then
                        item.Active = isActive
                    Else
                        'Do nothing; defaults to inactive
                    End If

                    xIt.Current.MoveToNextAttribute()
                    item.MyImage = ImageUtilities.ImageFromBase64String(xIt.Current.Value)

                    images.Add(item)
                    xIt.Current.MoveToParent()
                End If
            Loop

        End If
        Return images
    End Function

    Private Function GetEmbeddedXml() As XmlDocument
        Dim embeddedResourceFilePath As String = "ZallaLor.MathResourceStudio7.DefaultSmallImageCollection.xml"
        ' The resource name must match the name under which the XML file is embedded in the
        ' assembly. Both streams are disposed on return, after the document has been fully loaded
        ' into memory.
        Using stream As Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(embeddedResourceFilePath)
            Using reader As New XmlTextReader(stream)
                Dim embeddedXml As New XmlDocument

                embeddedXml.Load(reader)
                Return embeddedXml
            End Using
        End Using
    End Function

    Public Function GetSafetyImageItem() As SmallImageItem
        ' Decoded fresh on each call and marked active, giving callers an image item that does not
        ' depend on the embedded resource or on any file.
        Dim base64String As String = "iVBORw0KGgoAAAANSUhEUgAAACAAAAAgCAYAAABzenr0AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAALmSURBVFhHnZYvrjJBEMT3FCgUDo3C4pFoHFfAojgCCe6J7wScgAPgUSgcjhPsl9+E2tT2zOxjXyWdDPOnu7q6Z5am/SPu93u73++TMf4rRhN4vV4p6HQ6bZumScb4cDh8dozDaAKn06kL7DaZTNrr9frZ9T2qBB6PR3u5XDJ5j8fjVwTe73c6i4/n8/mZzZER4CBBJHGU93a7pWCRwGw26wLhY7vddj7m83nyyXxERqCUIY6kBE4Wi0W2Z7fbpXVA1nEdYz6iRwDZxToajScwjus/P//SGgRXq1W2jjEfVegRqDHHXAVq7WVgDfJgyAdntE/oESBATQFMKnAVvQzr9TrND2WPcYazjqwHaLgaCVfBy0DfgKHsaUSVyZERAASJj41MKqgMGDejlr1uQO0qFgkIJSJSAYdcPckas/8tsJAIsIkXjgPKxhGJSAWuHmPPvhYYkqhGic/nc9cLiQCPhpgjKVnhmAPeNCLCOmPWMbJnLgZmzBpEWfeboyQa1VILbpGMnKsEgv/2oJSo5BfTy9l49kMGGQ7hmAAOSoCsm81mMGi09GEju9JitKiG9wll4oop65qi0RIB5CtdN4x5mkvNSSACo4BIMKffAFkZ02ycrZGhWVMJOMRmNrrMZMSzqUwVGKcowWFkZx8BIUsJRARwBuJkyhp7FIc50L0DKBGbC3hgsUcRgFPIaswaziMRgYQUR6g+RKXAmKTTl1PdTECCa98QEUdGoBZYpuzZw28CKYhUcPuNSI8AwUtOZMoeIL3m9Y8pquDGvPY5egSGHGDKHhJ+31EL8mAoAZXL0SMgWUvm2cd9kKbbwVAS9MzgHxICEKh0WNkDl1+mawVqKvDqRmRNSHYxA8+eh6dEkqBCSQXO+PUTMgIAB9SVQ8vlsvdPpiZxlJeG48HCB5mXgoMiAUBTyRw4jsFlqOconY+oEqiB57cU3BtxDEYToAf4Ivo1RGZvwjEYTUCgKZEci3f7e7TtfyvE5hPrE4y5AAAAAElFTkSuQmCC"
        Dim item As New SmallImageItem

        item.Active = True
        item.MyImage = ImageUtilities.ImageFromBase64String(base64String)

        Return item
    End Function

End Module
