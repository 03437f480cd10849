#Region "Imports"

Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Globalization
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls


Imports ZallaLor.MathResourceStudio7.Utilities
Imports ZallaLor.MathResourceStudio7.DocData

#End Region

Partial Public Class UDocumentView
  Inherits System.Windows.Forms.UserControl

#Region "Element Properties Dialog"

#Region "Load Element Options"

  ''' <summary>Method to load element properties from file if it exists.</summary>
  ''' <remarks></remarks>
  Private Function LoadElementOptions(newElement As Element, saveBeforeLoad As Boolean) As Boolean

    'Only save if called from menu item not from element insert.
    If saveBeforeLoad Then
      If CheckBoxItemSaveOptions.Checked Then
        SaveItemOptions()
      End If
    End If

    Dim optionsFilePath As String = String.Empty

    ' Define a file stream variable.
    Dim optionsStream As FileStream
    ' Create a new Xml document.
    Dim doc As XmlDocument
    doc = New XmlDocument()
    Dim navigator As XPathNavigator
    Dim iterator As XPathNodeIterator
    ' The options file is the element name in lower case plus ".xml" in the application data
    ' folder. For example, ElementName "TitleElement" gives "\titleelement.xml".
    Dim xmlName As String = "\" + newElement.ElementName.ToLower(CultureInfo.CurrentCulture) + ".xml"
    optionsFilePath = FileUtilities.AcquireApplicationDataPath() + xmlName

    ' A missing options file returns False, and the element keeps the values it already has.
    If (Not (File.Exists(optionsFilePath))) Then Return False

    ' Attempt to open open an independent stream to read from the Xml file.
    Try
      ' FileShare.None asks for sole access to the file. If another handle has it open, the open
      ' throws IOException and the method returns False.
      optionsStream = File.Open(optionsFilePath, FileMode.Open, FileAccess.Read, FileShare.None)
    Catch ex As ArgumentNullException
      Return False
    Catch ex As ArgumentOutOfRangeException
      Return False
    Catch ex As ArgumentException
      Return False
    Catch ex As UnauthorizedAccessException
      Return False
    Catch ex As NotSupportedException
      Return False
    Catch ex As DirectoryNotFoundException
      Return False
    Catch ex As PathTooLongException
      Return False
    Catch ex As FileNotFoundException
      Return False
    Catch ex As IOException
      Return False
    End Try
    ' Use the Load() function of the XmlDocument object to read the XML stream 
    ' from the file and load it into memory.
    Try
      doc.Load(optionsStream)
    Catch ex As XmlException
      Return False
    End Try
    Dim xpathQuery As String = String.Empty
    navigator = doc.CreateNavigator()
    'Read Document Properties
    iterator = navigator.SelectDescendants("Options", "http://www.zallalor.com", True)
    ' Count is the number of Options nodes that matched. ReadOptions receives the iterator already
    ' moved onto the first of them.
    iterator.MoveNext()
    If iterator.Count > 0 Then
      newElement.ReadOptions(iterator)
    End If
    optionsStream.Close()
    Return True
  End Function
#End Region

