' Holds the application's persisted user settings and saves them to, or loads them from, an
' appsettings.xml file in the folder returned by FileUtilities.AcquireApplicationDataPath.
' MyApplicationSettings keeps its own scalar options beside several grouped settings objects. Its
' WriteProperties and ReadProperties visit those objects in the same fixed order under one
' ApplicationSettings root element. Each helper class hands its own serialization to XmlUtilities
' or to its collection, passing a prefix that names its section. The values set in the field
' initializers are what a fresh instance keeps when the file is missing or is not well-formed XML,
' because reading then stops before any property is assigned.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.IO
Imports System.XML
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio7.Properties.Common

''' <summary> Application Settings </summary>
Public Class MyApplicationSettings

    Implements IDisposable

    ''' <summary>
    ''' Like the other grouped settings objects here, this one is created along with the instance,
    ''' so WriteProperties and ReadProperties can call into it straight away. The setter swaps the
    ''' whole object, and both serialization methods dereference it without a null check, so assign
    ''' only a real instance.
    ''' </summary>
    Private _myInfoPops As New InfoPops
    Public Property MyInfoPops() As InfoPops
        Get
            Return Me._myInfoPops
        End Get
        Set(ByVal value As InfoPops)
            Me._myInfoPops = value
        End Set
    End Property

    ''' <summary>
    ''' Written and read second among the child sections, straight after MyFilePaths. Its own
    ''' WriteProperties and ReadProperties take no prefix argument.
    ''' </summary>
    Private _myLocationSize As New LocationSize
    Public Property MyLocationSize() As LocationSize
        Get
            Return Me._myLocationSize
        End Get
        Set(ByVal value As LocationSize)
            Me._myLocationSize = value
        End Set
    End Property

    ''' <summary>
    ''' The first child section written after this class's own Settings block, and the first read
    ''' back.
    ''' </summary>
    Private _myFilePaths As New FilePaths
    Public Property MyFilePaths() As FilePaths
        Get
            Return Me._myFilePaths
        End Get
        Set(ByVal value As FilePaths)
            Me._myFilePaths = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as True on a fresh instance. Like the other scalar properties it is stored through
    ''' the Settings block that XmlUtilities writes for this object.
    ''' </summary>
    Private _initialActivation As Boolean = True
    ''' <summary>
    ''' Browsable(True) comes from System.ComponentModel and makes the property visible in a
    ''' PropertyGrid. Most scalar settings in these classes carry it.
    ''' </summary>
    <Browsable(True)> _
    Public Property InitialActivation() As Boolean
        Get
            Return Me._initialActivation
        End Get
        Set(ByVal value As Boolean)
            Me._initialActivation = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0. It is a plain Integer, so this class places no range limit on the value.
    ''' </summary>
    Private _selectedBackground As Integer = 0
    <Browsable(True)> _
    Public Property SelectedBackground() As Integer
        Get
            Return Me._selectedBackground
        End Get
        Set(ByVal value As Integer)
            Me._selectedBackground = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 2 and, unlike most of its neighbours, carries no Browsable attribute.
    ''' </summary>
    Private _currentTelerikTheme As Integer = 2
    Public Property CurrentTelerikTheme() As Integer
        Get
            Return Me._currentTelerikTheme
        End Get
        Set(ByVal value As Integer)
            Me._currentTelerikTheme = value
        End Set
    End Property

    Private _selectedTheme As Integer
    <Browsable(True)> _
    Public Property SelectedTheme() As Integer
        Get
            Return Me._selectedTheme
        End Get
        Set(ByVal value As Integer)
            Me._selectedTheme = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized with the explicit prefix "NumberWordsActive", so the caller, not the NumberWords
    ''' class, chooses the element name for this collection.
    ''' </summary>
    Private _numberWordsActive As New NumberWords
    Public Property NumberWordsActive() As NumberWords
        Get
            Return Me._numberWordsActive
        End Get
        Set(ByVal value As NumberWords)
            Me._numberWordsActive = value
        End Set
    End Property

    Private _myDocumentFonts As New DocumentFonts
    Public Property MyDocumentFonts() As DocumentFonts
        Get
            Return Me._myDocumentFonts
        End Get
        Set(ByVal value As DocumentFonts)
            Me._myDocumentFonts = value
        End Set
    End Property

    Private _myDocumentColors As New DocumentColors
    Public Property MyDocumentColors() As DocumentColors
        Get
            Return Me._myDocumentColors
        End Get
        Set(ByVal value As DocumentColors)
            Me._myDocumentColors = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so a fresh instance can be compared or
    ''' concatenated without a null check. The same holds for the other String settings that start
    ''' empty.
    ''' </summary>
    Private _appScreen As String = String.Empty
    <Browsable(True)> _
    Public Property AppScreen() As String
        Get
            Return Me._appScreen
        End Get
        Set(ByVal value As String)
            Me._appScreen = value
        End Set
    End Property

    ''' <summary>
    ''' Layout state kept as one opaque String. This class neither parses nor checks it.
    ''' </summary>
    Private _quickAccessLayout As String = String.Empty
    <Browsable(True)> _
    Public Property QuickAccessLayout() As String
        Get
            Return Me._quickAccessLayout
        End Get
        Set(ByVal value As String)
            Me._quickAccessLayout = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 250, and BarOptionsWidth below starts at 350. Both are plain Integers with no
    ''' bounds enforced here.
    ''' </summary>
    Private _barItemsWidth As Integer = 250
    <Browsable(True)> _
    Public Property BarItemsWidth() As Integer
        Get
            Return Me._barItemsWidth
        End Get
        Set(ByVal value As Integer)
            Me._barItemsWidth = value
        End Set
    End Property

    Private _barOptionsWidth As Integer = 350
    <Browsable(True)> _
    Public Property BarOptionsWidth() As Integer
        Get
            Return Me._barOptionsWidth
        End Get
        Set(ByVal value As Integer)
            Me._barOptionsWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so the collection object stays the same for the lifetime of this settings object.
    ''' ReadProperties fills this instance in place, and a reference a caller obtained earlier still
    ''' points at the loaded data.
    ''' </summary>
    Private _recentDocuments As New RecentDocumentCollection
    Public ReadOnly Property RecentDocuments() As RecentDocumentCollection
        Get
            Return Me._recentDocuments
        End Get
    End Property

    Private _myPictureEditorSettings As New PictureEditorSettings
    Public Property MyPictureEditorSettings() As PictureEditorSettings
        Get
            Return Me._myPictureEditorSettings
        End Get
        Set(ByVal value As PictureEditorSettings)
            Me._myPictureEditorSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 70. The setter accepts any Integer, including zero or negative values.
    ''' </summary>
    Private _documentZoom As Integer = 70
    <Browsable(True)> _
    Public Property DocumentZoom() As Integer
        Get
            Return Me._documentZoom
        End Get
        Set(ByVal value As Integer)
            Me._documentZoom = value
        End Set
    End Property

    ''' <summary>
    ''' The two spell-check flags start differently: the data-grid one is False and the text-entry
    ''' one below is True.
    ''' </summary>
    Private _autoSpellCheckerEpigraphsDataGrid As Boolean
    <Browsable(True)> _
    Public Property AutoSpellCheckerEpigraphsDataGrid() As Boolean
        Get
            Return Me._autoSpellCheckerEpigraphsDataGrid
        End Get
        Set(ByVal value As Boolean)
            Me._autoSpellCheckerEpigraphsDataGrid = value
        End Set
    End Property

    Private _autoSpellCheckerEpigraphsTextEntry As Boolean = True
    <Browsable(True)> _
    Public Property AutoSpellCheckerEpigraphsTextEntry() As Boolean
        Get
            Return Me._autoSpellCheckerEpigraphsTextEntry
        End Get
        Set(ByVal value As Boolean)
            Me._autoSpellCheckerEpigraphsTextEntry = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized with the caller-supplied prefix "ActivityFolders" on both the write and the read
    ''' side. The two strings must stay identical for saved values to come back.
    ''' </summary>
    Private _activityFolders As New TreeViewFolders
    Public Property ActivityFolders() As TreeViewFolders
        Get
            Return Me._activityFolders
        End Get
        Set(ByVal value As TreeViewFolders)
            Me._activityFolders = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 3. This is a count, and nothing here stops zero or a negative value from being
    ''' stored.
    ''' </summary>
    Private _magicDistillerMinChars As Integer = 3
    <Browsable(True)> _
    Public Property MagicDistillerMinChars() As Integer
        Get
            Return Me._magicDistillerMinChars
        End Get
        Set(ByVal value As Integer)
            Me._magicDistillerMinChars = value
        End Set
    End Property

    ''' <summary>
    ''' Typed PrintMenuSettings, which writes itself under the fixed prefix "PrintMenuSettings". It
    ''' is a separate section from the PrintSettings property further down.
    ''' </summary>
    Private _myPrintDialogSettings As New PrintMenuSettings
    Public Property MyPrintDialogSettings() As PrintMenuSettings
        Get
            Return Me._myPrintDialogSettings
        End Get
        Set(ByVal value As PrintMenuSettings)
            Me._myPrintDialogSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Both division formats are Integers that start at 0. The meaning of each value lies with the
    ''' code that consumes them.
    ''' </summary>
    Private _horizontalDivisionFormat As Integer
    <Browsable(True)> _
    Public Property HorizontalDivisionFormat() As Integer
        Get
            Return Me._horizontalDivisionFormat
        End Get
        Set(ByVal value As Integer)
            Me._horizontalDivisionFormat = value
        End Set
    End Property

    Private _verticalDivisionFormat As Integer
    <Browsable(True)> _
    Public Property VerticalDivisionFormat() As Integer
        Get
            Return Me._verticalDivisionFormat
        End Get
        Set(ByVal value As Integer)
            Me._verticalDivisionFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as the text "of" and is stored verbatim as a String.
    ''' </summary>
    Private _multiplicationOfFormat As String = "of"
    <Browsable(True)> _
    Public Property MultiplicationOfFormat() As String
        Get
            Return Me._multiplicationOfFormat
        End Get
        Set(ByVal value As String)
            Me._multiplicationOfFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 2. The unit of the interval is not fixed in this class.
    ''' </summary>
    Private _backupInterval As Integer = 2
    <Browsable(True)> _
    Public Property BackupInterval() As Integer
        Get
            Return Me._backupInterval
        End Get
        Set(ByVal value As Integer)
            Me._backupInterval = value
        End Set
    End Property

    ''' <summary>
    ''' The property has the same name as its type, so inside this class Me.PrintSettings refers to
    ''' the property, not to the type.
    ''' </summary>
    Private _printSettings As New PrintSettings
    Public Property PrintSettings() As PrintSettings
        Get
            Return Me._printSettings
        End Get
        Set(ByVal value As PrintSettings)
            Me._printSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as False, the Boolean default.
    ''' </summary>
    Private _globalPrintSettingsActive As Boolean
    <Browsable(True)> _
    Public Property GlobalPrintSettingsActive() As Boolean
        Get
            Return Me._globalPrintSettingsActive
        End Get
        Set(ByVal value As Boolean)
            Me._globalPrintSettingsActive = value
        End Set
    End Property

    ''' <summary>
    ''' The default header settings and the footer settings below are separate objects, each with
    ''' its own WriteProperties and ReadProperties. They are written and read one after the other.
    ''' </summary>
    Private _defaultDocumentHeaderProperties As New HeaderProperties
    Public Property DefaultDocumentHeaderProperties() As HeaderProperties
        Get
            Return Me._defaultDocumentHeaderProperties
        End Get
        Set(ByVal value As HeaderProperties)
            Me._defaultDocumentHeaderProperties = value
        End Set
    End Property

    Private _defaultDocumentFooterProperties As New FooterProperties
    Public Property DefaultDocumentFooterProperties() As FooterProperties
        Get
            Return Me._defaultDocumentFooterProperties
        End Get
        Set(ByVal value As FooterProperties)
            Me._defaultDocumentFooterProperties = value
        End Set
    End Property

    ''' <summary>
    ''' The theme is kept as a name String with "Blue" as its starting value, not as an enumeration,
    ''' so any text can be stored.
    ''' </summary>
    Private _interfaceTheme As String = "Blue"
    <Browsable(True)> _
    Public Property InterfaceTheme() As String
        Get
            Return Me._interfaceTheme
        End Get
        Set(ByVal value As String)
            Me._interfaceTheme = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as "English (U.S.)". It is stored as a display-style String, so it must match exactly
    ''' whatever the consuming code compares it against.
    ''' </summary>
    Private _spellingDictionaryName As String = "English (U.S.)"
    <Browsable(True)> _
    Public Property SpellingDictionaryName() As String
        Get
            Return Me._spellingDictionaryName
        End Get
        Set(ByVal value As String)
            Me._spellingDictionaryName = value
        End Set
    End Property

    Private _customTextEditorAutoSpell As Boolean
    <Browsable(True)> _
    Public Property CustomTextEditorAutoSpell() As Boolean
        Get
            Return Me._customTextEditorAutoSpell
        End Get
        Set(ByVal value As Boolean)
            Me._customTextEditorAutoSpell = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1 as a plain Integer.
    ''' </summary>
    Private _checkForUpdatesSchedule As Integer = 1
    <Browsable(True)> _
    Public Property CheckForUpdatesSchedule() As Integer
        Get
            Return Me._checkForUpdatesSchedule
        End Get
        Set(ByVal value As Integer)
            Me._checkForUpdatesSchedule = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String rather than a DateTime, so this class does no parsing or format checking on
    ''' it. It starts empty on a fresh instance.
    ''' </summary>
    Private _lastCheckForUpdate As String = String.Empty
    <Browsable(True)> _
    Public Property LastCheckForUpdate() As String
        Get
            Return Me._lastCheckForUpdate
        End Get
        Set(ByVal value As String)
            Me._lastCheckForUpdate = value
        End Set
    End Property

    Private _alertOnlyIfUpdateAvailable As Boolean = True
    <Browsable(True)> _
    Public Property AlertOnlyIfUpdateAvailable() As Boolean
        Get
            Return Me._alertOnlyIfUpdateAvailable
        End Get
        Set(ByVal value As Boolean)
            Me._alertOnlyIfUpdateAvailable = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Color.Red. Color is a structure, so the getter hands back a copy, and changing
    ''' that copy does not change the stored setting.
    ''' </summary>
    Private _keyColor As Color = Color.Red
    <Browsable(True)> _
    Public Property KeyColor() As Color
        Get
            Return Me._keyColor
        End Get
        Set(ByVal value As Color)
            Me._keyColor = value
        End Set
    End Property

    ''' <summary>
    ''' Written and read after RecentDocuments and before NumberWordsActive in both serialization
    ''' methods.
    ''' </summary>
    Private _numbering As New NumberingProperties
    Public Property Numbering() As NumberingProperties
        Get
            Return Me._numbering
        End Get
        Set(ByVal value As NumberingProperties)
            Me._numbering = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as True, like the two close-time options below.
    ''' </summary>
    Private _digitGrouping As Boolean = True
    <Browsable(True)> _
    Public Property DigitGrouping() As Boolean
        Get
            Return Me._digitGrouping
        End Get
        Set(ByVal value As Boolean)
            Me._digitGrouping = value
        End Set
    End Property

    Private _makeDefaultHeaderFooterOnClose As Boolean = True
    <Browsable(True)> _
    Public Property MakeDefaultHeaderFooterOnClose() As Boolean
        Get
            Return Me._makeDefaultHeaderFooterOnClose
        End Get
        Set(ByVal value As Boolean)
            Me._makeDefaultHeaderFooterOnClose = value
        End Set
    End Property

    Private _saveElementOptionsOnClose As Boolean = True
    <Browsable(True)> _
    Public Property SaveElementOptionsOnClose() As Boolean
        Get
            Return Me._saveElementOptionsOnClose
        End Get
        Set(ByVal value As Boolean)
            Me._saveElementOptionsOnClose = value
        End Set
    End Property

    ''' <summary>
    ''' Written and read after MyDocumentColors and before MyDefaultFolders.
    ''' </summary>
    Private _myBackgroundProperties As New BackgroundProperties
    Public Property MyBackgroundProperties() As BackgroundProperties
        Get
            Return Me._myBackgroundProperties
        End Get
        Set(ByVal value As BackgroundProperties)
            Me._myBackgroundProperties = value
        End Set
    End Property

    ''' <summary>
    ''' The four DefaultAnswerLine settings together give a new answer line its starting look: width
    ''' 1, visible, solid dash style and black.
    ''' </summary>
    Private _defaultAnswerLineWidth As Integer = 1
    <Browsable(True)> _
    Public Property DefaultAnswerLineWidth() As Integer
        Get
            Return Me._defaultAnswerLineWidth
        End Get
        Set(ByVal value As Integer)
            Me._defaultAnswerLineWidth = value
        End Set
    End Property

    Private _defaultAnswerLineVisibility As Boolean = True
    <Browsable(True)> _
    Public Property DefaultAnswerLineVisibility() As Boolean
        Get
            Return Me._defaultAnswerLineVisibility
        End Get
        Set(ByVal value As Boolean)
            Me._defaultAnswerLineVisibility = value
        End Set
    End Property

    ''' <summary>
    ''' DashStyle is the System.Drawing.Drawing2D enumeration, so this stores one of its named
    ''' members.
    ''' </summary>
    Private _defaultAnswerLineDashStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    <Browsable(True)> _
    Public Property DefaultAnswerLineDashStyle() As Drawing2D.DashStyle
        Get
            Return Me._defaultAnswerLineDashStyle
        End Get
        Set(ByVal value As Drawing2D.DashStyle)
            Me._defaultAnswerLineDashStyle = value
        End Set
    End Property

    Private _defaultAnswerLineColor As Color = Color.Black
    <Browsable(True)> _
    Public Property DefaultAnswerLineColor() As Color
        Get
            Return Me._defaultAnswerLineColor
        End Get
        Set(ByVal value As Color)
            Me._defaultAnswerLineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Written and read after MyBackgroundProperties and before MyInfoPops.
    ''' </summary>
    Private _myDefaultFolders As New DefaultFolders
    Public Property MyDefaultFolders() As DefaultFolders
        Get
            Return Me._myDefaultFolders
        End Get
        Set(ByVal value As DefaultFolders)
            Me._myDefaultFolders = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as True on a fresh instance.
    ''' </summary>
    Private _showEvaluationMode As Boolean = True
    <Browsable(True)> _
    Public Property ShowEvaluationMode() As Boolean
        Get
            Return Me._showEvaluationMode
        End Get
        Set(ByVal value As Boolean)
            Me._showEvaluationMode = value
        End Set
    End Property

    ''' <summary> Write properties to xml using an XmlWriter </summary>
    Public Sub WriteProperties()

        ' File Information:
        Dim strXmlFilePath As String = FileUtilities.AcquireApplicationDataPath() & "\" & "appsettings.xml"
        If strXmlFilePath = String.Empty Then Exit Sub

        ' Xml Writer Settings:
        Dim xmlSettings As New XmlWriterSettings
        ' Each attribute goes on its own line and elements are indented. This affects only the
        ' layout of the file, not the values read back.
        xmlSettings.NewLineOnAttributes = True
        xmlSettings.Indent = True

        ' Open XML File:
        Dim myFileStream As FileStream = Nothing

        ' The outer Try/Finally owns the file stream and disposes it on every path, whether
        ' writing succeeds, fails or exits early.
        Try

            ' When the helper returns Nothing the method ends without writing anything. The
            ' Finally block still runs but finds no stream to dispose.
            myFileStream = FileUtilities.OpenFileStreamWrite(strXmlFilePath, False)
            If myFileStream Is Nothing Then Exit Sub

            ' Only ObjectDisposedException, IOException and InvalidOperationException are caught
            ' here, and they are discarded, so the caller gets no signal for those failures. Any
            ' other exception propagates after the outer Finally has disposed the stream.
            Try

                ' A writer made by XmlWriter.Create over a Stream leaves that stream open when it
                ' is disposed, because CloseOutput defaults to False. That is why the stream is
                ' disposed separately in the Finally block.
                Using myWriter As XmlWriter = XmlWriter.Create(myFileStream, xmlSettings)

                    ' Write Document Node:
                    XmlUtilities.WriteXmlDocHeader(myWriter)

                    ' Write Settings Children:
                    myWriter.WriteStartElement("ApplicationSettings", "http://www.zallalor.com")
                    ' The application info block is the first thing inside the root element and
                    ' uses "ApplicationSettings" as its name.
                    XmlUtilities.WriteApplicationInfo(myWriter, "ApplicationSettings")
                    ' This object's own public properties are written under the prefix "Settings".
                    ' ReadProperties reads them back with the same prefix, so the two strings must
                    ' stay in step.
                    XmlUtilities.WriteProperties(myWriter, Me, "Settings")
                    ' The child sections follow in a fixed order that ReadProperties repeats line
                    ' for line. A new grouped settings object needs a call in both lists, or it
                    ' will be saved but never restored.
                    Me.MyFilePaths.WriteProperties(myWriter)
                    Me.MyLocationSize.WriteProperties(myWriter)
                    Me.MyPrintDialogSettings.WriteProperties(myWriter)
                    Me.PrintSettings.WriteProperties(myWriter)
                    ' ActivityFolders and NumberWordsActive receive their prefix from here. The
                    ' other children pass a fixed prefix of their own internally, as
                    ' PrintMenuSettings and DefaultFolders do.
                    Me.ActivityFolders.WriteProperties(myWriter, "ActivityFolders")
                    Me.DefaultDocumentHeaderProperties.WriteProperties(myWriter)
                    Me.DefaultDocumentFooterProperties.WriteProperties(myWriter)
                    Me.RecentDocuments.WriteProperties(myWriter)
                    Me.Numbering.WriteProperties(myWriter)
                    Me.NumberWordsActive.WriteProperties(myWriter, "NumberWordsActive")
                    Me.MyDocumentFonts.WriteProperties(myWriter)
                    Me.MyDocumentColors.WriteProperties(myWriter)
                    Me.MyBackgroundProperties.WriteProperties(myWriter)
                    Me.MyDefaultFolders.WriteProperties(myWriter)
                    Me.MyInfoPops.WriteProperties(myWriter)
                    Me.MyPictureEditorSettings.WriteProperties(myWriter)
                    ' Closes the ApplicationSettings root before the document is ended, so every
                    ' child section sits inside that root.
                    myWriter.WriteEndElement()

                    ' End Doc:
                    myWriter.WriteEndDocument()
                    ' Flush to writer:
                    myWriter.Flush()

                End Using

            Catch ex As System.ObjectDisposedException
            Catch ex As System.IO.IOException
            Catch ex As System.InvalidOperationException
            End Try

        Finally
            ' Disposing the stream can raise an IOException while data is flushed to disk. It is
            ' caught here so it cannot escape from the Finally block.
            Try
                If myFileStream IsNot Nothing Then myFileStream.Dispose()
            Catch ex As System.IO.IOException
            End Try

        End Try

    End Sub

    ''' <summary> Uses an XmlReader to set the properties of this class. </summary>
    Public Sub ReadProperties()

        ' Builds the same path that WriteProperties builds, so a load reads exactly the file the
        ' last save produced.
        Dim strXmlFilePath As String = FileUtilities.AcquireApplicationDataPath() & "\" & "appsettings.xml"
        If strXmlFilePath = String.Empty Then Exit Sub
        ' When no file exists the method returns and every property keeps its current value, which
        ' on a new instance means the field-initializer defaults.
        If System.IO.File.Exists(strXmlFilePath) = False Then Exit Sub

        ' Opened before the Try block, so the early exit on Nothing needs no cleanup. Every exit
        ' after this point, including the XmlException exit, passes through the Finally block that
        ' closes the stream.
        Dim myFileStream As FileStream = FileUtilities.OpenFileStreamReadOnly(strXmlFilePath, False)
        If myFileStream Is Nothing Then Exit Sub

        Try

        ' Load Document:

        Dim myDocument As New XmlDocument

        ' The whole file is parsed into memory before any property is touched, so malformed XML
        ' leaves every setting unchanged.
        Try
            myDocument.Load(myFileStream)
        Catch ex As XmlException
            Exit Sub
        End Try

        ' The navigator starts at the document root, which is why SelectChildren can find the
        ' top-level ApplicationSettings element directly.
        Dim myNavigator As XPathNavigator = myDocument.CreateNavigator

        If myNavigator Is Nothing Then Exit Sub

        ' The element name and namespace URI must match those in the WriteStartElement call in
        ' WriteProperties. A root element with another name or namespace is not selected.
        Dim myIterator As XPathNodeIterator = myNavigator.SelectChildren("ApplicationSettings", "http://www.zallalor.com")
        ' MoveNext positions the iterator on the first matching element. The same iterator, with
        ' that current node, is then passed to every call below.
        myIterator.MoveNext()

        ' Mirrors the order of WriteProperties: first this object's Settings block, then each
        ' child section reading through the shared iterator.
        XmlUtilities.ReadProperties(myIterator, Me, "Settings", False)
        Me.MyFilePaths.ReadProperties(myIterator)
        Me.MyLocationSize.ReadProperties(myIterator)
        Me.MyPrintDialogSettings.ReadProperties(myIterator)
        Me.PrintSettings.ReadProperties(myIterator)
        Me.ActivityFolders.ReadProperties(myIterator, "ActivityFolders")
        Me.DefaultDocumentHeaderProperties.ReadProperties(myIterator)
        Me.DefaultDocumentFooterProperties.ReadProperties(myIterator)
        Me.RecentDocuments.ReadProperties(myIterator)
        Me.Numbering.ReadProperties(myIterator)
        Me.NumberWordsActive.ReadProperties(myIterator, "NumberWordsActive")
        Me.MyDocumentFonts.ReadProperties(myIterator)
        Me.MyDocumentColors.ReadProperties(myIterator)
        Me.MyBackgroundProperties.ReadProperties(myIterator)
        Me.MyDefaultFolders.ReadProperties(myIterator)
        Me.MyInfoPops.ReadProperties(myIterator)
        Me.MyPictureEditorSettings.ReadProperties(myIterator)

        Finally
            ' The stream is closed on every path once it has been opened, including early exits
            ' and exceptions.
            myFileStream.Close()
        End Try

    End Sub

#Region " IDisposable Support "
    ' IDisposable
    Private disposedValue As Boolean
    ''' <summary>
    ''' disposedValue records that disposal has run, so later calls only set the flag again. The
    ''' method is Protected Overridable so a subclass can add its own cleanup.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this instance, because disposal
        ' has already happened.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class

