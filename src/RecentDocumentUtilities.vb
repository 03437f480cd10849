Module RecentDocumentUtilities

    ''' <summary>
    ''' Moves or adds filePath to the top of the list and keeps at most ten entries.
    ''' </summary>
    Public Sub AddToRecentDocuments(ByVal filePath As String)

        'we remove it and then insert it in the top position
        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If FormWorkspace.AppSettings.RecentDocuments(i).FilePath = filePath Then
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
                ' Only one match is removed. No duplicates arise through this method, since it
                ' removes before inserting.
                Exit For
            End If
        Next

        Dim rd As New RecentDocument
        rd.FilePath = filePath
        rd.FileName = System.IO.Path.GetFileName(filePath)
        Dim docPath As String = AcquireDocumentsFolder()
        If docPath.Length > 0 AndAlso filePath.StartsWith(docPath & System.IO.Path.DirectorySeparatorChar, StringComparison.Ordinal) Then
            ' With docPath "C:\Docs" and filePath "C:\Docs\Math\w1.xml", the label is "My
            ' Documents\Math\w1.xml".
            rd.FileFolder = "My Documents" & filePath.Substring(docPath.Length)
        Else
            rd.FileFolder = System.IO.Path.GetDirectoryName(filePath)
        End If


        FormWorkspace.AppSettings.RecentDocuments.Insert(0, rd)

        ' Trims from index 10, so the ten newest entries stay.
        While FormWorkspace.AppSettings.RecentDocuments.Count > 10
            FormWorkspace.AppSettings.RecentDocuments.RemoveAt(10)
        End While

    End Sub

    Private Function AcquireDocumentsFolder() As String
        Dim result As String
        'On the first run of the project there are some files that
        'depend on the MyDocuments folder existing and this folder
        'apparently doesn't exist at that point.  So if one of these 
        'files causes an exception we will ignore it and return an empty string.
        Try
            result = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Catch ex As ArgumentException
            result = String.Empty
        End Try
        Return result
    End Function

    Public Sub RemoveFromRecentDocuments(ByVal filePath As String)
        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If FormWorkspace.AppSettings.RecentDocuments(i).FilePath = filePath Then
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub

    Public Sub CheckRecentDocuments()
        ' Walks backwards so RemoveAt does not shift entries not yet checked.
        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If Not System.IO.File.Exists(FormWorkspace.AppSettings.RecentDocuments(i).FilePath) Then
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
            End If
        Next
    End Sub

End Module
