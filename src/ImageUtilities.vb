Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Pictures are laid out in page units (hundredths of an inch): a picture's display size is its
''' pixel size over its resolution, times 100.
''' </summary>
Partial Module ImageUtilities

    ''' <summary>
    ''' GetDefaultResolution hands out this resolution, while MaxResolution and MaxBitmapSide set
    ''' the limits used by the two reduction factors.
    ''' </summary>
    Private Const DefaultResolution As Integer = 300
    Private Const MaxResolution As Integer = 360
    Private Const MaxBitmapSide As Integer = 3000
    Private Const PreviewHeight As Integer = 32

    ''' <summary>
    ''' Clone gives an independent copy, so disposing the result leaves the source usable.
    ''' </summary>
    Public Function GetClonedImage(ByVal myImage As Image) As Image
        If myImage Is Nothing Then Return Nothing
        Return CType(myImage.Clone(), Image)
    End Function

    Public Function GetBitmapFromImage(ByVal myImage As Image) As Bitmap
        If myImage Is Nothing Then Return Nothing
        ' The Bitmap(Image) constructor does not keep the source's resolution, so it is copied
        ' over to keep the display size: 600 pixels at 300 DPI stay 200 page units.
        Dim myBitmap As New Bitmap(myImage)
        ' A new in-memory bitmap may report no resolution (0), which SetResolution refuses.
        If myImage.HorizontalResolution > 0 AndAlso myImage.VerticalResolution > 0 Then
            myBitmap.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
        End If
        Return myBitmap
    End Function

    Public Function ImageToBase64String(ByVal myImage As Image) As String
        If myImage Is Nothing Then Return String.Empty
        Using stream As New MemoryStream()
            ' Saving through a fresh bitmap copy gives PNG bytes whatever the source's format, and
            ' the copy is disposed as soon as its bytes are in the stream.
            Using myBitmap As Bitmap = GetBitmapFromImage(myImage)
                myBitmap.Save(stream, ImageFormat.Png)
            End Using
            Return Convert.ToBase64String(stream.ToArray())
        End Using
    End Function

    Public Function ImageFromBase64String(ByVal base64String As String) As Image
        If String.IsNullOrEmpty(base64String) Then Return Nothing
        Try
            ' FromBase64String throws FormatException for text that is not Base64, and
            ' Image.FromStream throws ArgumentException for bytes that are not a picture. Both
            ' cases return Nothing.
            Using stream As New MemoryStream(Convert.FromBase64String(base64String))
                Using loaded As Image = Image.FromStream(stream)
                    ' An image from Image.FromStream needs its stream open for its whole life, so
                    ' an independent bitmap copy is returned and the loaded image and the stream
                    ' are then disposed.
                    Return GetBitmapFromImage(loaded)
                End Using
            End Using
        Catch ex As FormatException
            Return Nothing
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    Public Function IsAnImageFile(ByVal filePath As String) As Boolean
        If String.IsNullOrEmpty(filePath) Then Return False
        ' A path with no extension gives an empty extension, which no case matches, so the answer
        ' is False.
        Return GetImageFormatFromExtension(Path.GetExtension(filePath)) IsNot Nothing
    End Function

    ''' <summary>The format of a file extension such as ".png"; Nothing when it is not a picture.</summary>
    Public Function GetImageFormatFromExtension(ByVal extension As String) As ImageFormat
        ' The match ignores case and the leading dot is optional, so ".JPG" and "jpeg" both give
        ' Jpeg.
        Select Case extension.TrimStart("."c).ToLowerInvariant()
            Case "bmp" : Return ImageFormat.Bmp
            Case "gif" : Return ImageFormat.Gif
            Case "jpg", "jpeg" : Return ImageFormat.Jpeg
            Case "png" : Return ImageFormat.Png
            Case "tif", "tiff" : Return ImageFormat.Tiff
            Case "wmf" : Return ImageFormat.Wmf
            Case "emf" : Return ImageFormat.Emf
            Case Else : Return Nothing
        End Select
    End Function

    Public Function IsImageValid(ByVal myImage As Image) As Boolean
        If myImage Is Nothing Then Return False
        Try
            ' Reading the size of a disposed image throws ArgumentException, which counts as
            ' invalid here.
            Return myImage.Width > 0 AndAlso myImage.Height > 0
        Catch ex As ArgumentException
            Return False
        End Try
    End Function

    Public Function GetImageDisplayWidth(ByVal myImage As Image) As Integer
        ' Pixels over dots per inch gives inches, and times 100 gives page units: 600 pixels at
        ' 300 DPI is 200. CInt rounds halves to even.
        Return CInt(myImage.Width / myImage.HorizontalResolution * 100)
    End Function

    Public Function GetImageDisplayHeight(ByVal myImage As Image) As Integer
        Return CInt(myImage.Height / myImage.VerticalResolution * 100)
    End Function

    Public Function GetImageWidthWithResolution(ByVal myImage As Image) As Integer
        Return GetImageDisplayWidth(myImage)
    End Function

    Public Function GetImageHeightWithResolution(ByVal myImage As Image) As Integer
        Return GetImageDisplayHeight(myImage)
    End Function

    ''' <summary>The pixels of the picture that a length in page units takes.</summary>
    Public Function GetResizedImageHeightWithoutResolution(ByVal myImage As Image, ByVal displayLength As Integer) As Integer
        ' This is the inverse of GetImageDisplayHeight: 200 page units at 300 DPI is 200 * 300 /
        ' 100 = 600 pixels.
        Return CInt(displayLength * myImage.VerticalResolution / 100)
    End Function

    Public Function GetDefaultResolution() As Integer
        Return DefaultResolution
    End Function

    Public Function GetAllowedResolutionReductionFactor(ByVal horizontalResolution As Decimal, ByVal verticalResolution As Decimal) As Decimal
        ' Gives the factor that brings the higher of the two resolutions down to MaxResolution,
        ' and it is never above 1: 600 DPI gives 360 / 600 = 0.6, while 200 DPI gives 1.
        Return Math.Min(1D, MaxResolution / Math.Max(horizontalResolution, verticalResolution))
    End Function

    Public Function GetAllowedBitmapSizeReductionFactor(ByVal width As Integer, ByVal height As Integer) As Decimal
        ' Works the same way for pixel size: a 6000 by 4000 bitmap gives 3000 / 6000 = 0.5, and
        ' anything with both sides up to 3000 gives 1.
        Return Math.Min(1D, CDec(MaxBitmapSide) / Math.Max(width, height))
    End Function

    ''' <summary>Low resolution pictures get 96 DPI; their pixels stay.</summary>
    Public Function IncreaseResolution(ByVal myImage As Image) As Image
        Dim myBitmap As Bitmap = GetBitmapFromImage(myImage)
        ' Only resolutions below 96 are raised, and raising one shrinks the display size: 720
        ' pixels are 1000 page units at 72 DPI but 750 at 96 DPI.
        myBitmap.SetResolution(Math.Max(96, myImage.HorizontalResolution), Math.Max(96, myImage.VerticalResolution))
        Return myBitmap
    End Function

    ''' <summary>Resamples the picture to the resolution given, keeping its printed size.</summary>
    Public Function DecreaseResolution(ByVal myImage As Image, ByVal resolution As Integer) As Image
        ' The new pixel counts keep the printed size: 1200 pixels at 600 DPI resampled to 300
        ' gives 600 pixels, still 200 page units. Max(1, ...) keeps a tiny picture from reaching
        ' zero pixels.
        Dim width As Integer = Math.Max(1, CInt(myImage.Width * resolution / myImage.HorizontalResolution))
        Dim height As Integer = Math.Max(1, CInt(myImage.Height * resolution / myImage.VerticalResolution))
        Dim myBitmap As Bitmap = CType(ScaleImage(myImage, width, height, True), Bitmap)
        ' ScaleImage returns a bitmap with its own resolution, so the target resolution is set
        ' after resampling.
        myBitmap.SetResolution(resolution, resolution)
        Return myBitmap
    End Function

    ''' <summary>Older pictures count one pixel as a hundredth of an inch.</summary>
    Public Function SetResolutionForLegacyImage(ByVal myImage As Image) As Image
        Dim myBitmap As Bitmap = GetBitmapFromImage(myImage)
        ' At 100 DPI the display size equals the pixel count, so an 850-pixel-wide picture stays
        ' 850 page units.
        myBitmap.SetResolution(100, 100)
        Return myBitmap
    End Function

    Public Function ScaleImage(ByVal myImage As Image, ByVal width As Integer, ByVal height As Integer, ByVal highQuality As Boolean) As Image
        ' Sides below 1 are raised to 1 because a bitmap cannot be empty, and the source is
        ' stretched to fill the new size whatever its aspect.
        Dim myBitmap As New Bitmap(Math.Max(1, width), Math.Max(1, height))
        Using g As Graphics = Graphics.FromImage(myBitmap)
            ' Without highQuality the Graphics object's default modes are used.
            If highQuality Then
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.SmoothingMode = SmoothingMode.HighQuality
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
            End If
            g.DrawImage(myImage, 0, 0, myBitmap.Width, myBitmap.Height)
        End Using
        Return myBitmap
    End Function

    ''' <summary>Cuts the white (or transparent) border off a picture.</summary>
    Public Function CropImageWhiteSpace(ByVal myBitmap As Bitmap) As Bitmap
        ' The bounds start inverted (left and top past the far edge, right and bottom at -1), so
        ' the first content pixel sets all four. A pixel counts as content when it is not fully
        ' transparent and any channel is below 250.
        Dim left As Integer = myBitmap.Width, top As Integer = myBitmap.Height, right As Integer = -1, bottom As Integer = -1
        For y As Integer = 0 To myBitmap.Height - 1
            For x As Integer = 0 To myBitmap.Width - 1
                Dim pixel As Color = myBitmap.GetPixel(x, y)
                If pixel.A > 0 AndAlso (pixel.R < 250 OrElse pixel.G < 250 OrElse pixel.B < 250) Then
                    left = Math.Min(left, x)
                    right = Math.Max(right, x)
                    top = Math.Min(top, y)
                    bottom = Math.Max(bottom, y)
                End If
            Next
        Next
        ' When no content pixel is found, right stays at -1 and the same bitmap is returned rather
        ' than a copy, so disposing the result also disposes the source.
        If right < 0 Then Return myBitmap
        ' The bounds are inclusive, hence the +1: content from x = 10 to 49 gives a width of 40.
        Dim cropped As Bitmap = myBitmap.Clone(New Rectangle(left, top, right - left + 1, bottom - top + 1), myBitmap.PixelFormat)
        cropped.SetResolution(myBitmap.HorizontalResolution, myBitmap.VerticalResolution)
        Return cropped
    End Function

    ''' <summary>The picture drawn with the opacity given (0 to 1).</summary>
    Public Function SetImageOpacity(ByVal myImage As Image, ByVal opacity As Single) As Image
        Dim myBitmap As New Bitmap(myImage.Width, myImage.Height)
        ' Matrix33 scales the alpha channel and the rest of the matrix stays identity, so 0.5
        ' halves every pixel's alpha and leaves its colour unchanged.
        Dim matrix As New ColorMatrix() With {.Matrix33 = opacity}
        Using g As Graphics = Graphics.FromImage(myBitmap), attributes As New ImageAttributes()
            attributes.SetColorMatrix(matrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
            ' The source rectangle is in pixels and the destination has the same pixel size, so
            ' the picture is copied one to one and only the alpha changes.
            g.DrawImage(myImage, New Rectangle(0, 0, myBitmap.Width, myBitmap.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, attributes)
        End Using
        Return myBitmap
    End Function

    ''' <summary>A small copy of a picture for the rows of an editor's grid.</summary>
    Public Function GetEditorPreviewImage(ByVal myImage As Image) As Image
        If myImage Is Nothing Then Return Nothing
        ' The width keeps the aspect ratio at a height of PreviewHeight: 300 by 150 gives 300 * 32
        ' / 150 = 64. The Max(1, ...) calls guard against a zero height and a zero width.
        Dim width As Integer = Math.Max(1, CInt(myImage.Width * PreviewHeight / Math.Max(1, myImage.Height)))
        Return ScaleImage(myImage, width, PreviewHeight, True)
    End Function

    ''' <summary>The picture as a bitmap of its display size, for the picture editor.</summary>
    Public Function GetEditorPreviewBitmap(ByVal myImage As Image) As Bitmap
        If myImage Is Nothing Then Return Nothing
        ' The bitmap's pixel size equals the display size in page units, so a 600-pixel picture at
        ' 300 DPI comes back 200 pixels wide.
        Return CType(ScaleImage(myImage, GetImageDisplayWidth(myImage), GetImageDisplayHeight(myImage), True), Bitmap)
    End Function

End Module
