''' <summary>
''' Thumbnails of a page and of a design group, drawn by the page's own section segments.
''' </summary>
Partial Module ImageUtilities

    ' A letter page in page units (hundredths of an inch).
    Private Const ThumbnailPageWidth As Single = 850
    Private Const ThumbnailPageHeight As Single = 1100

    ''' <summary>
    ''' Scales the whole page uniformly so it fits both sides of the bitmap, so a box of another
    ''' shape leaves a white margin; for 170 by 220 the zoom is min(0.2, 0.2) = 0.2. A Nothing page
    ''' still gives a white, framed thumbnail.
    ''' </summary>
    Public Function GetDocumentThumbnail(ByVal myPage As Page, ByVal width As Integer, ByVal height As Integer, ByVal pageCount As Integer) As Image
        Dim thumbnail As New Bitmap(width, height)
        Dim zoom As Single = Math.Min(width / ThumbnailPageWidth, height / ThumbnailPageHeight)
        Using g As Graphics = Graphics.FromImage(thumbnail)
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If myPage IsNot Nothing Then
                For Each segment As PageSectionSegment In myPage.SectionSegments
                    segment.Draw(g, 0, 0, zoom, StringFormat.GenericTypographic, False, False)
                Next
            End If
            g.DrawRectangle(Pens.Gray, 0, 0, width - 1, height - 1)
        End Using
        Return thumbnail
    End Function

    Public Function GetDesignGroupThumbnail(ByVal segment As PageSectionSegment, ByVal ratio As Single, ByVal maxWidth As Integer, ByVal maxHeight As Integer) As Image
        If segment Is Nothing Then Return Nothing
        ' The zoom is the smallest of the ratio and the two fit factors, and Max(1, ...) keeps a
        ' zero-sized segment from dividing by zero. For an 800 by 400 segment with ratio 0.5 and a
        ' 200 by 200 limit: min(0.5, 0.25, 0.5) = 0.25, which gives a 200 by 100 bitmap.
        Dim zoom As Single = Math.Min(ratio, Math.Min(maxWidth / Math.Max(1.0F, segment.Width), maxHeight / Math.Max(1.0F, segment.Height)))
        Dim thumbnail As New Bitmap(Math.Max(1, CInt(segment.Width * zoom)), Math.Max(1, CInt(segment.Height * zoom)))
        Using g As Graphics = Graphics.FromImage(thumbnail)
            g.Clear(Color.White)
            ' The segment's own scaled corner is passed as the offset, so when Draw subtracts its
            ' offsets (as InputOutputTable.Draw does), the segment lands at the bitmap's origin.
            segment.Draw(g, CInt(segment.Left * zoom), CInt(segment.Top * zoom), zoom, StringFormat.GenericTypographic, False, False)
        End Using
        Return thumbnail
    End Function

End Module