#Region "Load Section Options"

  ''' <summary> Special handling for loading element preferences. This was different from settings/preferences. </summary>
  ''' <remarks>
  ''' </remarks>
  Private Sub LoadSectionOptions(newSection As Section, saveBeforeLoad As Boolean)

    'Only save if called from menu item not from element insert.
    If saveBeforeLoad Then
      If CheckBoxItemSaveOptions.Checked Then
        SaveItemOptions()
      End If
    End If

    Dim optionsFilePath As String = String.Empty

    ' Define a file stream variable.
    Dim optionsStream As FileStream
    ' Create a new Xml document.
    Dim doc As XmlDocument
    doc = New XmlDocument()
    Dim navigator As XPathNavigator
    Dim iterator As XPathNodeIterator
    Dim xmlName As String = String.Empty

    ' Each known section type maps to its enum name in lower case, so TwoColumn reads
    ' "\twocolumn.xml". Any other type leaves xmlName empty, so the path is the data folder
    ' itself, File.Exists is False and nothing is loaded.
    Select Case newSection.SectionType
      Case Enumerations.SectionTypeEnumeration.OneColumn
        xmlName = "\" + Enumerations.SectionTypeEnumeration.OneColumn.ToString().ToLower(CultureInfo.InvariantCulture) + ".xml"
      Case Enumerations.SectionTypeEnumeration.TwoColumn
        xmlName = "\" + Enumerations.SectionTypeEnumeration.TwoColumn.ToString().ToLower(CultureInfo.InvariantCulture) + ".xml"
      Case Enumerations.SectionTypeEnumeration.AutoColumn
        xmlName = "\" + Enumerations.SectionTypeEnumeration.AutoColumn.ToString().ToLower(CultureInfo.InvariantCulture) + ".xml"
      Case Enumerations.SectionTypeEnumeration.AnswerBlock
        xmlName = "\" + Enumerations.SectionTypeEnumeration.AnswerBlock.ToString().ToLower(CultureInfo.InvariantCulture) + ".xml"
    End Select

    optionsFilePath = FileUtilities.AcquireApplicationDataPath() + xmlName

    If (Not (File.Exists(optionsFilePath))) Then Return

    ' Attempt to open open an independent stream to read from the Xml file.
    Try
      optionsStream = File.Open(optionsFilePath, FileMode.Open, FileAccess.Read, FileShare.None)
    Catch ex As ArgumentNullException
      Return
    Catch ex As ArgumentOutOfRangeException
      Return
    Catch ex As ArgumentException
      Return
    Catch ex As UnauthorizedAccessException
      Return
    Catch ex As NotSupportedException
      Return
    Catch ex As DirectoryNotFoundException
      Return
    Catch ex As PathTooLongException
      Return
    Catch ex As FileNotFoundException
      Return
    Catch ex As IOException
      Return
    End Try
    ' Use the Load() function of the XmlDocument object to read the XML stream 
    ' from the file and load it into memory.
    Try
      doc.Load(optionsStream)
    Catch ex As XmlException
      Return
    End Try

    navigator = doc.CreateNavigator()
    'Read Document Properties
    iterator = navigator.SelectDescendants("Options", "http://www.zallalor.com", True)
    ' This steps two levels down: from Options to its first child element, then to that child's
    ' own elements. Only those grandchildren reach ReadOptions.
    iterator.MoveNext()
    iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

    iterator.MoveNext()
    iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
    If iterator.Count > 0 Then
      newSection.ReadOptions(iterator)
    End If
    optionsStream.Close()
  End Sub

#End Region

#End Region

#Region "Setup New Document"

  ''' <summary>
  ''' Builds a new document from preferences. The preference objects are cloned, so edits to this
  ''' document never change the saved defaults.
  ''' </summary>
  Friend Sub SetupNewDocument()
    LoadDocumentProperties()
    LoadDefaultHeaderProperties()
    LoadDefaultFooterProperties()
    LoadGlobalPrintProperties()
    SetPrinterAndPageSettings()
    'do this before creating page or new sections will pick up old properties due to newpageview.
    DocumentData.Properties.MyBackgroundProperties = DirectCast(FormWorkspace.AppSettings.MyBackgroundProperties.Clone(), BackgroundProperties)

    DocumentPages.FilePath = Me.FilePath
    DocumentPages.FileName = Me.FileName
    ' The serial number is added before the header and footer are built, because both are built
    ' from SerialNumber.
    AddSerialNumber()

    'Assign Document default header and footer texts to the document
    DocumentPages.MyHeaderProperties = DirectCast(DocumentData.Properties.MyHeaderProperties.Clone(), HeaderProperties)
    DocumentPages.MyFooterProperties = DirectCast(DocumentData.Properties.MyFooterProperties.Clone(), FooterProperties)


    DocumentPages.ConstructHeader(DocumentData.Properties.MyHeaderProperties, DocumentData.Properties.SerialNumber, DocumentData.Properties.VersionNumber)
    DocumentPages.ConstructFooter(DocumentData.Properties.MyFooterProperties, DocumentData.Properties.SerialNumber, DocumentData.Properties.VersionNumber)

    DocumentPages.AddNewPage()

    ' Draws the page that AddNewPage has just created, which is index 0.
    DrawPage(0)

    ' The undo baseline is taken last, so the first undo goes back to the fully built new
    ' document.
    UndoRedo.SetCurrent(DocumentData)

  End Sub
  Private Sub LoadDocumentProperties()
    'Set defaults that were set in preferences
    DocumentData.Properties.MyKeyColor = FormWorkspace.AppSettings.KeyColor
    DocumentData.Properties.Numbering = FormWorkspace.AppSettings.Numbering
    'All other properties set by default init values
  End Sub

  ''' <summary>
  ''' Load Header Properties that were set in preferences. Then assign the new properties to the document.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub LoadDefaultHeaderProperties()
    DocumentData.Properties.MyHeaderProperties = CType(FormWorkspace.AppSettings.DefaultDocumentHeaderProperties.Clone(), HeaderProperties)
  End Sub

  ''' <summary>
  ''' Load Footer Properties that were set in preferences. Then assign the new properties to the document.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub LoadDefaultFooterProperties()
    DocumentData.Properties.MyFooterProperties = CType(FormWorkspace.AppSettings.DefaultDocumentFooterProperties.Clone(), FooterProperties)
  End Sub

#End Region

#Region "Setup After Load"

  ''' <summary>
  ''' Document has been opened and data objects created and filled with preferences from Workspace.AppSettings.
  ''' There may not be any loaded preferences for data objects that are not referenced in Workspace Properties or Preferences.
  ''' The first change made to an element, section, or page data object will load the UserOptions from file if an options file exists.
  ''' </summary>
  ''' <remarks></remarks>
  Friend Sub SetupAfterOpenFromFile()

    PictureBoxDocument.Hide()

    SetPrinterAndPageSettings()

    For Each sect As Section In DocumentData.Sections
      For Each dataElement As Element In sect.DataElements
        ' Keys are not taken from the file; each one is looked up again from the element name.
        dataElement.Key = GetElementKey(dataElement.Name)
        'content.xml has already been loaded and options will also have been loaded
        dataElement.SetupAfterOpen(DocumentPages.PageInsideWidth)
      Next dataElement
    Next sect

    ' Lets pending UI events run after the elements are set up.
    PauseForEvents(100)

    ' Selects the first element of the first section, or the section itself when it has no
    ' elements. With no sections, the selection is not changed.
    If DocumentData.Sections.Count > 0 Then
      DocumentData.ActiveDataSectionIndex = 0
      Dim sect As Section = AcquireActiveDataSection()
      If sect.DataElements.Count > 0 Then
        sect.ActiveDataElementIndex = 0
        Dim activeElement As Element = sect.AcquireActiveDataElement()
        DocumentData.SelectedObject = activeElement
        LoadElementPropertyGrid(activeElement)
      Else
        DocumentData.SelectedObject = sect
      End If
    End If

    PauseForEvents(100)

    ' A saved serial number is kept. A file without one gets a new serial number.
    If DocumentData.Properties.SerialNumber <> String.Empty Then
      UpdateSerialNumber(DocumentData.Properties.SerialNumber)
    Else
      AddSerialNumber()
    End If
    UpdateVersionNumber(DocumentData.Properties.VersionNumber)
    'Update answer block
    UpdateFileInfoForTitleGroups()
    UpdateAnswerBlocks()

    RefreshAllElementsAndBuild()
    PauseForEvents(100)
  End Sub

#End Region

#Region "Open - Read Files and Objects"

#Region "Open and Determine Read Only State"

  ''' <summary>
  ''' Tries a read/write lock first and falls back to read-only. Returns False with a warning only
  ''' when both opens fail.
  ''' </summary>
  Public Function Open(ByVal filePath As String, isTemplate As Boolean) As Boolean

    Dim documentStream As FileStream = Nothing
    Try
      ' Set before anything is read, even if the open fails later.
      m_isTemplate = isTemplate
      ' Attempt to open and lock the file for read write.
      Dim errorMessage As String = OpenFileStreamReadWrite(documentStream, filePath)

      If errorMessage <> String.Empty Then
        errorMessage = OpenFileStreamReadOnly(documentStream, filePath)
        If errorMessage <> String.Empty Then
          ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened + " " + errorMessage)
          Return False
        End If
      End If
      Dim xmlDoc As XmlDocument
      ' Create a new Xml document.
      xmlDoc = New XmlDocument()
      ' Use the Load() function of the XmlDocument object to read the XML stream 
      ' from the file and load it into memory.
      Dim navigator As XPathNavigator
      Dim iterator As XPathNodeIterator
      Try
        ' Malformed XML shows the message with its stack trace, closes the stream and returns
        ' False.
        xmlDoc.Load(documentStream)
      Catch ex As XmlException
        ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened + " " + ex.Message + " " + ex.StackTrace)
        documentStream.Close()
        Return False
      End Try

      navigator = xmlDoc.CreateNavigator()
      'Read Application Info
      iterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
      iterator.MoveNext()
      iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
      ' A False result from ReadApplicationInfo stops the open before any properties or sections
      ' are read.
      If iterator.Count > 0 Then
        Dim readApplicationOk As Boolean = ReadApplicationInfo(iterator)
        If Not readApplicationOk Then
          documentStream.Close()
          Return False
        End If
      End If

      'Read Document Properties
      iterator = navigator.SelectDescendants("Properties", "http://www.zallalor.com", True)
      iterator.MoveNext()
      iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
      If iterator.Count > 0 Then
        ReadDocumentProperties(iterator)
      End If

      'Read Document Sections
      iterator = navigator.SelectDescendants("Sections", "http://www.zallalor.com", True)
      iterator.MoveNext()
      iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
      If iterator.Count > 0 Then
        ReadSections(iterator, isTemplate)
      End If
      documentStream.Close()
    Finally
      ' A read that throws still lets go of the file.
      If documentStream IsNot Nothing Then documentStream.Close()
    End Try

    Return True

  End Function

#End Region

#Region "Read Application Info" 'Placeholder for version info if ever needed

  ''' <summary>
  ''' The Info names are recognised but their values are ignored, so this always returns True.
  ''' </summary>
  Private Shared Function ReadApplicationInfo(ByVal iterator As XPathNodeIterator) As Boolean

    While iterator.MoveNext()
      Dim s As String = iterator.Current.Name()

      Select Case s
        Case "application"
        Case "versionMajor"
        Case "versionMinor"
        Case "versionBuild"
        Case "versionRevision"

        Case Else
          'nop

      End Select
    End While

    Return True
  End Function