''' <summary>
''' Stores a window's size, position, state and splitter values. Its serialization takes the prefix
''' from the caller, so instances can be saved under different names.
''' </summary>
Public Class WindowLocationSize

    ''' <summary>
    ''' Default geometry is 780 by 580, placed at 100,100 by the Left and Top defaults below.
    ''' </summary>
    Private _width As Integer = 780
    <Browsable(True)> _
    Public Property Width() As Integer
        Get
            Return Me._width
        End Get
        Set(ByVal value As Integer)
            Me._width = value
        End Set
    End Property

    Private _height As Integer = 580
    <Browsable(True)> _
    Public Property Height() As Integer
        Get
            Return Me._height
        End Get
        Set(ByVal value As Integer)
            Me._height = value
        End Set
    End Property

    Private _left As Integer = 100
    <Browsable(True)> _
    Public Property Left() As Integer
        Get
            Return Me._left
        End Get
        Set(ByVal value As Integer)
            Me._left = value
        End Set
    End Property

    Private _top As Integer = 100
    <Browsable(True)> _
    Public Property Top() As Integer
        Get
            Return Me._top
        End Get
        Set(ByVal value As Integer)
            Me._top = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a plain Integer starting at 0, not as an enumeration type, so any Integer is
    ''' accepted.
    ''' </summary>
    Private _windowState As Integer = 0
    <Browsable(True)> _
    Public Property WindowState() As Integer
        Get
            Return Me._windowState
        End Get
        Set(ByVal value As Integer)
            Me._windowState = value
        End Set
    End Property

    ''' <summary>
    ''' SplitterDistance starts at 450 and SplitterWidth at 260. Neither is checked against Width or
    ''' Height.
    ''' </summary>
    Private _splitterDistance As Integer = 450
    <Browsable(True)> _
    Public Property SplitterDistance() As Integer
        Get
            Return Me._splitterDistance
        End Get
        Set(ByVal value As Integer)
            Me._splitterDistance = value
        End Set
    End Property

    Private _splitterWidth As Integer = 260
    <Browsable(True)> _
    Public Property SplitterWidth() As Integer
        Get
            Return Me._splitterWidth
        End Get
        Set(ByVal value As Integer)
            Me._splitterWidth = value
        End Set
    End Property

    ''' <summary>
    ''' A Single fraction starting at 0.4. It is the only property in this class without a Browsable
    ''' attribute.
    ''' </summary>
    Private _splitterRatio2 As Single = 0.4F
    Public Property SplitterRatio2() As Single
        Get
            Return Me._splitterRatio2
        End Get
        Set(ByVal value As Single)
            Me._splitterRatio2 = value
        End Set
    End Property

    ''' <summary> Write properties to xml using an XmlWriter </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter, ByVal prefix As String) As XmlWriter
        ' A Nothing writer is returned unchanged. Otherwise the method returns whatever
        ' XmlUtilities.WriteProperties returns, so callers can keep using the result.
        If Not writer Is Nothing Then writer = XmlUtilities.WriteProperties(writer, Me, prefix)
        Return writer
    End Function

    ''' <summary> Uses an XmlReader to set the properties of this class. </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal prefix As String)
        ' A Nothing iterator is ignored, which leaves every property at its current value.
        If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, prefix, False)
    End Sub

End Class

''' <summary>
''' Holds one Boolean per activity topic, serialized under a prefix chosen by the caller. Checked
''' field by field, only BasicNumberOperations starts as True, so a fresh instance has just that one
''' flag set.
''' </summary>
Public Class TreeViewFolders

    Private _algebra As Boolean
    <Browsable(True)> _
    Public Property Algebra() As Boolean
        Get
            Return Me._algebra
        End Get
        Set(ByVal value As Boolean)
            Me._algebra = value
        End Set
    End Property

    Private _advancedNumberOperations As Boolean
    <Browsable(True)> _
    Public Property AdvancedNumberOperations() As Boolean
        Get
            Return Me._advancedNumberOperations
        End Get
        Set(ByVal value As Boolean)
            Me._advancedNumberOperations = value
        End Set
    End Property

    Private _basicNumberOperations As Boolean = True
    <Browsable(True)> _
    Public Property BasicNumberOperations() As Boolean
        Get
            Return Me._basicNumberOperations
        End Get
        Set(ByVal value As Boolean)
            Me._basicNumberOperations = value
        End Set
    End Property

    ''' <summary>
    ''' The explicit False is the same value an uninitialized Boolean field would have.
    ''' </summary>
    Private _custom As Boolean = False
    <Browsable(True)> _
    Public Property Custom() As Boolean
        Get
            Return Me._custom
        End Get
        Set(ByVal value As Boolean)
            Me._custom = value
        End Set
    End Property

    Private _tablesAndDrills As Boolean
    <Browsable(True)> _
    Public Property TablesAndDrills() As Boolean
        Get
            Return Me._tablesAndDrills
        End Get
        Set(ByVal value As Boolean)
            Me._tablesAndDrills = value
        End Set
    End Property

    Private _fractions As Boolean
    <Browsable(True)> _
    Public Property Fractions() As Boolean
        Get
            Return Me._fractions
        End Get
        Set(ByVal value As Boolean)
            Me._fractions = value
        End Set
    End Property

    Private _numberConcepts As Boolean
    <Browsable(True)> _
    Public Property NumberConcepts() As Boolean
        Get
            Return Me._numberConcepts
        End Get
        Set(ByVal value As Boolean)
            Me._numberConcepts = value
        End Set
    End Property

    Private _numberLines As Boolean
    <Browsable(True)> _
    Public Property NumberLines() As Boolean
        Get
            Return Me._numberLines
        End Get
        Set(ByVal value As Boolean)
            Me._numberLines = value
        End Set
    End Property

    Private _numeration As Boolean
    <Browsable(True)> _
    Public Property Numeration() As Boolean
        Get
            Return Me._numeration
        End Get
        Set(ByVal value As Boolean)
            Me._numeration = value
        End Set
    End Property


    Private _ratioPercent As Boolean
    <Browsable(True)> _
    Public Property RatioPercent() As Boolean
        Get
            Return Me._ratioPercent
        End Get
        Set(ByVal value As Boolean)
            Me._ratioPercent = value
        End Set
    End Property

    Private _time As Boolean
    <Browsable(True)> _
    Public Property Time() As Boolean
        Get
            Return Me._time
        End Get
        Set(ByVal value As Boolean)
            Me._time = value
        End Set
    End Property

    Private _geometry As Boolean
    <Browsable(True)> _
    Public Property Geometry() As Boolean
        Get
            Return Me._geometry
        End Get
        Set(ByVal value As Boolean)
            Me._geometry = value
        End Set
    End Property

    Private _puzzles As Boolean
    <Browsable(True)> _
    Public Property Puzzles() As Boolean
        Get
            Return Me._puzzles
        End Get
        Set(ByVal value As Boolean)
            Me._puzzles = value
        End Set
    End Property

    Private _measurement As Boolean
    <Browsable(True)> _
    Public Property Measurement() As Boolean
        Get
            Return Me._measurement
        End Get
        Set(ByVal value As Boolean)
            Me._measurement = value
        End Set
    End Property

    Private _graphPaper As Boolean
    <Browsable(True)> _
    Public Property GraphPaper() As Boolean
        Get
            Return Me._graphPaper
        End Get
        Set(ByVal value As Boolean)
            Me._graphPaper = value
        End Set
    End Property

    Private _graphing As Boolean
    <Browsable(True)> _
    Public Property Graphing() As Boolean
        Get
            Return Me._graphing
        End Get
        Set(ByVal value As Boolean)
            Me._graphing = value
        End Set
    End Property

    Private _coordinates As Boolean
    <Browsable(True)> _
    Public Property Coordinates() As Boolean
        Get
            Return Me._coordinates
        End Get
        Set(ByVal value As Boolean)
            Me._coordinates = value
        End Set
    End Property

    Private _consumerMath As Boolean
    <Browsable(True)> _
    Public Property ConsumerMath() As Boolean
        Get
            Return Me._consumerMath
        End Get
        Set(ByVal value As Boolean)
            Me._consumerMath = value
        End Set
    End Property

    Private _probability As Boolean
    <Browsable(True)> _
    Public Property Probability() As Boolean
        Get
            Return Me._probability
        End Get
        Set(ByVal value As Boolean)
            Me._probability = value
        End Set
    End Property

    ''' <summary> Write properties to xml using an XmlWriter </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter, ByVal prefix As String) As XmlWriter
        If Not writer Is Nothing Then writer = XmlUtilities.WriteProperties(writer, Me, prefix)
        Return writer
    End Function

    ''' <summary> Uses an XmlReader to set the properties of this class. </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal prefix As String)
        If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, prefix, False)
    End Sub


End Class

''' <summary>
''' Holds four integer version parts that all start at 0. It has no XML methods of its own. The
''' properties lack an access modifier, which makes them Public in a Visual Basic class.
''' </summary>
Public Class AppVersion

    ''' <summary>
    ''' An empty parameterless constructor, which behaves the same as the default one.
    ''' </summary>
    Sub New()

    End Sub

    Private _major As Integer
    Property Major() As Integer
        Get
            Return Me._major
        End Get
        Set(ByVal value As Integer)
            Me._major = value
        End Set
    End Property

    Private _minor As Integer

    Property Minor() As Integer
        Get
            Return Me._minor
        End Get
        Set(ByVal value As Integer)
            Me._minor = value
        End Set
    End Property

    Private _build As Integer
    Property Build() As Integer
        Get
            Return Me._build
        End Get
        Set(ByVal value As Integer)
            Me._build = value
        End Set
    End Property

    Private _revision As Integer
    Property Revision() As Integer
        Get
            Return Me._revision
        End Get
        Set(ByVal value As Integer)
            Me._revision = value
        End Set
    End Property

