' Groups the saved screen position and size of the main window and of each editor or tool window,
' one WindowLocationSize per window, and writes or reads them as a single XML block.
' WriteProperties opens a "LocationSize" element and asks each WindowLocationSize to write itself
' under its own name. ReadProperties finds that element, takes its child elements, and passes the
' same child iterator to each WindowLocationSize along with the name it was written under. The
' name strings in the two methods must match for a window's settings to load back.
Imports System.Xml.XPath
Public Class LocationSize

#Region "Screen Location and Size"

    ''' <summary>
    ''' Each field is created when the object is, so the getters and the write and read calls below
    ''' start with a usable object; a setter that stores Nothing would make the matching
    ''' WriteProperties or ReadProperties call throw a NullReferenceException.
    ''' </summary>
    Private _appWindowLocationSize As New WindowLocationSize()
    Public Property AppWindowLocationSize() As WindowLocationSize
        Get
            Return _appWindowLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _appWindowLocationSize = value
        End Set
    End Property

    Private _headerFooterLocationSize As New WindowLocationSize()
    Public Property HeaderFooterLocationSize() As WindowLocationSize
        Get
            Return _headerFooterLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _headerFooterLocationSize = value
        End Set
    End Property

    Private _pictureEditorLocationSize As New WindowLocationSize()
    Public Property PictureEditorLocationSize() As WindowLocationSize
        Get
            Return _pictureEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _pictureEditorLocationSize = value
        End Set
    End Property

    Private _epigraphsEditorLocationSize As New WindowLocationSize()
    Public Property EpigraphsEditorLocationSize() As WindowLocationSize
        Get
            Return _epigraphsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _epigraphsEditorLocationSize = value
        End Set
    End Property

    Private _globalFontEditorLocationSize As New WindowLocationSize()
    Public Property GlobalFontEditorLocationSize() As WindowLocationSize
        Get
            Return _globalFontEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _globalFontEditorLocationSize = value
        End Set
    End Property

    Private _globalColorEditorLocationSize As New WindowLocationSize()
    Public Property GlobalColorEditorLocationSize() As WindowLocationSize
        Get
            Return _globalColorEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _globalColorEditorLocationSize = value
        End Set
    End Property

    Private _customQuestionEditorLocationSize As New WindowLocationSize()
    Public Property CustomQuestionEditorLocationSize() As WindowLocationSize
        Get
            Return _customQuestionEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _customQuestionEditorLocationSize = value
        End Set
    End Property

    Private _wordProblemTemplateEditorLocationSize As New WindowLocationSize
    Public Property WordProblemTemplateEditorLocationSize() As WindowLocationSize
        Get
            Return _wordProblemTemplateEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _wordProblemTemplateEditorLocationSize = value
        End Set
    End Property

    ' multiple Operations and placeValueNames
    Private _multipleOperationsPatternsEditorLocationSize As New WindowLocationSize()
    Public Property MultipleOperationsPatternsEditorLocationSize() As WindowLocationSize
        Get
            Return _multipleOperationsPatternsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _multipleOperationsPatternsEditorLocationSize = value
        End Set
    End Property

    Private _equationsPatternsEditorLocationSize As New WindowLocationSize()
    Public Property EquationsPatternsEditorLocationSize() As WindowLocationSize
        Get
            Return _equationsPatternsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _equationsPatternsEditorLocationSize = value
        End Set
    End Property

    Private _placeValueNamesEditorLocationSize As New WindowLocationSize()
    Public Property PlaceValueNamesEditorLocationSize() As WindowLocationSize
        Get
            Return _placeValueNamesEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _placeValueNamesEditorLocationSize = value
        End Set
    End Property

    Private _wordProblemNameObjectEditorLocationSize As New WindowLocationSize
    Public Property WordProblemNameObjectEditorLocationSize() As WindowLocationSize
        Get
            Return _wordProblemNameObjectEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _wordProblemNameObjectEditorLocationSize = value
        End Set
    End Property

    Private _numberWordsEditorLocationSize As New WindowLocationSize()
    Public Property NumberWordsEditorLocationSize() As WindowLocationSize
        Get
            Return _numberWordsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _numberWordsEditorLocationSize = value
        End Set
    End Property

    Private _shoppingItemsEditorLocationSize As New WindowLocationSize()
    Public Property ShoppingItemsEditorLocationSize() As WindowLocationSize
        Get
            Return _shoppingItemsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _shoppingItemsEditorLocationSize = value
        End Set
    End Property

    Private _currencyCollectionEditorLocationSize As New WindowLocationSize()
    Public Property CurrencyCollectionEditorLocationSize() As WindowLocationSize
        Get
            Return _currencyCollectionEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _currencyCollectionEditorLocationSize = value
        End Set
    End Property

    Private _helpWindowLocationSize As New WindowLocationSize()
    Public Property HelpWindowLocationSize() As WindowLocationSize
        Get
            Return _helpWindowLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _helpWindowLocationSize = value
        End Set
    End Property

    ''' <summary>
    ''' The property name lacks the Size suffix, but the string "SpellCheckerLocation" passed to
    ''' WriteProperties and ReadProperties is what appears in saved data, so that string must stay
    ''' the same for existing files to load.
    ''' </summary>
    Private _spellCheckerLocation As New WindowLocationSize
    Public Property SpellCheckerLocation() As WindowLocationSize
        Get
            Return _spellCheckerLocation
        End Get
        Set(ByVal value As WindowLocationSize)
            _spellCheckerLocation = value
        End Set
    End Property

    Private _imageSelectorLocationSize As New WindowLocationSize()
    Public Property ImageSelectorLocationSize() As WindowLocationSize
        Get
            Return _imageSelectorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _imageSelectorLocationSize = value
        End Set
    End Property


    ''' <summary>
    ''' Writes one LocationSize wrapper element that holds one entry for each window listed below.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If (myWriter IsNot Nothing) Then
            ' This start element has to be closed by WriteEndElement after the last child, or
            ' whatever the caller writes next would be nested inside it.
            myWriter.WriteStartElement("LocationSize")

            ' Each call returns a writer, and reassigning myWriter makes the next call use
            ' whatever the previous call returned.
            myWriter = Me.AppWindowLocationSize.WriteProperties(myWriter, "AppWindowLocationSize")
            myWriter = Me.SpellCheckerLocation.WriteProperties(myWriter, "SpellCheckerLocation")

            myWriter = Me.EpigraphsEditorLocationSize.WriteProperties(myWriter, "EpigraphsEditorLocationSize")
            myWriter = Me.GlobalFontEditorLocationSize.WriteProperties(myWriter, "GlobalFontEditorLocationSize")
            myWriter = Me.GlobalColorEditorLocationSize.WriteProperties(myWriter, "GlobalColorEditorLocationSize")
            myWriter = Me.PictureEditorLocationSize.WriteProperties(myWriter, "PictureEditorLocationSize")
            myWriter = Me.WordProblemNameObjectEditorLocationSize.WriteProperties(myWriter, "WordProblemNameObjectEditorLocationSize")
            myWriter = Me.CustomQuestionEditorLocationSize.WriteProperties(myWriter, "CustomQuestionEditorLocationSize")
            myWriter = Me.WordProblemTemplateEditorLocationSize.WriteProperties(myWriter, "WordProblemTemplateEditorLocationSize")

            myWriter = Me.CurrencyCollectionEditorLocationSize.WriteProperties(myWriter, "CurrencyCollectionEditorLocationSize")
            myWriter = Me.ShoppingItemsEditorLocationSize.WriteProperties(myWriter, "ShoppingItemsEditorLocationSize")
            myWriter = Me.HeaderFooterLocationSize.WriteProperties(myWriter, "HeaderFooterLocationSize")
            myWriter = Me.NumberWordsEditorLocationSize.WriteProperties(myWriter, "NumberWordsEditorLocationSize")
            myWriter = Me.ImageSelectorLocationSize.WriteProperties(myWriter, "ImageSelectorLocationSize")

            myWriter = Me.MultipleOperationsPatternsEditorLocationSize.WriteProperties(myWriter, "MultipleOperationsPatternsEditorLocationSize")
            myWriter = Me.PlaceValueNamesEditorLocationSize.WriteProperties(myWriter, "PlaceValueNamesEditorLocationSize")
            ' Closes LocationSize; when myWriter is Nothing the whole block is skipped and Nothing
            ' is returned.
            myWriter.WriteEndElement()
        End If

        Return myWriter
    End Function

    ''' <summary>
    ''' Reads back what WriteProperties wrote; when myIterator is Nothing, every WindowLocationSize
    ''' keeps its current values.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If (myIterator IsNot Nothing) Then
            ' Looks among the current node's descendants, excluding the node itself, for
            ' LocationSize elements in the given namespace, so the caller's iterator must already
            ' be on an ancestor of that element.
            Dim tempIterator As XPathNodeIterator = myIterator.Current.SelectDescendants("LocationSize", "http://www.zallalor.com", False)
            ' MoveNext places the iterator on the first matching LocationSize element before
            ' Current is read.
            tempIterator.MoveNext()
            ' Replaces the iterator with one over that element's child elements, which are the
            ' per-window entries written by WriteProperties.
            tempIterator = tempIterator.Current.SelectChildren(XPathNodeType.Element)

            ' Each window gets the same iterator over all entries plus the name it was written
            ' under; the order of these calls differs from the order in WriteProperties.
            Me.AppWindowLocationSize.ReadProperties(tempIterator, "AppWindowLocationSize")
            Me.SpellCheckerLocation.ReadProperties(tempIterator, "SpellCheckerLocation")

            Me.EpigraphsEditorLocationSize.ReadProperties(tempIterator, "EpigraphsEditorLocationSize")
            Me.GlobalFontEditorLocationSize.ReadProperties(tempIterator, "GlobalFontEditorLocationSize")
            Me.GlobalColorEditorLocationSize.ReadProperties(tempIterator, "GlobalColorEditorLocationSize")

            Me.PictureEditorLocationSize.ReadProperties(tempIterator, "PictureEditorLocationSize")

            Me.WordProblemNameObjectEditorLocationSize.ReadProperties(tempIterator, "WordProblemNameObjectEditorLocationSize")
            Me.CustomQuestionEditorLocationSize.ReadProperties(tempIterator, "CustomQuestionEditorLocationSize")

            Me.ShoppingItemsEditorLocationSize.ReadProperties(tempIterator, "ShoppingItemsEditorLocationSize")

            Me.WordProblemTemplateEditorLocationSize.ReadProperties(tempIterator, "WordProblemTemplateEditorLocationSize")
            Me.CurrencyCollectionEditorLocationSize.ReadProperties(tempIterator, "CurrencyCollectionEditorLocationSize")

            Me.HeaderFooterLocationSize.ReadProperties(tempIterator, "HeaderFooterLocationSize")

            Me.NumberWordsEditorLocationSize.ReadProperties(tempIterator, "NumberWordsEditorLocationSize")
            Me.ImageSelectorLocationSize.ReadProperties(tempIterator, "ImageSelectorLocationSize")

            Me.MultipleOperationsPatternsEditorLocationSize.ReadProperties(tempIterator, "MultipleOperationsPatternsEditorLocationSize")
            Me.PlaceValueNamesEditorLocationSize.ReadProperties(tempIterator, "PlaceValueNamesEditorLocationSize")


        End If
    End Sub
#End Region

End Class