#End Region

#Region "Read Document Properties"

  Private Sub ReadDocumentProperties(iterator As XPathNodeIterator)

    DocumentData.Properties.ReadProperties(iterator)
    DocumentPages.PrintSettings.ReadProperties(iterator)

  End Sub

#End Region

#Region "Read Sections"
  'Base class datasectons get written when document is saved. This should never happen.
  'They should be just header/Footer sections. That is how they appear.
  Friend Sub ReadSections(iterator As XPathNodeIterator, isTemplate As Boolean)
    Dim iterator2, iterator3 As XPathNodeIterator
    Dim iterationString As String = String.Empty
    Dim dataSect As Section = Nothing
    While iterator.MoveNext()
      iterator2 = iterator.Current.SelectChildren(XPathNodeType.Element)
      iterationString = iterator2.Current.Name
      ' Both the older "Section..." names and the enum names are accepted. An unknown name becomes
      ' a one-column section, so the file still opens.
      Select Case iterationString
        Case "SectionOneColumn", "OneColumn"
          dataSect = New OneColumnSection()
        Case "SectionTwoColumn", "TwoColumn"
          dataSect = New TwoColumnSection()
        Case "SectionAutoFlow", "AutoColumn"
          dataSect = New AutoColumnSection()
        Case "SectionAnswerBlock", "AnswerBlock"
          dataSect = New AnswerBlockSection()
        Case Else
          dataSect = New OneColumnSection()
      End Select
      'Read the section itself
      dataSect.ReadElement(iterator2)

      'Read the elements within this section
      iterator3 = iterator2.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
      iterator3.MoveNext()
      iterator3 = iterator3.Current.SelectChildren(XPathNodeType.Element)
      If iterator3.Count > 0 Then
        ' Elements read here are never marked as design-group elements.
        ReadElements(iterator3, dataSect, False, isTemplate)
      End If


      ' Each section becomes active as it is added, so the last one read is active when the loop
      ' ends. SetupAfterOpenFromFile later resets this to 0.
      DocumentData.Sections.Add(dataSect)
      DocumentData.ActiveDataSectionIndex = dataSect.Index
    End While

  End Sub
  'Part of sections
  Friend Sub ReadElements(myIterator As XPathNodeIterator, newSection As Section, isDesignGroup As Boolean, isTemplate As Boolean)
    Dim dataElement As Element = Nothing
    Dim iterator As XPathNodeIterator
    Dim iterationString As String = String.Empty
    Dim i As Integer
    While myIterator.MoveNext()
      iterationString = myIterator.Current.Name()
      Select Case iterationString
        Case "LineElement"
          dataElement = New LineElement()
        Case "TextBlockElement"
          dataElement = New TextElement()
        Case "TitleElement"
          dataElement = New TitleElement()
        Case "ImageElement"
          dataElement = New ImageElement()
        ' Three element names, older ones included, all load as EpigraphElement.
        Case "EpigraphElement", "QuoteElement", "CustomTextElement"
          dataElement = New EpigraphElement() 'This element needs boolean set for AddTextMessageToStatusBar based on isDesignGroup
          dataElement.IsDesignGroup = isDesignGroup
          dataElement.IsTemplate = isTemplate
        Case "LineSpace", "LineSpaceElement"
          dataElement = New LineSpaceElement()
        Case "NumberLineElement"
          dataElement = New NumberLineElement()
        Case "FractionLineElement"
          dataElement = New FractionLineElement()
        Case "TitleGroupElement"
          dataElement = New TitleGroupElement(DocumentData.Properties.SerialNumber, DocumentData.Properties.VersionNumber, FileName, FilePath)
          dataElement.IsDesignGroup = isDesignGroup
          dataElement.IsTemplate = isTemplate
        Case "CumulativeAnswerBlockElement" 'New element does not need special handling here
          dataElement = New CumulativeAnswerBlockElement()
        Case Else
          ' Any other name is taken as an exercise set class name. If no type can be created, the
          ' result is Nothing and the node is skipped.
          dataElement = GetExerciseSet(iterationString)

      End Select
      If Not dataElement Is Nothing Then
        ' The element reads the descendants of its node that carry its own name.
        iterator = myIterator.Current.SelectDescendants(iterationString, "http://www.zallalor.com", True)
        dataElement.ReadElement(iterator)
        dataElement.Load()
        newSection.DataElements.Add(dataElement)
      End If
      i += 1
      ' Every 20th node, events are processed so the UI stays responsive on large documents.
      If i = 20 Then PauseForEvents(100) : i = 0
    End While
  End Sub
