' Provides file helpers and a built-in list of expression patterns for the Algebra code.
' VerifyFilePath only checks that a path is non-empty and exists. GetXmlDocument opens the file
' itself, turns every open or parse failure it catches into Nothing, and closes the stream on
' every path out. GetDefaultPatterns returns a fresh collection of fixed pattern strings. The
' functions share no state, and none needs another to be called first.
Imports System.IO
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Algebra
''' <summary>
''' As a Module, its members are Shared and can be called without qualification anywhere in the
''' Algebra namespace.
''' </summary>
Module SimplifyExpressionsUtilities

#Region "Methods"

    ''' <summary> Returns the same file string if file exists, empty string otherwise </summary>
    Public Function VerifyFilePath(ByVal filePath As String) As String
        ' In Visual Basic, comparing Nothing with = String.Empty gives True, so a Nothing path
        ' also returns String.Empty here.
        If filePath = String.Empty Then
            Return String.Empty
        ElseIf Not IO.File.Exists(filePath) Then
            Return String.Empty
        Else
            ' The path is returned exactly as given, without being normalized or made absolute.
            Return filePath
        End If
    End Function

    ''' <summary> Returns an Xml document loaded from the file, Nothing if the file or its Xml cannot be read </summary>
    Public Function GetXmlDocument(ByVal filePath As String) As XmlDocument
        Dim doc As New XmlDocument
        ' The variable is assigned only inside the first Try. Every Catch there returns, so code
        ' after that block runs only when the open succeeded.
        Dim fstream As FileStream

        Try
            ' FileShare.None asks for exclusive access. If another process already has the file
            ' open, File.Open throws IOException and the function returns Nothing.
            fstream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ex1 As ArgumentNullException
            Return Nothing
        Catch ex2 As ArgumentOutOfRangeException
            Return Nothing
        Catch ex3 As ArgumentException
            Return Nothing
        Catch ex4 As UnauthorizedAccessException
            Return Nothing
        Catch ex5 As NotSupportedException
            Return Nothing
        Catch ex6 As DirectoryNotFoundException
            Return Nothing
        Catch ex7 As PathTooLongException
            Return Nothing
        Catch ex8 As FileNotFoundException
            Return Nothing
        Catch ex9 As IOException
            Return Nothing
        End Try

        ' A separate Try for parsing lets the function close the already-open stream before it
        ' leaves.
        Try
            doc.Load(fstream)
        Catch ex As XmlException
            fstream.Close()
            Return Nothing
        Catch
            fstream.Close()
            Throw
        End Try

        ' The stream is closed on the success path too. The loaded nodes stay in the document
        ' afterwards.
        fstream.Close()

        Return doc

    End Function

#End Region

    ''' <summary>
    ''' Each call builds a new collection of 55 entries, all marked Active. Entries are added in the
    ''' order written, so that order is their index order.
    ''' </summary>
    Public Function GetDefaultPatterns() As TCollection(Of PatternItem)
        Dim defaultPatterns As TCollection(Of PatternItem) = New TCollection(Of PatternItem)

        ' thePattern is set to a New PatternItem before every Add, so each entry gets its own
        ' instance.
        Dim thePattern As PatternItem = New PatternItem
        ' The separators in the first nine entries are built from ChrW code points, not typed as
        ' literal text. To keep a value unchanged, edit the code points, since a lookalike typed
        ' character would give a different string.
        thePattern.Value = "v" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "v"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-" + "v" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-" + "nv" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "v"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "v" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "v"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-" + "v" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-" + "nv" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "v"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        ' From here most values are literal text. The "-" is joined onto the literal, so the
        ' stored value is exactly "-nv + nv".
        thePattern.Value = "-" + "nv + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-" + "nv - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "v + n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv + n + v"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv + n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + nv - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        ' Here the leading sign is written inside the literal itself. The result is the same as
        ' the concatenated form above.
        thePattern.Value = "-nv + n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv + n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv - n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-n - nv + n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + nv - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-n + nv + n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + nv + n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + v - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv - n - n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv - n - nv + n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv - nv + n + n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv + n - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv + nv + n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        ' This entry and the two after it return to ChrW-built separators, between four terms
        ' instead of two.
        thePattern.Value = "nv" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "n" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "nv" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "n" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "n" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv" + ChrW(&HA0) + ChrW(&H2D) + ChrW(&HA0) + "nv" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "n" + ChrW(&HA0) + ChrW(&H2B) + ChrW(&HA0) + "n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-n - nv + nv - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-n + nv - nv - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + nv - nv + n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        ' Values are stored character for character as written, including spacing, so any change
        ' to a space changes the stored string.
        thePattern.Value = "-n + nv -nv - n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv - n - nv + n - n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv + n - n - nv + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv - nv + nv - n + n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "v - nv + nv + n + n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv + n + nv + n + nv + n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv + n - nv - n + nv - n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-nv + n + nv + n + nv - n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv + n - nv + n + nv + n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "nv - n + nv - n + nv + n"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + nv - n + nv - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n - nv + n - nv + n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + n + nv - nv + n - nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "-n + n - nv + nv - n + nv"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        ' The last five entries contain parentheses, with no space between the preceding "n" and
        ' "(".
        thePattern.Value = "n + n(nv + n)"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + n(-nv + n)"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n + n(nv - n)"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n - n(-nv + n)"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        thePattern = New PatternItem
        thePattern.Value = "n - n(nv - n)"
        thePattern.Active = True
        defaultPatterns.Add(thePattern)

        ' The caller receives the new collection and owns it, so changes to it do not affect later
        ' calls.
        Return defaultPatterns
    End Function

End Module
End Namespace