End Class

''' <summary>
''' Holds print-menu choices and serializes them under the fixed prefix "PrintMenuSettings".
''' </summary>
Public Class PrintMenuSettings

    ''' <summary>
    ''' Starts at 0 as a plain Integer with no range check.
    ''' </summary>
    Private _pagesSelection As Integer
    <Browsable(True)> _
    Public Property PagesSelection() As Integer
        Get
            Return Me._pagesSelection
        End Get
        Set(ByVal value As Integer)
            Me._pagesSelection = value
        End Set
    End Property

    ''' <summary>
    ''' The page range is kept as two Strings that both start empty. This class does no numeric
    ''' parsing or From/To ordering check.
    ''' </summary>
    Private _fromPage As String = String.Empty
    <Browsable(True)> _
    Public Property FromPage() As String
        Get
            Return Me._fromPage
        End Get
        Set(ByVal value As String)
            Me._fromPage = value
        End Set
    End Property

    Private _toPage As String = String.Empty
    <Browsable(True)> _
    Public Property ToPage() As String
        Get
            Return Me._toPage
        End Get
        Set(ByVal value As String)
            Me._toPage = value
        End Set
    End Property

    ''' <summary>
    ''' PrintDocuments and PrintAnswerKeys both start at 1 as plain Integers, and Collate starts as
    ''' True.
    ''' </summary>
    Private _printDocuments As Integer = 1
    <Browsable(True)> _
    Public Property PrintDocuments() As Integer
        Get
            Return Me._printDocuments
        End Get
        Set(ByVal value As Integer)
            Me._printDocuments = value
        End Set
    End Property

    Private _printAnswerKeys As Integer = 1
    <Browsable(True)> _
    Public Property PrintAnswerKeys() As Integer
        Get
            Return Me._printAnswerKeys
        End Get
        Set(ByVal value As Integer)
            Me._printAnswerKeys = value
        End Set
    End Property

    Private _collate As Boolean = True
    <Browsable(True)> _
    Public Property Collate() As Boolean
        Get
            Return Me._collate
        End Get
        Set(ByVal value As Boolean)
            Me._collate = value
        End Set
    End Property

    ''' <summary> Write properties to xml using an XmlWriter </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
        ' The prefix is fixed inside the method, so every PrintMenuSettings instance is stored
        ' under the same section name.
        If Not writer Is Nothing Then writer = XmlUtilities.WriteProperties(writer, Me, "PrintMenuSettings")
        Return writer
    End Function

    ''' <summary> Uses an XmlReader to set the properties of this class. </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        ' Reads with the same fixed prefix that WriteProperties writes. Changing one string
        ' without the other stops saved values from loading.
        If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, "PrintMenuSettings", False)
    End Sub