#End Region

#Region "Helper Methods"
  Private Shared Function GetExerciseSet(ByVal className As String) As Element

    Dim exerciseSet As Element = Nothing


    Dim typeName As String
    ' Only the lower-case copy is compared, so a name that is not remapped keeps its saved casing.
    ' For example, "Money.CountingMoney" becomes
    ' "ZallaLor.MathResourceStudio7.ConsumerMath.CountingMoney".
    Dim searchClassName As String = className.ToLower()
    Select Case searchClassName
      Case "graphing.linegraphs"
        className = "GraphPaper.LineGraphs"
      Case "graphing.bargraphs"
        className = "GraphPaper.BarGraphs"
      Case "graphing.xygraphs"
        className = "GraphPaper.XYGraphs"
      Case "money.moneyinwords", "consumemath.moneyinwords" 'Name changes to class names
        className = "ConsumerMath.MoneyInWords"
      Case "money.countingmoney"
        className = "ConsumerMath.CountingMoney"
      Case "money.shoppingproblems"
        className = "ConsumerMath.ShoppingProblems"
    End Select
    typeName = "ZallaLor.MathResourceStudio7." + className
    typeName = HandleClassNameChanges(typeName)


    exerciseSet = CType(CreateInstance(typeName), Element)
    If Not exerciseSet Is Nothing Then
      ' The active flag is looked up with className after any remap, not with the name found in
      ' the file.
      exerciseSet.IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(className)
    End If
    Return exerciseSet
  End Function

  Private Shared Function HandleClassNameChanges(ByVal className As String) As String
    Dim returnString As String = className
    Select Case className
      Case "ZallaLor.MathResourceStudio.MultipleOperations"
        returnString = "ZallaLor.MathResourceStudio.AdvancedOps.MultipleOperations"

      Case Else
        'nop
    End Select
    Return returnString

  End Function
#End Region

#End Region

End Class
