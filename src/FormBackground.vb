#Region "Imports"
Imports System.IO
Imports System.Drawing.Imaging
#End Region ' Imports

''' <summary>
''' Background dialog. The caller sets MyBackgroundProperties before showing it. Load copies those
''' values into the controls, and OK writes the controls back and saves them as the default.
''' </summary>
Public Class FormBackground

#Region "Ctor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.      
        InitializeComponent()

        ' To make all controls automatically scale according to the screen resolution (DPI),
        ' set Font property to "Segoe UI" 9 pt. Make sure no control have explicit Font settings 
        ' (except those in which you want the font to be different from the form's font).
        '
        ' When you do so, do not use AutoScaleMode settings other than DPI (do not use "Font").

        ' To ensure the tooltip controls use a font compatible with the theme, 
        ' set their font to the same font name and size as the system's message box font
        Dim messageBoxFont As System.Drawing.Font = SystemFonts.MessageBoxFont
        ' Replaces the designer font after InitializeComponent so the form matches the system
        ' message box font. AutoScaleMode stays DPI.
        Me.Font = New System.Drawing.Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
        SuperTooltip1.DefaultFont = New System.Drawing.Font(messageBoxFont.Name, messageBoxFont.Size,
                 messageBoxFont.Style)
    End Sub
#End Region ' Ctor

#Region "Members"
    'Members to detect events are being blocked
    Dim m_blockEvents As Boolean = True

    Private _myBackgroundProperties As New BackgroundProperties

    Private _originalBackgroundImage As Image

    Private Const ExifOrientationTagId As Integer = &H112

#End Region

#Region "Properties"
    Public Property MyBackgroundProperties As BackgroundProperties
        Get
            Return _myBackgroundProperties
        End Get
        Set(ByVal value As BackgroundProperties)
            _myBackgroundProperties = value
        End Set
    End Property

    Public Property OriginalBackgroundImage As Image
        Get
            Return _originalBackgroundImage
        End Get
        Set(ByVal value As Image)
            _originalBackgroundImage = value
        End Set
    End Property
#End Region

