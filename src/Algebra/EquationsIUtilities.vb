' Helpers used by the algebra code. They check that a file path names an existing file, load an
' XML document from a file while turning common failures into Nothing, and build the built-in list
' of pattern strings. The functions are independent of each other and share no state.
Imports System.Xml
Imports System.IO
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Algebra
    Module EquationsIUtilities

        ''' <summary>
        ''' Returns the path unchanged when it names an existing file and String.Empty otherwise, so
        ''' callers test one value instead of catching exceptions. A Nothing path compares equal to
        ''' String.Empty in VB and also returns empty. A directory path fails the File.Exists check.
        ''' </summary>
        Public Function VerifyFilePath(ByVal filePath As String) As String

            ' Check Path
            If filePath = String.Empty Then
                Return String.Empty
            End If

            If Not File.Exists(filePath) Then
                Return String.Empty
            End If

            Return filePath

        End Function

        ''' <summary>
        ''' Returns Nothing instead of throwing when the file cannot be opened or its content is not
        ''' well-formed XML. Any other load error is rethrown after the stream is closed.
        ''' </summary>
        Public Function GetXmlDocument(ByVal filePath As String) As XmlDocument

            ' Check Doc
            Dim doc As New XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities.
            doc.XmlResolver = Nothing

            'Try to load from path
            Dim fileStream As FileStream

            ' The Catch clauses list derived types ahead of their bases, such as
            ' ArgumentNullException before ArgumentException and FileNotFoundException before
            ' IOException. Each of them returns Nothing.
            Try
                ' FileShare.None blocks other opens of the file while it is loading; a file that
                ' another process holds open fails here and lands in the IOException branch.
                fileStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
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
            Catch ex6 As IO.DirectoryNotFoundException
                Return Nothing
            Catch ex7 As IO.PathTooLongException
                Return Nothing
            Catch ex8 As IO.FileNotFoundException
                Return Nothing
            Catch ex9 As IO.IOException
                Return Nothing
            End Try

            ' The stream is closed on every path: in both Catch blocks and after a successful
            ' load.
            Try
                doc.Load(fileStream)
            Catch ex As Xml.XmlException
                fileStream.Close()
                Return Nothing
            Catch
                fileStream.Close()
                Throw
            End Try

            fileStream.Close()

            Return doc

        End Function

        ''' <summary>
        ''' Each call builds a new collection, so changes one caller makes do not reach another.
        ''' Entries keep the order in which they are added here.
        ''' </summary>
        Public Function GetDefaultPatterns() As TCollection(Of PatternItem)

            Dim patterns As New TCollection(Of PatternItem)

            ' One variable is reused, but each entry is a New PatternItem, so no two entries share
            ' an object.
            Dim item As PatternItem

            item = New PatternItem
            item.Value = "v + n"
            item.Active = True
            patterns.Add(item)

            item = New PatternItem
            item.Value = "v - n"
            item.Active = True
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n + v"
            item.Active = True
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n - v"
            item.Active = True
            patterns.Add(item)

            ' Only the four entries above are marked Active; from here on Active is left at
            ' PatternItem's own default.
            item = New PatternItem
            item.Value = "nv + n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv - n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n + nv"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv + v"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv - v"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n(n + v)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n(n - v)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv + d"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "dv + d"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "v + d + nv"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv + nv - n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv + n - nv"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv + nv + nv"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv - n + nv"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n + (nv + n)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv + n + (nv - n)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n(nv - n) + n(n + v)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "(nv + n) + (nv - n)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "(nv + n) + (nv + n)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n + (nv + n) - n + (nv)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "(n + nv) + (nv - n) - (n + nv)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "ne + ve"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "ve + v - n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nve + nve"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "(ve + n) - n(n + v)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "nv + n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "v(n + v)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n(nv)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "(nv)(nv)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n / v + n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "(nv)e"
            patterns.Add(item)

            'Propfract stuff

            item = New PatternItem
            ' Entries from here on place a / between two parts; later ones wrap each side in
            ' braces, such as {n} / {v}.
            item.Value = "n / v"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "v / n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n / (v + n)"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "(v + n) / n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "{n + v} / {v + n}"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "{n + n } / {v + n}"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n + {n} / {v} + ne"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n + {n + v} / {nv} - n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "{n} / {v}"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "{v} / {n}"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "{v} / {n} + n"
            patterns.Add(item)

            item = New PatternItem
            item.Value = "n + {v} / {n}"
            patterns.Add(item)


            Return patterns
        End Function
    End Module
End Namespace
