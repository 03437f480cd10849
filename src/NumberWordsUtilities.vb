' Fills the active number-word set held in FormWorkspace.AppSettings.NumberWordsActive.Numbers,
' either from an XML file located by FileUtilities or with built-in English words for 0 to 20. The
' file reader checks the path, parses the document, confirms that it is a NumberWordsCollection,
' and lets NumberWord.ReadXml read each child of the first NumberWords element. The French and
' Spanish word lists follow the same 0 to 20 indexing as the English one.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections


Module NumberWordsUtilities

    Public Sub ProcessCurrentlyActiveNumberWordSet()
        'Open the file and then push into AppSettings.NumberWordsActive
        Dim numberWordFilePath As String = FileUtilities.AcquireNumberWordsFilePath()
        Dim numberWords As New TCollection(Of NumberWord)

        'Process Set
        numberWords = OpenNumberWordsCollection(numberWordFilePath)

        ' An unreadable or empty file leaves the current active set unchanged, so whatever was
        ' loaded before, such as the English defaults, stays in effect.
        If numberWords.Count = 0 Then
            Return
        End If

        ' The settings receive a clone rather than the collection returned by the reader.
        FormWorkspace.AppSettings.NumberWordsActive.Numbers = CType(numberWords.Clone(), TCollection(Of NumberWord))
    End Sub


    Public Sub LoadDefaultEnglishNumberWords()
        Dim numberWords As New TCollection(Of NumberWord)
        Dim wd As NumberWord

        ' The inclusive bounds give 21 words, each with a Number equal to its position; the list
        ' is assigned directly, replacing any earlier set.
        For i = 0 To 20
            wd = New NumberWord
            wd.Number = i
            wd.Word = GetNumberWordEnglish(i)
            numberWords.Add(wd)
        Next
        FormWorkspace.AppSettings.NumberWordsActive.Numbers = numberWords
    End Sub

    Private Function GetNumberWordEnglish(index As Integer) As String
        Dim array() As String = New String() {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen", "twenty"}
        ' Valid indexes are 0 to 20; e.g. 13 returns thirteen, and any index outside that range
        ' throws IndexOutOfRangeException.
        Return array(index)
    End Function

    Private Function GetNumberWordFrench(index As Integer) As String
        Dim array() As String = New String() {"zéro", "un", "deux", "trois", "quatre", "cinq", "six", "sept", "huit", "neuf", "dix", "onze", "douze", "treize", "quatorze", "quinze", "seize", "dix-sept", "dix-huit", "dix-neuf", "vingt"}
        ' Same positions as the English list, so 17 gives dix-sept here and diecisiete in the
        ' Spanish list.
        Return array(index)
    End Function

    Private Function GetNumberWordSpanish(index As Integer) As String
        Dim array() As String = New String() {"cero", "uno", "dos", "tres", "cuatro", "cinco", "seis", "siete", "ocho", "nueve", "diez", "once", "doce", "trece", "catorce", "quince", "dieciséis", "diecisiete", "dieciocho", "diecinueve", "veinte"}
        Return array(index)
    End Function

    Public Function OpenNumberWordsCollection(filePath As String) As TCollection(Of NumberWord)
        'Read in file
        Dim collection As New TCollection(Of NumberWord)
        filePath = FileUtilities.VerifyFilePath(filePath)

        ' An empty string from VerifyFilePath means the path is unusable, and an empty collection
        ' is returned.
        If filePath = String.Empty Then
            Return collection
        End If
        Dim myXml As New XmlDocument
        'Fix for improperformed XHTML
        myXml = XmlUtilities.GetNewXmlDocumentForRead(filePath)

        If myXml Is Nothing Then
            Return collection
        End If

        Dim xNav As XPathNavigator
        Dim xIt As XPathNodeIterator

        xNav = myXml.CreateNavigator
        If Not XmlUtilities.DataFileTypeIsMatch(xNav, "NumberWordsCollection") Then
            Return collection
        End If

        xIt = xNav.SelectDescendants("NumberWords", "http://www.zallalor.com", True)
        xIt.MoveNext()
        xIt = xIt.Current.SelectChildren(XPathNodeType.Element)
        If xIt.Count > 0 Then
            Do While xIt.MoveNext()
                'read an Content Item element
                Try
                    Dim item As New NumberWord
                    ' ReadXml is handed the iterator positioned on the current child element. Only
                    ' InvalidCastException is caught, so a failing item is skipped while any other
                    ' exception reaches the caller.
                    item.ReadXml(xIt)

                    collection.Add(item)
                Catch ex As InvalidCastException
                    'Nothing to do
                End Try

            Loop

        End If

        Return CType(collection.Clone(), TCollection(Of NumberWord))
    End Function
End Module