#Region "Events"
    Private Sub FormBackground_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) _
    Handles Me.HelpButtonClicked
        ' Cancelling stops the form from entering help-cursor mode and shows the help page
        ' directly instead.
        e.Cancel = True
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath + FormWorkspace.HelpFile, "AddBackground.htm")
    End Sub

    Private Sub FormBackground_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) _
    Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath + FormWorkspace.HelpFile, "AddBackground.htm")
    End Sub

    Private Sub FormBackground_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' KeyPreview lets the form see Ctrl+V whichever control has focus.
        If e.Control AndAlso e.KeyCode = Keys.V Then
            PasteImage()
        End If
    End Sub

    Private Sub FormBackground_Load(ByVal sender As System.Object,
                                    ByVal e As System.EventArgs) Handles MyBase.Load

        If MyBackgroundProperties.OriginalImage IsNot Nothing Then
            OriginalBackgroundImage = MyBackgroundProperties.OriginalImage
        End If

        If MyBackgroundProperties.MyBackgroundImage IsNot Nothing Then
            PictureBox1.Image = MyBackgroundProperties.MyBackgroundImage
        End If

        ' The value must lie within the control's Minimum and Maximum (0 to 100 as designed), or
        ' setting it throws.
        NumericUpDown1.Value = MyBackgroundProperties.Opacity
        CheckBoxVisible.Checked = MyBackgroundProperties.Visible
        CheckBoxFirstPage.Checked = MyBackgroundProperties.FirstPageOnly
        ' Stretch codes are 1 = printable area, 2 = margins and 3 = page edges. Any other value
        ' leaves the designer default, printable area, checked.
        Select Case MyBackgroundProperties.Stretch
            Case 1
                RadioButton1.Checked = True
            Case 2
                RadioButton2.Checked = True
            Case 3
                RadioButton3.Checked = True
        End Select

        ' Events stay blocked until every control is loaded. Otherwise setting
        ' NumericUpDown1.Value above would run ChangeOpacity and replace the stored, already faded
        ' MyBackgroundImage with a new render of the original.
        m_blockEvents = False

    End Sub

    Private Sub ButtonClear_Click(ByVal sender As System.Object,
                                  ByVal e As System.EventArgs) Handles ButtonClear.Click
        PictureBox1.Image = Nothing
        OriginalBackgroundImage = Nothing
    End Sub

    Private Sub ButtonSelect_Click(ByVal sender As System.Object,
                                   ByVal e As System.EventArgs) Handles ButtonSelect.Click
        OpenPictureFile()
    End Sub

    Private Sub OpenPictureFile()
        Using openFileDialog As New OpenFileDialog()
            openFileDialog.ValidateNames = True
            openFileDialog.InitialDirectory = FileUtilities.AcquireClipartFolder

            openFileDialog.Filter =
                "Images Files (*.bmp;*.emf;*.gif;*.jpg;*.png;*.tif;*.wmf)|*.bmp;*.emf;*.gif;*.jpg;*.png;*.tif;*.tiff;*.wmf"

            Dim ret As DialogResult = openFileDialog.ShowDialog(Me)
            Dim backgroundImage As Image = Nothing
            If ret = System.Windows.Forms.DialogResult.OK Then

                ' The chosen folder is remembered even when the file is missing or fails to open.
                If File.Exists(openFileDialog.FileName) Then
                    Try
                        backgroundImage = GetImageFromFile(openFileDialog.FileName)

                        If backgroundImage IsNot Nothing Then
                            ' GetImageFromFile returns a copy made before its stream closed.
                            ' This Bitmap copy is independent of it, so the returned image can be
                            ' disposed in Finally below.
                            OriginalBackgroundImage = New Bitmap(backgroundImage)
                            PictureBox1.Image = OriginalBackgroundImage
                            ChangeOpacity()
                        Else
                            ' Let user that there was a rror
                            Utilities.ShowWarningMessage("Picture file could not be opened.")
                        End If

                    Catch ex As OutOfMemoryException
                        ' Let user that there was a rror
                        Utilities.ShowWarningMessage("Picture could not be opened.")
                    Catch ex As IO.FileNotFoundException
                        ' Let user that there was a rror
                        Utilities.ShowWarningMessage("Picture could not be opened.")
                    Finally
                        If backgroundImage IsNot Nothing Then
                            backgroundImage.Dispose()
                        End If
                    End Try

                Else
                    ' Let user that there was a rror
                    Utilities.ShowWarningMessage("Picture file cannot be found.")
                End If

                ' Save current folder
                If Not System.IO.Path.GetDirectoryName(openFileDialog.FileName) =
                   FormWorkspace.AppSettings.MyDefaultFolders.ClipartFolder Then
                    FormWorkspace.AppSettings.MyDefaultFolders.ClipartFolder = _
                        System.IO.Path.GetDirectoryName(openFileDialog.FileName)
                End If

            End If
        End Using
    End Sub

    Private Function GetImageFromFile(ByVal filePath As String) As Image
        Dim img As Image = Nothing

        Try
            Using fileStream As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                Try
                    ' Do not let the image stream be disposed by the image, we 
                    ' will dispose the stream manually
                    img = Image.FromStream(fileStream, True)
                Catch ex As ArgumentException
                Catch ex As OutOfMemoryException
                End Try

                ' Orientation is fixed, and an independent copy made, while the stream is still
                ' open, because the image reads from it.
                If img IsNot Nothing Then
                    NormalizeOrientation(img)
                    Using streamImage As Image = img
                        img = Nothing
                        img = New Bitmap(streamImage)
                    End Using
                End If
            End Using

        Catch ex As ArgumentNullException
        Catch ex As ArgumentOutOfRangeException
        Catch ex As ArgumentException
        Catch ex As NotSupportedException
        Catch ex As DirectoryNotFoundException
        Catch ex As FileNotFoundException
        Catch ex As PathTooLongException
        Catch ex As IOException
        Catch ex As System.Security.SecurityException
        Catch ex As UnauthorizedAccessException
        End Try

        ' Nothing on any of the caught open or decode failures, and the caller turns that into a
        ' warning.
        Return img
    End Function

    Private Sub NormalizeOrientation(ByVal img As Image)
        Try
            'http://www.codeproject.com/Articles/91614/Make-Your-Application-Sense-the-Orientation-of-Ph

            If Array.IndexOf(img.PropertyIdList, ExifOrientationTagId) > -1 Then
                ' Get first Byte of Orientation tag value

                Dim orientationValue As Integer = CInt(img.GetPropertyItem(ExifOrientationTagId).Value(0))
                ' Only process range 1-8, equal to or below 0 and greater than 8 are an invalid orientation values
                ' http://jpegclub.org/exif_orientation.html
                If orientationValue >= 1 AndAlso orientationValue <= 8 Then
                    ' Only the first byte of the tag is read. After the rotate or flip, the tag is
                    ' removed so that a second NormalizeOrientation on the same image cannot turn
                    ' it again.
                    Select Case orientationValue
                        Case 1 ' Top Left Side
                            ' The 1st row is the visual top of the image, and the 1st column is the visual left-hand side.
                            ' Do nothing, already normal
                        Case 2 ' Top Right Side
                            ' The 1st row is the visual top of the image, and the 1st column is the visual right-hand side.
                            ' The image needs to be flipped horizontally to be normal.
                            img.RotateFlip(RotateFlipType.RotateNoneFlipX)
                        Case 3 ' Bottom right side
                            ' The 1st row is the visual bottom of the image, and the 1st column is the visual right-hand side.
                            ' The image needs to be rotated clockwise 180 degrees to be normal.
                            img.RotateFlip(RotateFlipType.Rotate180FlipNone)
                        Case 4 ' Bottom left side
                            ' The 1st row is the visual bottom of the image, and the 1st column is the visual left-hand side.
                            ' The image needs to be rotated 180 degrees and flipped horizontally to be normal.
                            img.RotateFlip(RotateFlipType.Rotate180FlipX)
                        Case 5 ' Left side top
                            ' The 1st row is the visual left-hand side of the image, and the 1st column is the visual top.
                            ' The image needs to be rotated clockwise 90 degrees and flipped horizontally to be normal.
                            img.RotateFlip(RotateFlipType.Rotate90FlipX)
                        Case 6 ' Right side top
                            ' The 1st row is the visual right-hand side of the image, and the 1st column is the visual top.
                            ' The image needs to be rotated clockwise 90 degrees to be normal.
                            img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        Case 7 ' Right side bottom
                            ' The 1st row is the visual right-hand side of the image, and the 1st column is the visual bottom.
                            ' The image needs to be rotated clockwise 270 degrees and flipped horizontally to be normal.
                            img.RotateFlip(RotateFlipType.Rotate270FlipX)
                        Case 8 ' Left side bottom
                            ' The 1st row is the visual left-hand side of the image, and the 1st column is the visual bottom.
                            ' The image needs to be rotated clockwise 270 degrees to be normal.
                            img.RotateFlip(RotateFlipType.Rotate270FlipNone)
                    End Select


                    ' To avoid a loop in the rotate function, remove the orientation tag
                    img.RemovePropertyItem(ExifOrientationTagId)
                End If
            End If
        Catch ex As Exception
            ' If image metadata is not valid, just exit
        End Try
    End Sub


    Private Sub PasteImageToolStripMenuItem_Click(ByVal sender As System.Object,
                                                  ByVal e As System.EventArgs) Handles PasteImageToolStripMenuItem.Click
        PasteImage()
    End Sub

    Private Sub PasteImage()

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim dataObject As IDataObject = Clipboard.GetDataObject()
            Dim pastedImage As Image = Nothing

            ' Only the first dropped file is used, and it is ignored unless it is an image.
            ' Image.FromFile keeps the file locked while the image lives.
            If dataObject.GetDataPresent(DataFormats.FileDrop) Then
                Dim fileDrops As String() = CType(dataObject.GetData(DataFormats.FileDrop), String())
                Dim fileDrop As String = fileDrops(0)
                If ImageUtilities.IsAnImageFile(fileDrop) Then
                    pastedImage = Image.FromFile(fileDrop)
                End If
            ElseIf dataObject.GetDataPresent(DataFormats.EnhancedMetafile) Then
                ' Enhanced metafile content is checked before plain images. When no bitmap form is
                ' offered, it is rendered from the native clipboard.
                If Clipboard.ContainsImage Then
                    pastedImage = Clipboard.GetImage
                Else
                    ' Get "image" form clipboard
                    ' Draw the image onto a bitmap exactly as big as the image is naturally
                    ' (this is important as metafiles are resolution-independant and we
                    ' obviously get blurry pasted results if it is not 1:1)

                    pastedImage = GetMetaFileImage()
                End If
            Else
                If Clipboard.ContainsImage Then
                    pastedImage = Clipboard.GetImage
                End If

            End If

            ' Nothing here means the clipboard held nothing usable, and the current picture stays.
            If pastedImage IsNot Nothing Then
                NormalizeOrientation(pastedImage)
                OriginalBackgroundImage = pastedImage
                PictureBox1.Image = OriginalBackgroundImage
                ChangeOpacity()
            End If
        Finally
            ' Runs in Finally so the wait cursor is reset even when pasting throws.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Function GetMetaFileImage() As Image
        Dim metafile As Metafile = Nothing
        Dim bmp As Bitmap = Nothing
        Dim croppedImg As Image = Nothing

        ' Get "image" form clipboard
        ' Draw the image onto a bitmap exactly as big as the image is naturally
        ' (this is important as metafiles are resolution-independant and we
        ' obviously get blurry pasted results if it is not 1:1)
        Dim scaledImg As Image = Nothing
        Dim nh As IntPtr

        Try

            ' Get "image" form clipboard
            If NativeMethods.OpenClipboard(Me.Handle) Then
                If NativeMethods.IsClipboardFormatAvailable(CUInt(ClipboardFormat.CF_ENHMETAFILE)) Then
                    nh = NativeMethods.GetClipboardData(ClipboardFormat.CF_ENHMETAFILE)
                    ' The clipboard is closed right after taking the handle. The Metafile is built
                    ' from that handle after closing.
                    NativeMethods.CloseClipboard()

                    Try
                        metafile = New Metafile(nh, True)
                    Catch ex As ArgumentException
                        Utilities.ShowInfoMessage(Me, "Cannot convert the current clipboard data to an image.")
                        ' Returning here still runs the Finally cleanup below.
                        Return Nothing
                    End Try

                    Dim mfh As MetafileHeader = metafile.GetMetafileHeader()
                    Dim wid As Integer = mfh.Bounds.Width
                    Dim ht As Integer = mfh.Bounds.Height
                    Dim bitmapWidth As Integer = mfh.Bounds.Width
                    Dim bitmapHeight As Integer = mfh.Bounds.Height

                    bmp = New Bitmap(bitmapWidth, bitmapHeight, Imaging.PixelFormat.Format32bppRgb)
                    Dim gr As Graphics = Graphics.FromImage(bmp)
                    ' The 32bpp RGB bitmap has no alpha, so it is filled white first.
                    ' CropImageWhiteSpace then trims that white border.
                    gr.Clear(Color.White)
                    Dim srcRect As New Rectangle(0, 0, wid, ht)
                    Dim destRect As New Rectangle(0, 0, bitmapWidth, bitmapHeight)
                    gr.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                    gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                    gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    gr.DrawImage(metafile, destRect, srcRect, GraphicsUnit.Pixel)
                    gr.Dispose()
                    ' Rendered at the metafile's own bounds and then scaled by integer division by
                    ' 6. For example, a 1234 x 618 crop becomes 205 x 103.
                    bmp.SetResolution(1200, 1200)

                    ' Crop the bitmap to get rid of the white space (otherwise we get big gaps of whitespace above the picture)
                    croppedImg = ImageUtilities.CropImageWhiteSpace(bmp)
                    scaledImg = ImageUtilities.ScaleImage(croppedImg, croppedImg.Size.Width \ 6,
                                croppedImg.Size.Height \ 6, False)
                Else
                    NativeMethods.CloseClipboard()
                End If
            End If

            ' A clone is returned because Finally disposes scaledImg.
            If scaledImg Is Nothing Then Return Nothing
            Return CType(scaledImg.Clone, Image)

        Finally
            If metafile IsNot Nothing Then
                metafile.Dispose()
            End If
            If bmp IsNot Nothing Then
                bmp.Dispose()
            End If
            If scaledImg IsNot Nothing Then
                scaledImg.Dispose()
            End If
            If croppedImg IsNot Nothing Then
                croppedImg.Dispose()
            End If
        End Try
    End Function

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object,
                                            ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        If m_blockEvents Then Return

        ChangeOpacity()
    End Sub

    Private Sub ChangeOpacity()
        If OriginalBackgroundImage IsNot Nothing Then
            If ImageUtilities.IsImageValid(OriginalBackgroundImage) Then

                Using img As Image = New Bitmap(OriginalBackgroundImage)
                    ' The percentage becomes a 0 to 1 factor, so 10 gives 0.1. Opacity is always
                    ' applied to a fresh copy of the unfaded original, so repeated changes do not
                    ' compound. The temporary copy is disposed after the call.
                    PictureBox1.Image = ImageUtilities.SetImageOpacity(img, CSng(CDbl(NumericUpDown1.Value) * 0.01))
                End Using
            End If
        End If
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' The faded image shown in the preview is saved for printing. The unfaded original is
        ' saved too, so opacity can be recomputed the next time the dialog opens.
        MyBackgroundProperties.MyBackgroundImage = Me.PictureBox1.Image
        MyBackgroundProperties.OriginalImage = Me.OriginalBackgroundImage
        MyBackgroundProperties.Opacity = CInt(Me.NumericUpDown1.Value)
        MyBackgroundProperties.Visible = Me.CheckBoxVisible.Checked
        MyBackgroundProperties.FirstPageOnly = Me.CheckBoxFirstPage.Checked

        ' The first checked button wins. If none is checked, Stretch keeps its previous value.
        Select Case True
            Case RadioButton1.Checked
                MyBackgroundProperties.Stretch = 1
            Case RadioButton2.Checked
                MyBackgroundProperties.Stretch = 2
            Case RadioButton3.Checked
                MyBackgroundProperties.Stretch = 3
            Case Else
        End Select

        ' The result of Clone is stored as the default, not the instance this dialog was given.
        FormWorkspace.AppSettings.MyBackgroundProperties = CType(MyBackgroundProperties.Clone, BackgroundProperties)
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) _
    Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        PictureBoxPadding()
    End Sub

    Private Sub PictureBoxPadding()
        Dim pictureBoxPad As New Padding()

        ' The padding insets the stretched preview: margins 20, printable area 10, page edges 0.
        ' Unlike the events above, this also runs during Load as the radio buttons are set.
        Select Case True
            Case RadioButton1.Checked
                pictureBoxPad.All = 10
            Case RadioButton2.Checked
                pictureBoxPad.All = 20
            Case RadioButton3.Checked
                pictureBoxPad.All = 0
            Case Else
        End Select

        PictureBox1.Padding = pictureBoxPad
        PictureBox1.Refresh()
    End Sub

    Private Sub PictureBox_MouseEnter(sender As Object, e As EventArgs) _
    Handles PictureBox2.MouseEnter
        Dim pb As PictureBox = CType(sender, PictureBox)
        ' The info icon swaps to a highlighted image while the mouse is over it, and swaps back on
        ' leave.
        pb.Image = My.Resources.localhelphot
    End Sub

    Private Sub PictureBox_MouseLeave(sender As Object, e As EventArgs) _
    Handles PictureBox2.MouseLeave
        Dim pb As PictureBox = CType(sender, PictureBox)
        pb.Image = My.Resources.localhelp
    End Sub
#End Region
End Class
