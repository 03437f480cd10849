' RecentDocument holds a file path, name and folder as strings, and turns itself into XML and back
' through XmlUtilities. The collection wraps each item's element in a namespaced RecentDocuments
' element when writing. On reading, it finds the first such element and builds one RecentDocument
' per child element. Disposing the collection disposes every non-null item and then empties the
' list.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Public Class RecentDocument
    Implements IDisposable


    Private _filePath As String
    Private _fileName As String
    Private _fileFolder As String

    <Browsable(True)> _
    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property

    <Browsable(True)> _
    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    <Browsable(True)> _
    Public Property FileFolder() As String
        Get
            Return _fileFolder
        End Get
        Set(ByVal value As String)
            _fileFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Fields start empty rather than Nothing, so a new item's properties return strings until a
    ''' caller assigns them.
    ''' </summary>
    Public Sub New()
        _filePath = String.Empty
        _fileName = String.Empty
        _fileFolder = String.Empty
    End Sub


    'This function writes the properties
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
        writer.WriteStartElement("RecentDocument")
        ' The writer returned by XmlUtilities replaces the local reference, and the RecentDocument
        ' element is closed on that writer.
        writer = XmlUtilities.WriteProperties(writer, Me, String.Empty)
        writer.WriteEndElement()
        Return writer
    End Function


    'This function reads properties from a saved settings file
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        ' A null iterator leaves the properties at their empty defaults.
        If iterator Is Nothing Then Exit Sub
        ' The collection's ReadProperties calls this with the iterator already moved onto this
        ' item's element.
        XmlUtilities.ReadProperties(iterator, Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub
    Private disposedValue As Boolean 'To detect redundant calls
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class

Public Class RecentDocumentCollection
    Inherits System.Collections.ObjectModel.Collection(Of RecentDocument)
    Implements IDisposable


    Public Sub New()


    End Sub

    'This function writes the properties for each item into an XML node
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter

        ' With no writer, nothing is written and Nothing is returned, so a caller that chains the
        ' result must check it.
        If writer Is Nothing Then Return Nothing

        ' An empty collection writes no RecentDocuments element, and a later ReadProperties on
        ' that output then adds nothing.
        If MyClass.Count > 0 Then
            writer.WriteStartElement("RecentDocuments", _
                                         "http://www.zallalor.com")
            Dim i As Integer = 0
            For Each item As RecentDocument In Me
                item.WriteProperties(writer)
                i = i + 1
            Next
            writer.WriteEndElement() 'for element RecentDocuments
        End If

        Return writer
    End Function


    'This function reads properties from the item node
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' With matchSelf set to True, the current node itself can match. The namespace must equal
        ' the one WriteProperties writes, or nothing is found.
        Dim it As XPathNodeIterator = _
                   iterator.Current.SelectDescendants("RecentDocuments", _
                                             "http://www.zallalor.com", True)
        If it.Count = 0 Then Exit Sub

        ' Only the first matching element is read; any further RecentDocuments elements are
        ' ignored.
        it.MoveNext()
        Dim ix As XPathNodeIterator
        ix = it.Current.SelectChildren(XPathNodeType.Element)
        ' Each child element becomes a new item appended in document order after the existing
        ' items. Nothing is cleared first, so reading twice duplicates entries.
        While ix.MoveNext
            Dim newItem As New RecentDocument
            With newItem
                .ReadProperties(ix)
            End With
            MyBase.Items.Add(newItem)
        End While

    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Items are disposed before Clear empties the collection, so none remains
                ' referenced here.
                For Each Item As RecentDocument In Me
                    If Item IsNot Nothing Then Item.Dispose()
                Next
                MyClass.Clear()
            End If
        End If
        ' The flag is set even when disposing is False, so a later call does no cleanup.
        Me.disposedValue = True
    End Sub
    Private disposedValue As Boolean 'To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