End Class

''' <summary>
''' Holds folder paths as Strings that all start empty, serialized under the fixed prefix
''' "DefaultFolders".
''' </summary>
Public Class DefaultFolders

    Private _templates As String = String.Empty
    <Browsable(True)> _
    Public Property Templates() As String
        Get
            Return Me._templates
        End Get
        Set(ByVal value As String)
            Me._templates = value
        End Set
    End Property

    Private _clipartFolder As String = String.Empty
    <Browsable(True)> _
    Public Property ClipartFolder() As String
        Get
            Return Me._clipartFolder
        End Get
        Set(ByVal value As String)
            Me._clipartFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other folder paths in this class, this one carries no Browsable attribute.
    ''' </summary>
    Private _imageFolder As String = String.Empty
    Public Property ImageFolder() As String
        Get
            Return Me._imageFolder
        End Get
        Set(ByVal value As String)
            Me._imageFolder = value
        End Set
    End Property

    Private _smallImages As String = String.Empty
    <Browsable(True)> _
    Public Property SmallImages() As String
        Get
            Return Me._smallImages
        End Get
        Set(ByVal value As String)
            Me._smallImages = value
        End Set
    End Property

    Private _epigraphs As String = String.Empty
    <Browsable(True)> _
    Public Property Epigraphs() As String
        Get
            Return Me._epigraphs
        End Get
        Set(ByVal value As String)
            Me._epigraphs = value
        End Set
    End Property

    Private _currency As String = String.Empty
    <Browsable(True)> _
    Public Property Currency() As String
        Get
            Return Me._currency
        End Get
        Set(ByVal value As String)
            Me._currency = value
        End Set
    End Property

    Private _numberWords As String = String.Empty
    <Browsable(True)> _
    Public Property NumberWords() As String
        Get
            Return Me._numberWords
        End Get
        Set(ByVal value As String)
            Me._numberWords = value
        End Set
    End Property

    Private _data As String = String.Empty
    <Browsable(True)> _
    Public Property Data() As String
        Get
            Return Me._data
        End Get
        Set(ByVal value As String)
            Me._data = value
        End Set
    End Property

    Private _importEpigraphs As String = String.Empty
    <Browsable(True)> _
    Public Property ImportEpigraphs() As String
        Get
            Return Me._importEpigraphs
        End Get
        Set(ByVal value As String)
            Me._importEpigraphs = value
        End Set
    End Property

    Private _documents As String = String.Empty
    <Browsable(True)> _
    Public Property Documents() As String
        Get
            Return Me._documents
        End Get
        Set(ByVal value As String)
            Me._documents = value
        End Set
    End Property


    ''' <summary> Write properties to xml using an XmlWriter </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
        ' A Nothing writer is passed straight back. Otherwise the call goes to XmlUtilities under
        ' the "DefaultFolders" prefix.
        If Not writer Is Nothing Then writer = XmlUtilities.WriteProperties(writer, Me, "DefaultFolders")
        Return writer
    End Function

    ''' <summary> Uses an XmlReader to set the properties of this class. </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, "DefaultFolders", False)
    End Sub

End Class

''' <summary>
''' Wraps a typed collection of NumberWord items. It adds XML round-tripping under a caller-supplied
''' prefix and cloning that gives the copy its own collection.
''' </summary>
Public Class NumberWords
    Implements ICloneable

    ''' <summary>
    ''' A public field, not a property, so callers can replace the whole collection, and the Clone
    ''' method does exactly that on its copy.
    ''' </summary>
    Public Numbers As New MyCollections.TCollection(Of NumberWord)

    ''' <summary> Write properties to xml using an XmlWriter </summary>
    Public Function WriteProperties(ByVal myWriter As XmlWriter, ByVal prefix As String) As XmlWriter
        ' Writing is handed to the collection's WriteXml with the caller's prefix. A Nothing
        ' writer is returned as it was.
        If myWriter Is Nothing = False Then
            myWriter = Me.Numbers.WriteXml(myWriter, prefix)
        End If
        Return myWriter
    End Function

    ''' <summary> Uses an XmlReader to set the properties of this class. </summary>
    Public Sub ReadProperties(ByVal myIterator As XPathNodeIterator, ByVal prefix As String)
        If myIterator Is Nothing = False Then
            ' The prefix names the collection's section, and "NumberWord" is passed as the
            ' per-item element name.
            Me.Numbers.ReadXml(myIterator, prefix, "NumberWord")
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy first. Numbers is then replaced with Numbers.Clone, so
    ''' adding to or removing from one collection does not affect the other.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim myNumberWords As NumberWords = CType(Me.MemberwiseClone, NumberWords)
        ' Without this step the copy and the original would share a single Numbers collection
        ' object.
        myNumberWords.Numbers = CType(Me.Numbers.Clone, MyCollections.TCollection(Of NumberWord))
        Return myNumberWords
    End Function

End Class
