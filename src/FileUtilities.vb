Option Explicit On
Option Strict On
Imports System.IO
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Friend Module FileUtilities

    ''' <summary>
    ''' Obtains the company folder path in the user's Documents folder.
    ''' </summary>
    ''' <returns>String - the company folder in the user's Documents folder.</returns>
    Public Function AcquireZallaLornologiesDocumentsFolder() As String
        Dim documentsFolderPath As String = String.Empty
        Dim personalFolderPath As String = String.Empty
        Dim errMsg As String
        Try
            personalFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Catch ex As ArgumentException
            ' The lookup is retried once. If it fails again, the personal path stays empty.
            Try
                personalFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Catch ex2 As ArgumentException
            End Try
        End Try
        documentsFolderPath = personalFolderPath + "\Schoolhouse Technologies"
        errMsg = DirectoryExists(documentsFolderPath)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Schoolhouse Technologies document folder in personal documents folder. Reason: " + errMsg)
            Return String.Empty
        End If
        Return documentsFolderPath
    End Function

    ''' <summary>
    ''' Obtains the Math Resource Studio 7 folder path in the user's Documents folder.
    ''' </summary>
    ''' <returns>String - the Math Resource Studio 7 folder path in the user's Documents folder.</returns>
    Public Function AcquireMathResourceStudioDocumentsFolder() As String
        ' Returns empty when the company folder failed. That failure was already reported there,
        ' so no second warning is shown here.
        Dim documentsFolderPath As String = AcquireZallaLornologiesDocumentsFolder()
        If documentsFolderPath = String.Empty Then Return String.Empty
        documentsFolderPath += "\Math Resource Studio 7"
        Dim errMsg As String = DirectoryExists(documentsFolderPath)
        If errMsg <> String.Empty Then
            Return String.Empty
        End If
        Return documentsFolderPath
    End Function

    ''' <summary>
    ''' Acquires the user's Documents folder.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireDocumentsDirectory() As String
        ' A folder saved in settings takes priority over the default and is recreated if it was
        ' deleted.
        Dim documentsFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.Documents
        If documentsFolder = String.Empty Then
            documentsFolder = AcquireMathResourceStudioDocumentsFolder()
            If documentsFolder = String.Empty Then Return String.Empty
            documentsFolder += "\Documents"
        End If
        Dim errMsg As String = DirectoryExists(documentsFolder)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Documents folder in the Math Resource Studio folder. Reason: " + errMsg)
            Return String.Empty
        End If

        'Store the documents folder in settings and return it
        FormWorkspace.AppSettings.MyDefaultFolders.Documents = documentsFolder
        Return documentsFolder
    End Function

    ''' <summary>
    ''' Gets the application data folder path.
    ''' </summary>
    ''' <returns>String - the application data folder path.</returns>
    Public Function AcquireApplicationDataPath() As String
        Dim appDataPath As String = String.Empty
        Dim applicationDataFolderPath As String = String.Empty
        Dim errMsg As String
        Try
            ' Unlike the personal folder lookup, no retry is made here.
            applicationDataFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Catch ex As ArgumentException
            Return String.Empty
        Catch ex As DllNotFoundException
            Return String.Empty
        End Try
        ' Both nested folder levels are created by the single DirectoryExists call below.
        appDataPath = applicationDataFolderPath + "\Schoolhouse Technologies\Math Resource Studio 7"
        errMsg = DirectoryExists(appDataPath)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Math Resource Studio 7 product folder in application data folder. Reason: " + errMsg)
            Return String.Empty
        End If
        Return appDataPath
    End Function

    ''' <summary>
    ''' Creates a directory if it does not exist.
    ''' </summary>
    ''' <param name="directoryPath">The directory path.</param>
    ''' <returns>String - empty string if directory created; an error message otherwise.</returns>
    Public Function DirectoryExists(ByVal directoryPath As String) As String
        Dim errMsg As String = String.Empty
        ' Returns empty both when the folder already exists and when it was just created. Callers
        ' test only for a non-empty message.
        If Directory.Exists(directoryPath) Then Return String.Empty

        Try
            ' CreateDirectory builds every missing parent, so one call creates all levels of a
            ' nested path.
            Directory.CreateDirectory(directoryPath)
        Catch ex As UnauthorizedAccessException
            errMsg = ex.Message
        Catch ex As NotSupportedException
            errMsg = ex.Message
        Catch ex As ArgumentNullException
            errMsg = ex.Message
        Catch ex As ArgumentException
            errMsg = ex.Message
        Catch ex As PathTooLongException
            errMsg = ex.Message
        Catch ex As DirectoryNotFoundException
            errMsg = ex.Message
        Catch ex As IOException
            errMsg = ex.Message
        End Try

        Return errMsg
    End Function

    ''' <summary>
    ''' Obtains the base templates folder in the application folder.
    ''' </summary>
    ''' <returns>String - the application templates folder.</returns>
    Public Function AcquireDefaultTemplatesFolder() As String
        ' The folder beside the executable is created if missing. When that fails, this returns
        ' empty without showing a warning.
        Dim templatesFolder As String = Application.StartupPath + "\Templates"
        Dim errMsg As String = DirectoryExists(templatesFolder)
        If errMsg <> String.Empty Then
            Return String.Empty
        End If
        Return templatesFolder
    End Function

    ''' <summary>
    ''' Obtains the templates folder in the Math Resource Studio 7 user document folder.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireTemplatesFolder() As String
        Dim templatesFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.Templates
        If templatesFolder = String.Empty Then
            templatesFolder = AcquireMathResourceStudioDocumentsFolder()
            If templatesFolder = String.Empty Then Return String.Empty
            templatesFolder += "\Templates"
        End If
        Dim errMsg As String = DirectoryExists(templatesFolder)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Templates folder in Math Resource Studio folder. Reason: " + errMsg)
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyDefaultFolders.Templates = templatesFolder

        Return templatesFolder
    End Function

    ''' <summary>
    ''' Obtains the Currency Collections folder under the math resource studio 7 folder.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireCurrencyCollectionsFolder() As String
        Dim currencyFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.Currency
        If currencyFolder = String.Empty Then
            currencyFolder = AcquireMathResourceStudioDocumentsFolder()
            If currencyFolder = String.Empty Then Return String.Empty
            currencyFolder += "\Currency Collections"
        End If
        Dim errMsg As String = DirectoryExists(currencyFolder)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Currency Collections folder in Math Resource Studio folder. Reason: " + errMsg)
            Return String.Empty
        End If
        ' Unlike the Data and Templates getters, the resolved path is not written back to
        ' settings, so an empty setting is recomputed on every call.
        Return currencyFolder
    End Function

    ''' <summary>
    ''' Obtains the small images collections folder under the math resource studio 7 folder.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireSmallImageCollectionsFolder() As String
        Dim imageFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.SmallImages
        If imageFolder = String.Empty Then
            imageFolder = AcquireMathResourceStudioDocumentsFolder()
            If imageFolder = String.Empty Then Return String.Empty
            imageFolder += "\Small Image Collections"
        End If
        Dim errMsg As String = DirectoryExists(imageFolder)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Small Image Collections folder in Math Resource Studio folder. Reason: " + errMsg)
            Return String.Empty
        End If
        ' As with the currency folder, the resolved path is not saved to settings.
        Return imageFolder
    End Function

    ''' <summary>
    ''' Obtains the number named folder under MRS data folder.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireNumberWordsFolder() As String
        Dim numberFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.NumberWords
        ' Number Words lives under the Data folder, not directly under the product folder.
        ' Acquiring it can also create the Data folder and save it.
        If numberFolder = String.Empty Then
            numberFolder = AcquireDataDirectory()
            If numberFolder = String.Empty Then Return String.Empty
            numberFolder += "\Number Words"
        End If
        Dim errMsg As String = DirectoryExists(numberFolder)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Number Words folder in Math Resource Studio data folder. Reason: " + errMsg)
            Return String.Empty
        End If
        Return numberFolder
    End Function

    ''' <summary>
    ''' Sets up the My Documents folders used by Math Resource Studio.
    ''' </summary>
    Public Sub SetupMyDocumentsFolders()
        ' Each getter saves its resolved path to settings, so later calls reuse these folders
        ' instead of rebuilding the defaults.
        AcquireDataDirectory()
        AcquireEpigraphsFolder()
        AcquireDocumentsDirectory()
    End Sub

    ''' <summary>
    ''' Obtains the data folder in the Math Resource Studio 7 user document folder.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireDataDirectory() As String
        Dim dataFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.Data
        If dataFolder = String.Empty Then
            dataFolder = AcquireMathResourceStudioDocumentsFolder()
            If dataFolder = String.Empty Then Return String.Empty
            dataFolder += "\Data"
        End If

        Dim errMsg As String = DirectoryExists(dataFolder)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Data folder in Math Resource Studio folder. Reason: " + errMsg)
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyDefaultFolders.Data = dataFolder
        Return dataFolder
    End Function

    ''' <summary>
    ''' Obtains the Epigraphs reference folder in the user documents folder.
    ''' </summary>
    ''' <returns>String - the Epigraphs folder under the user's Documents folder.</returns>
    Public Function AcquireEpigraphsFolder() As String
        Dim epigraphsFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.Epigraphs
        If epigraphsFolder = String.Empty Then
            epigraphsFolder = AcquireMathResourceStudioDocumentsFolder()
            If epigraphsFolder = String.Empty Then Return String.Empty
            epigraphsFolder += "\Epigraphs"
        End If
        Dim errMsg As String = DirectoryExists(epigraphsFolder)
        If errMsg <> String.Empty Then
            Utilities.ShowWarningMessage("Failed to create the Epigraphs folder in Math Resource Studio folder. Reason: " + errMsg)
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyDefaultFolders.Epigraphs = epigraphsFolder
        Return epigraphsFolder
    End Function

    ''' <summary>
    ''' Obtains the Epigraph vqr file path.
    ''' </summary>
    ''' <returns>String - the Epigraphs reference file path.</returns>
    Public Function AcquireEpigraphsFilePath() As String
        Dim epigraphsFilePath As String = FormWorkspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath
        ' With no saved file, riddles.vqr is preferred, and quotations.vqr is used only when
        ' riddles.vqr is absent.
        If epigraphsFilePath = String.Empty Then
            epigraphsFilePath = AcquireEpigraphsFolder() + "\riddles.vqr"
            If Not File.Exists(epigraphsFilePath) Then epigraphsFilePath = AcquireEpigraphsFolder() + "\quotations.vqr"
            If Not File.Exists(epigraphsFilePath) Then Return String.Empty
        End If
        ' A saved path that no longer exists returns empty but is left in settings.
        If Not File.Exists(epigraphsFilePath) Then Return String.Empty

        FormWorkspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath = epigraphsFilePath
        Return epigraphsFilePath
    End Function

    ''' <summary>
    ''' Obtains the currency collection file path.
    ''' </summary>
    ''' <returns>String - the currency collection file path.</returns>
    Public Function AcquireCurrencyCollectionFilePath() As String
        Dim currencyCollectionFilePath As String = FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath
        If currencyCollectionFilePath = String.Empty Then
            currencyCollectionFilePath = AcquireCurrencyCollectionsFolder() + "\currency collection USD.xml"
            ' The collection that ships beside the program is placed in the user's folder on first use.
            If Not File.Exists(currencyCollectionFilePath) Then RefreshCurrencyCollectionsFolder()
            If Not File.Exists(currencyCollectionFilePath) Then Return String.Empty
        End If
        If Not File.Exists(currencyCollectionFilePath) Then Return String.Empty

        FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = currencyCollectionFilePath
        Return currencyCollectionFilePath
    End Function

    ''' <summary>
    ''' Obtains the small image collection file path.
    ''' </summary>
    ''' <returns>String - the small image collection file path.</returns>
    Public Function AcquireSmallImageCollectionFilePath() As String
        Dim smallImageCollectionFilePath As String = FormWorkspace.AppSettings.MyFilePaths.SmallImageCollectionFilePath
        If smallImageCollectionFilePath = String.Empty Then
            smallImageCollectionFilePath = AcquireSmallImageCollectionsFolder() + "\small image collection.xml"
            If Not File.Exists(smallImageCollectionFilePath) Then Return String.Empty
        End If
        If Not File.Exists(smallImageCollectionFilePath) Then Return String.Empty

        FormWorkspace.AppSettings.MyFilePaths.SmallImageCollectionFilePath = smallImageCollectionFilePath
        Return smallImageCollectionFilePath
    End Function

    ''' <summary>
    ''' Obtains the number words file path.
    ''' </summary>
    ''' <returns>String - the number words file path.</returns>
    Public Function AcquireNumberWordsFilePath() As String
        Dim numberWordsFilePath As String = FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath
        ' Trim makes a whitespace-only setting count as unset.
        If numberWordsFilePath.Trim() = String.Empty Then
            numberWordsFilePath = AcquireNumberWordsFolder() + "\english number words.xml"
            If Not File.Exists(numberWordsFilePath) Then Return String.Empty
        End If
        If Not File.Exists(numberWordsFilePath) Then Return String.Empty

        FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath = numberWordsFilePath
        Return numberWordsFilePath
    End Function

    ''' <summary>
    ''' Obtains the import folder for certain references.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireImportFolderEpigraphs() As String
        Dim importFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.ImportEpigraphs
        If importFolder = String.Empty Then
            ' The import folder is saved on first use and is not checked for existence afterward.
            importFolder = AcquireEpigraphsFolder()
            FormWorkspace.AppSettings.MyDefaultFolders.ImportEpigraphs = importFolder
        End If
        Return importFolder
    End Function

    ''' <summary>
    ''' Creates a FileStream object from the file path.
    ''' </summary>
    ''' <param name="filePath">The file path to open.</param>
    ''' <param name="allowErrorMessage">When set to True, error messages might be popped for exceptions where relevant.</param>
    ''' <returns>FileStream - the FileStream object for the file, Nothing if error.</returns>
    Public Function OpenFileStreamWrite(ByVal filePath As String, ByVal allowErrorMessage As Boolean) As FileStream
        Dim fs As FileStream = Nothing
        Try
            ' FileMode.Create truncates an existing file to zero length. FileShare.Write lets
            ' other handles write but refuses readers while this stream is open.
            fs = New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.Write)
        Catch ex As ArgumentNullException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As ArgumentException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As UnauthorizedAccessException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As NotSupportedException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As DirectoryNotFoundException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As PathTooLongException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As FileNotFoundException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        Catch ex As IOException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be saved. Reason: " + ex.Message)
        End Try

        Return fs
    End Function

    ''' <summary>
    ''' Creates a FileStream object from the file path.
    ''' </summary>
    ''' <param name="filePath">The file path to open.</param>
    ''' <param name="allowErrorMessage">When set to True, error messages might be popped for exceptions where relevant.</param>
    ''' <returns>FileStream - the FileStream object for the file, Nothing if error.</returns>
    Public Function OpenFileStreamWrite(ByVal filePath As String, ByVal allowErrorMessage As Boolean, ByVal message As String) As FileStream
        Dim fs As FileStream = Nothing
        Try
            Dim errMsg As String = String.Empty
            Try
                fs = New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.Write)
            Catch ex As ArgumentNullException
                errMsg = ex.Message
            Catch ex As ArgumentOutOfRangeException
                errMsg = ex.Message
            Catch ex As ArgumentException
                errMsg = ex.Message
            Catch ex As UnauthorizedAccessException
                errMsg = ex.Message
            Catch ex As NotSupportedException
                errMsg = ex.Message
            Catch ex As DirectoryNotFoundException
                errMsg = ex.Message
            Catch ex As PathTooLongException
                errMsg = ex.Message
            Catch ex As FileNotFoundException
                errMsg = ex.Message
            Catch ex As IOException
                errMsg = ex.Message
            End Try
            ' The caller's message is shown only when the open failed, which is exactly when the
            ' stream is Nothing.
            If errMsg <> String.Empty Then
                If allowErrorMessage Then Utilities.ShowWarningMessage(message + " Reason: " + errMsg)
            End If
            Return fs
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Opens a read only file stream for reading.
    ''' </summary>
    ''' <param name="filePath">The file path.</param>
    ''' <param name="allowErrorMessage">When true, a warning message is displayed on an exception.</param>
    ''' <returns>FileStream - the file stream.</returns>
    Public Function OpenFileStreamReadOnly(ByVal filePath As String, ByVal allowErrorMessage As Boolean) As FileStream
        Dim fs As FileStream = Nothing
        Try
            ' FileShare.None locks the file for as long as the stream lives. A second open, by
            ' this process or another, fails with IOException and returns Nothing, so callers must
            ' dispose the stream to release it.
            fs = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ex As ArgumentNullException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As ArgumentException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As UnauthorizedAccessException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As NotSupportedException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As DirectoryNotFoundException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As PathTooLongException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As FileNotFoundException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        Catch ex As IOException
            If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + ex.Message)
        End Try

        Return fs
    End Function

    ''' <summary>
    ''' Opens a StreamReader for reading.
    ''' </summary>
    Public Function OpenStreamReader(ByVal filePath As String, ByVal allowErrorMessage As Boolean) As StreamReader
        Dim sr As StreamReader = Nothing
        Try
            Dim errMsg As String = String.Empty
            Try
                ' Encoding.Default is the system ANSI code page. The True flag lets a byte order
                ' mark override it, so UTF-8 or UTF-16 files with a BOM still decode correctly.
                sr = New StreamReader(filePath, System.Text.Encoding.Default, True)
            Catch ex As ArgumentNullException
                errMsg = ex.Message
            Catch ex As ArgumentException
                errMsg = ex.Message
            Catch ex As NotSupportedException
                errMsg = ex.Message
            Catch ex As DirectoryNotFoundException
                errMsg = ex.Message
            Catch ex As FileNotFoundException
                errMsg = ex.Message
            Catch ex As IOException
                errMsg = ex.Message
            End Try

            If errMsg <> String.Empty Then
                If allowErrorMessage Then Utilities.ShowWarningMessage("File cannot be opened. Reason: " + errMsg)
            End If
            Return sr
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Tests whether the file is a compatible Math Resource Studio file.
    ''' </summary>
    ''' <param name="filePath">The file path.</param>
    ''' <returns>Integer - 0 if not a Math Resource Studio file, 1 if file is an internal file, the major version of the file otherwise.</returns>
    Public Function IsCompatibleDocumentFile(ByVal filePath As String) As Integer
        Dim myFileVersionInfo As FileVersionInfo = Nothing
        Try
            myFileVersionInfo = GetFileVersionInfo(filePath)
            If myFileVersionInfo Is Nothing Then Return 0
            ' A file that has a Version element but no Application element counts as an internal
            ' file and reports 1. The VB "=" also treats a Nothing name as empty here.
            If myFileVersionInfo.ApplicationName = String.Empty And myFileVersionInfo.Version <> String.Empty Then Return 1
            If myFileVersionInfo.ApplicationName.Contains("Math Resource Studio") OrElse myFileVersionInfo.ApplicationName.Contains("Mathematics Resource Studio") Then
                ' Only the first character of Version is used as the major version, so "7.2.1"
                ' gives 7. A non-digit first character makes CType throw.
                If myFileVersionInfo.Version <> String.Empty Then Return CType(myFileVersionInfo.Version.Substring(0, 1), Integer)

                ' Without a Version string, this falls back to the numeric VersionMajor element,
                ' which stays 0 when that element was absent.
                Return myFileVersionInfo.MajorVersion
            End If
            Return 0
        Finally
            If myFileVersionInfo IsNot Nothing Then myFileVersionInfo = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Obtains the application version information in the file, if any.
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    Public Function GetFileVersionInfo(ByVal filePath As String) As FileVersionInfo
        Dim myFileVersionInfo As New FileVersionInfo
        Dim fs As FileStream = Nothing
        Dim xd As XmlDocument = Nothing
        Dim nav As XPathNavigator = Nothing

        Try
            fs = OpenFileStreamReadOnly(filePath, False)
            ' Open errors stay silent here (allowErrorMessage is False), so an unreadable file
            ' reads as not being a product file.
            If fs Is Nothing Then Return Nothing

            xd = New XmlDocument()
            Try
                ' Malformed XML and read failures both map to Nothing, the same result as a
                ' missing file.
                xd.Load(fs)
            Catch ex As XmlException
                Return Nothing
            Catch ex As IOException
                Return Nothing
            End Try

            nav = xd.CreateNavigator()
            If nav Is Nothing Then Return Nothing

            ' Only elements in the document's own namespace count. "Info" is tried first, and
            ' "ApplicationInfo" is tried only when no "Info" element exists.
            Dim docInfoIteratorParent As XPathNodeIterator = nav.SelectDescendants("Info", "http://www.zallalor.com", True)
            If docInfoIteratorParent.Count = 0 Then docInfoIteratorParent = nav.SelectDescendants("ApplicationInfo", "http://www.zallalor.com", True)
            If docInfoIteratorParent.Count = 0 Then Return Nothing

            ' Only the first matching element is read, and any later ones are ignored.
            docInfoIteratorParent.MoveNext()
            Dim docInfoIterator As XPathNodeIterator = docInfoIteratorParent.Current.SelectChildren(XPathNodeType.Element)
            While docInfoIterator.MoveNext()
                Select Case docInfoIterator.Current.Name.ToLower()
                    Case "application"
                        myFileVersionInfo.ApplicationName = docInfoIterator.Current.Value
                    Case "versionmajor"
                        ' CType throws on non-numeric text. That exception maps to Nothing below,
                        ' and the Finally block still disposes the stream.
                        myFileVersionInfo.MajorVersion = CType(docInfoIterator.Current.Value, Integer)
                    Case "versionminor"
                        myFileVersionInfo.MinorVersion = CType(docInfoIterator.Current.Value, Integer)
                    Case "versionbuild"
                        myFileVersionInfo.BuildVersion = CType(docInfoIterator.Current.Value, Integer)
                    Case "versionrevision"
                        myFileVersionInfo.RevisionVersion = CType(docInfoIterator.Current.Value, Integer)
                    Case "version"
                        myFileVersionInfo.Version = docInfoIterator.Current.Value
                End Select
            End While
            Return myFileVersionInfo
        Catch ex As InvalidCastException
            Return Nothing
        Finally
            If nav IsNot Nothing Then nav = Nothing
            If xd IsNot Nothing Then xd = Nothing
            ' Disposing the stream releases the exclusive FileShare.None lock taken when it was
            ' opened.
            If fs IsNot Nothing Then fs.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Acquires the Math Resource Studio clipart folder.
    ''' </summary>
    ''' <returns>String - the clipart folder path, empty string if not found.</returns>
    Public Function AcquireClipartFolder() As String
        Dim clipartFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.ClipartFolder
        If clipartFolder = String.Empty Then clipartFolder = Application.StartupPath + "\Clipart"

        ' A saved folder that has disappeared falls back to the bundled clipart folder. The
        ' warning is shown only when that folder is missing too.
        If Not Directory.Exists(clipartFolder) Then
            clipartFolder = Application.StartupPath + "\Clipart"
            If Not Directory.Exists(clipartFolder) Then
                Utilities.ShowWarningMessage("The clipart folder could not be located.")
                Return String.Empty
            End If
        End If

        FormWorkspace.AppSettings.MyDefaultFolders.ClipartFolder = clipartFolder
        Return clipartFolder
    End Function

    ''' <summary>
    ''' Acquires the last used image folder.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireImageFolder() As String
        Dim imageFolder As String = FormWorkspace.AppSettings.MyDefaultFolders.ImageFolder
        ' A missing saved folder yields empty, but the setting itself is left unchanged.
        If imageFolder.Trim() <> String.Empty Then
            If Not Directory.Exists(imageFolder) Then
                imageFolder = String.Empty
            End If
        End If

        Return imageFolder.Trim()
    End Function

    ''' <summary>
    ''' Acquires the original clipart folder, for restoring purposes.
    ''' </summary>
    ''' <returns>String - the original clipart folder path.</returns>
    Public Function AcquireOriginalClipartFolder() As String
        Dim originalClipartFolder As String = Application.StartupPath + "\Clipart"

        ' The path is saved only when the folder exists, but it is returned either way.
        If Directory.Exists(originalClipartFolder.Trim()) Then
            ' Save the directory
            FormWorkspace.AppSettings.MyDefaultFolders.ClipartFolder = originalClipartFolder.Trim()
        End If

        Return originalClipartFolder.Trim()
    End Function

    Public Function IsSafeImagesFolder(ByVal clipartFolder As String) As Boolean
        ' Return Nothing in a Boolean function yields False. Reaching the end without Return True
        ' also yields False.
        If clipartFolder.Trim() = String.Empty Then Return Nothing
        If Not Directory.Exists(clipartFolder.Trim()) Then Return Nothing
        If FolderHasImages(clipartFolder.Trim()) Then Return True
    End Function

    Private Function FolderHasImages(ByVal folder As String) As Boolean
        Dim di As New DirectoryInfo(folder)
        Dim files() As FileInfo = Nothing
        ' The patterns are anchored to the end and case-insensitive, so ".JPG" and ".Tiff" match
        ' but ".jpgx" does not.
        Dim rxImages As New Regex("\.bmp$|\.gif$|\.jpg$|\.jpeg$|\.wmf$|\.emf$|\.png$|\.tif$|\.tiff$", RegexOptions.IgnoreCase)

        Try
            files = di.GetFiles("*.*")
        Catch ex As SecurityException
            Return False
        Catch ex As ArgumentNullException
            Return False
        Catch ex As ArgumentException
            Return False
        Catch ex As DirectoryNotFoundException
            Return False
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try

        If files Is Nothing Then
            Return False
        Else
            ' One matching file is enough for the folder to count as having images.
            If files.Length() = 0 Then Return False
            For Each file As FileInfo In files
                If rxImages.IsMatch(file.Extension) Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Determines if the current folder has images and if it is an online images folder.
    ''' </summary>
    ''' <param name="clipartFolder"></param>
    ''' <returns></returns>
    Public Function IsOnlineImageFolder(ByVal clipartFolder As String) As Boolean
        ' As above, Nothing and falling off the end both yield False.
        If clipartFolder.Trim() = String.Empty Then Return Nothing
        If Not Directory.Exists(clipartFolder.Trim()) Then Return Nothing
        If FolderHasOnlineImages(clipartFolder.Trim()) Then Return True
    End Function

    ''' <summary>
    ''' Indicates whether or not the folder contains images that are not offline.
    ''' </summary>
    ''' <param name="folder"></param>
    ''' <returns></returns>
    Private Function FolderHasOnlineImages(ByVal folder As String) As Boolean
        Dim myFileAttributes As FileAttributes
        Dim rxImages As New Regex("\.bmp$|\.gif$|\.jpg$|\.jpeg$|\.wmf$|\.emf$|\.png$|\.tif$|\.tiff$", RegexOptions.IgnoreCase)
        Dim di As New DirectoryInfo(folder)
        ' Unlike FolderHasImages, listing errors are not caught here and reach the caller.
        Dim files() As FileInfo = di.GetFiles("*.*")
        For Each imageFile As FileInfo In files
            If rxImages.IsMatch(imageFile.Extension) Then
                myFileAttributes = File.GetAttributes(imageFile.FullName)
                ' Offline marks a file whose data is not immediately available locally. The folder
                ' counts as online as soon as one image lacks that flag.
                If (myFileAttributes And FileAttributes.Offline) <> FileAttributes.Offline Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Verifies that the file path exists.
    ''' </summary>
    ''' <param name="filePath">String - the file path to verify.</param>
    ''' <returns>String - empty string if the file path does not exist, returns the file path if it does exist.</returns>
    Public Function VerifyFilePath(ByVal filePath As String) As String
        ' A Nothing path also compares equal to String.Empty here.
        If filePath = String.Empty Then Return String.Empty
        If Not File.Exists(filePath) Then Return String.Empty

        Return filePath
    End Function

    ''' <summary>
    ''' Refreshes the application products folder with the latest epigraph reference.
    ''' </summary>
    Public Sub RefreshEpigraphsFolder()
        ' Acquiring the destination creates it and saves it to settings before anything is copied.
        Dim epigraphsDestinationFolder As String = AcquireEpigraphsFolder()
        Dim epigraphSourceFolder As String = Application.StartupPath + "\Epigraphs"
        ' The bundled source sits beside the executable. When it is absent, nothing is copied.
        If Not Directory.Exists(epigraphSourceFolder) Then Return

        PlaceFiles(epigraphSourceFolder, epigraphsDestinationFolder, ".vqr")
    End Sub

    ''' <summary>
    ''' Refreshes the application products folder with the latest number reference.
    ''' </summary>
    Public Sub RefreshNumberWordsFolder()
        Dim numberWordsDestinationFolder As String = AcquireNumberWordsFolder()
        Dim numberWordsSourceFolder As String = Application.StartupPath + "\Number Words"
        If Not Directory.Exists(numberWordsSourceFolder) Then Return

        PlaceFiles(numberWordsSourceFolder, numberWordsDestinationFolder, ".xml")
    End Sub

    ''' <summary>
    ''' Refreshes the application products folder with the latest currency collection reference.
    ''' </summary>
    Public Sub RefreshCurrencyCollectionsFolder()
        Dim currencyCollectionsDestinationFolder As String = AcquireCurrencyCollectionsFolder()
        Dim currencyCollectionsSourceFolder As String = Application.StartupPath + "\Currency Collections"
        If Not Directory.Exists(currencyCollectionsSourceFolder) Then Return

        PlaceFiles(currencyCollectionsSourceFolder, currencyCollectionsDestinationFolder, ".xml")
    End Sub

    ''' <summary>
    ''' Refreshes the application products folder with the latest small image collections reference.
    ''' </summary>
    Public Sub RefreshSmallImageCollectionsFolder()
        Dim smallImageCollectionsDestinationFolder As String = AcquireSmallImageCollectionsFolder()
        Dim smallImageCollectionsSourceFolder As String = Application.StartupPath + "\Small Image Collections"
        If Not Directory.Exists(smallImageCollectionsSourceFolder) Then Return

        PlaceFiles(smallImageCollectionsSourceFolder, smallImageCollectionsDestinationFolder, ".xml")
    End Sub

    ''' <summary>
    ''' Places files from a source directory to a destination directory.
    ''' </summary>
    ''' <param name="sourceDir">String - the source directory path.</param>
    ''' <param name="destinationDir">String - the destination directory path.</param>
    ''' <param name="extension"></param>
    ''' <returns>Boolean - True if executed properly, False otherwise.</returns>
    Public Function PlaceFiles(ByVal sourceDir As String, ByVal destinationDir As String, ByVal extension As String) As Boolean
        ' DirectoryExists creates the folder when it is absent, so a missing source becomes an
        ' empty folder and the method returns True without copying. False means one of the two
        ' folders could not be created.
        If DirectoryExists(sourceDir) <> String.Empty Then Return False
        If DirectoryExists(destinationDir) <> String.Empty Then Return False

        ' Nothing here means the listing failed or no file matched, and both count as success.
        Dim files() As String = GetFileNames(sourceDir, extension)
        If files Is Nothing Then Return True
        If files.Length = 0 Then Return True

        Dim sourceFilePath As String
        Dim destinationFilePath As String
        For i As Integer = 0 To files.Length - 1
            sourceFilePath = sourceDir + "\" + files(i)
            destinationFilePath = destinationDir + "\" + files(i)

            ' Existing files in the destination are never overwritten, so an edited copy there
            ' survives a refresh. Only reference files missing from the destination are added.
            If Not File.Exists(destinationFilePath) Then
                Try
                    ' A failed copy is skipped silently and the loop moves on to the next file.
                    ' The function still returns True afterward.
                    File.Copy(sourceFilePath, destinationFilePath)
                Catch ex As UnauthorizedAccessException
                Catch ex As ArgumentNullException
                Catch ex As ArgumentException
                Catch ex As PathTooLongException
                Catch ex As DirectoryNotFoundException
                Catch ex As FileNotFoundException
                Catch ex As IOException
                Catch ex As NotSupportedException
                End Try
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Obtains the names only of a specific extension within a directory.
    ''' </summary>
    ''' <param name="directory">String - the directory to search for files in.</param>
    ''' <param name="extension">String - the file extension to look for.</param>
    ''' <returns>String() - array of file names.</returns>
    Public Function GetFileNames(ByVal directory As String, ByVal [extension] As String) As String()
        Dim dirInfo As New DirectoryInfo(directory)
        Dim fInfo As FileInfo
        Dim files() As FileInfo = Nothing
        Dim fileNames() As String = Nothing
        Dim i As Integer

        Try
            files = dirInfo.GetFiles()
        Catch ex As SecurityException
            Return Nothing
        Catch ex As ArgumentNullException
            Return Nothing
        Catch ex As DirectoryNotFoundException
            Return Nothing
        End Try
        For Each fInfo In files
            ' The comparison is case-sensitive under the default binary compare, so "Quotes.VQR"
            ' is not listed when extension is ".vqr".
            If fInfo.Extension = [extension] Then
                ' The array grows by one slot per match and stays Nothing when nothing matches.
                ReDim Preserve fileNames(i)
                ' Rebuilds the name from the base name plus the requested extension. For
                ' "riddles.vqr" (11 characters) it keeps the first 7, "riddles", and appends
                ' ".vqr"; the cut of 4 assumes a dot and three letters.
                fileNames(i) = fInfo.Name.Substring(0, fInfo.Name.Length - 4) + [extension]
                i = i + 1
            End If
        Next

        Return fileNames
    End Function

    ''' <summary>
    ''' Imports data in a file and creates an array of Epigraph objects obtained from the file.
    ''' </summary>
    ''' <param name="filePath">String - the file path.</param>
    ''' <returns>TCollection(of Epigraph) - the collection of epigraph objects.</returns>
    Public Function ImportEpigraphs(ByVal filePath As String) As TCollection(Of DesignElements.Epigraph)
        Dim myStreamReader As StreamReader = Nothing
        Dim myString As String = String.Empty
        Dim i As Integer
        Dim strings() As String = Nothing
        Try
            myStreamReader = OpenStreamReader(filePath, True)
            If myStreamReader Is Nothing Then
                Utilities.ShowWarningMessage("File cannot be read.")
                Return Nothing
            End If

            Cursor.Current = Cursors.WaitCursor
            Do
                Try
                    myString = myStreamReader.ReadLine()
                    ' In VB, Nothing compares equal to String.Empty, so both blank lines and the
                    ' end-of-file Nothing are skipped. Only non-empty lines are stored.
                    If myString <> String.Empty Then
                        ReDim Preserve strings(i)
                        strings(i) = myString

                        i += 1
                    End If

                Catch ex As IOException
                    Exit Do
                Catch ex As OutOfMemoryException

                End Try
            Loop Until myString Is Nothing
        Finally
            If myStreamReader IsNot Nothing Then myStreamReader.Dispose()
        End Try

        ' strings stays Nothing when the file is empty or holds only blank lines.
        If strings Is Nothing Then
            Utilities.ShowWarningMessage("File has no readable data.")
            Return Nothing
        End If

        Dim epigraphs As New TCollection(Of DesignElements.Epigraph)
        Dim epigraph As DesignElements.Epigraph = Nothing
        Try
            ' i is the count of stored lines, so j runs over exactly the filled slots.
            For j As Integer = 0 To i - 1
                If strings(j) <> String.Empty Then
                    epigraph = New DesignElements.Epigraph()
                    epigraph.Text = strings(j)
                    epigraphs.Add(epigraph)
                End If
            Next
            ' A clone of the collection is returned, not the local list itself.
            Return CType(epigraphs.Clone(), TCollection(Of DesignElements.Epigraph))
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Obtains the file name from its file path.
    ''' </summary>
    ''' <param name="myFilePath">String - the file path.</param>
    ''' <returns>File name (string) of the path.</returns>
    Public Function GetFileNameFromPath(ByVal myFilePath As String) As String
        Dim myFileName As String = String.Empty
        ' Returns empty when the file does not exist, even if the path has a valid name part.
        If myFilePath <> String.Empty AndAlso File.Exists(myFilePath) Then myFileName = Path.GetFileName(myFilePath)
        Return myFileName
    End Function

    ''' <summary>
    ''' Opens filePath into fs, locked for reading and writing. Returns why it failed, or an empty string.
    ''' </summary>
    Public Function OpenFileStreamReadWrite(ByRef fs As FileStream, ByVal filePath As String) As String
        Return OpenFileStream(fs, filePath, FileAccess.ReadWrite, FileShare.None)
    End Function

    ''' <summary>
    ''' Opens filePath into fs for reading only, as when another program holds it. Returns why it failed, or
    ''' an empty string.
    ''' </summary>
    Public Function OpenFileStreamReadOnly(ByRef fs As FileStream, ByVal filePath As String) As String
        Return OpenFileStream(fs, filePath, FileAccess.Read, FileShare.ReadWrite)
    End Function

    Private Function OpenFileStream(ByRef fs As FileStream, ByVal filePath As String, ByVal access As FileAccess, ByVal share As FileShare) As String
        Try
            fs = File.Open(filePath, FileMode.Open, access, share)
            Return String.Empty
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse
                                   TypeOf ex Is ArgumentException OrElse TypeOf ex Is NotSupportedException
            Return ex.Message
        End Try
    End Function

End Module
