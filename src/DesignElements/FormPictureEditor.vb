' Provides a picture editor dialog with two Telerik image editors. One shows a preview and takes
' the user's commands; a shadow editor holds the full-size working bitmap. A caller sets
' ModifiedOriginalImage before showing the form. Load opens that image in both editors. Each edit
' raised by the visible editor's element is replayed on the shadow editor, with geometry scaled by
' the ratio of the two recorded image sizes. On closing with OK, the shadow bitmap is copied back
' into ModifiedOriginalImage with the resolution captured at load. A side list view shows clipart
' thumbnails built from a folder scan. Choosing one, opening a file or pasting sends the image
' through ProcessImage, which normalizes and resizes it before loading it into both editors.
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Design
Imports Telerik.WinControls
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.Themes
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.ImageEditor

Namespace DesignElements
Public Class FormPictureEditor

    ''' <summary>
    ''' Created in Load and passed to every Image.GetThumbnailImage call here. Thumbnail methods
    ''' therefore rely on Load having run first.
    ''' </summary>
    Private m_dummyCallBack As System.Drawing.Image.GetThumbnailImageAbort
    ''' <summary>
    ''' Largest allowed import size used by ProcessImage. Load replaces it with the stored setting,
    ''' clamped to 2000, and the Options dialog can change it.
    ''' </summary>
    Private m_defaultImageSize As Integer = 800
    ''' <summary>
    ''' Resolution of the last image handed to LoadImageInEditor.
    ''' GetEditedImageWithOriginalResolution and DoSaveImage stamp it back onto the output bitmap.
    ''' This is the DPI after ProcessImage has clamped it, not the DPI of the file on disk.
    ''' </summary>
    Private m_originalHorizontalRes As Single = 96.0F
    Private m_originalVerticalRes As Single = 96.0F
    ''' <summary>
    ''' This size and m_displayImageSize are the only inputs of GetAdjustmentFactor. Each geometric
    ''' operation updates both together so the ratio stays valid for the next edit.
    ''' </summary>
    Private m_shadowImageSize As System.Drawing.Size
    Private m_displayImageSize As System.Drawing.Size

    ''' <summary>
    ''' Holds the full-size bitmap that receives every replayed edit. It is the source for saving,
    ''' for the OK result and for undo and redo.
    ''' </summary>
    Public WithEvents ShadowImageEditor As New MyShadowRadImageEditor

    Public WithEvents MyProgress As FormProgress2
    ''' <summary>
    ''' Set by MyProgress_Closed whenever the progress dialog closes, whether the user closed it or
    ''' ProgressClose did. The clipart scan loop checks it to stop early.
    ''' </summary>
    Private m_progressIsCanceled As Boolean
    ''' <summary>
    ''' Tracks LockForm's last request so repeated lock or unlock calls do nothing.
    ''' </summary>
    Private m_formIsLocked As Boolean
    Private _modifiedOriginalImage As System.Drawing.Image
    Private _imageFileName As String = String.Empty
    ''' <summary>
    ''' Property id of the EXIF orientation tag, read and then removed by NormalizeOrientation.
    ''' </summary>
    Private Const ExifOrientationTagId As Integer = &H112

    ''' <summary>
    ''' Works in both directions. The caller supplies the starting image before Load. ProcessImage
    ''' replaces it with each newly imported image, DeleteImage sets it to Nothing, and an OK close
    ''' replaces it with the edited full-size result.
    ''' </summary>
    Public Property ModifiedOriginalImage() As System.Drawing.Image

        Get
            Return _modifiedOriginalImage
        End Get

        Set(Value As System.Drawing.Image)
            _modifiedOriginalImage = Value
        End Set
    End Property

    Public Property ImageFileName() As String

        Get
            Return _imageFileName
        End Get

        Set(Value As String)
            _imageFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the form, ribbon and list view to the message-box font family at 9 points. It installs
    ''' the custom dialog factory on the visible editor and sizes the list view items to fit a
    ''' 96-pixel thumbnail with a caption beneath it.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim originalFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(originalFont.Name, 9, originalFont.Style)

        Me.RadImageEditor1.ImageEditorElement.DialogFactory = New MyImageEditorDialogFactory()
        RadRibbonBar1.Font = New System.Drawing.Font(originalFont.Name, 9, originalFont.Style)
        ListViewClipart.Font = New System.Drawing.Font(originalFont.Name, 9, originalFont.Style)
        ListViewClipart.AllowArbitraryItemHeight = True
        ListViewClipart.ItemSize = New Size(106, 130)
        ListViewClipart.ItemSpacing = 6
        PrepareRibbonBar()
    End Sub

    ''' <summary>
    ''' Restores the stored window bounds and splitter ratio, then wires the editor events. The
    ''' clipart scan is deferred to Timer1 so the form can appear before thumbnails are built.
    ''' </summary>
    Private Sub FormPictureEditor_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.Width = FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Width
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Height
        Me.Left = FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Left
        Me.Top = FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Top
        Dim splitterRatio As Single = FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.SplitterRatio2
        SplitPanel1.SizeInfo.RelativeRatio = New SizeF(splitterRatio, 0.0F)
        AddHandlers()
        AddScreenTipsAndShortcuts()
        AddImageEditorScreenTips()
        ' Must exist before any thumbnail work. Timer1 is enabled only after this, so the deferred
        ' clipart scan always finds the delegate set.
        m_dummyCallBack = New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)

        Timer1.Enabled = True
        ' Import sizes above 2000 are written back to the settings as 2000, so the clamp persists
        ' after this session.
        If FormWorkspace.AppSettings.MyPictureEditorSettings.DefaultImageImportSize > 2000 Then
            FormWorkspace.AppSettings.MyPictureEditorSettings.DefaultImageImportSize = 2000
        End If

        m_defaultImageSize = FormWorkspace.AppSettings.MyPictureEditorSettings.DefaultImageImportSize
        SetEditorBackgroundImage(FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage)

        ' Only loads when the caller assigned an image before showing the form. Otherwise the
        ' editors start empty until the user picks one.
        If Not ModifiedOriginalImage Is Nothing Then
            LoadImageInEditor(ModifiedOriginalImage)
        End If

    End Sub

    ''' <summary>
    ''' Opens the full bitmap in the shadow editor and a preview bitmap in the visible editor. It
    ''' records both sizes so the first GetAdjustmentFactor call has a ratio. For example, a
    ''' 1600-pixel-wide shadow bitmap with an 800-pixel-wide preview gives a factor of 2.
    ''' </summary>
    Public Sub LoadImageInEditor(myImage As System.Drawing.Image)

        m_originalHorizontalRes = myImage.HorizontalResolution
        m_originalVerticalRes = myImage.VerticalResolution

        Dim shadowImageBitmap As Bitmap = ImageUtilities.GetBitmapFromImage(myImage)
        Dim editorImageBitmap As Bitmap = ImageUtilities.GetEditorPreviewBitmap(myImage)
        m_shadowImageSize = New System.Drawing.Size(shadowImageBitmap.Width, shadowImageBitmap.Height)
        m_displayImageSize = New System.Drawing.Size(editorImageBitmap.Width, editorImageBitmap.Height)

        Me.ShadowImageEditor.ImageEditorElement.OpenImage(shadowImageBitmap)
        Me.RadImageEditor1.ImageEditorElement.OpenImage(editorImageBitmap)
        Me.RadImageEditor1.Refresh()

    End Sub

    ''' <summary>
    ''' Refreshing the buttons on every activation lets Paste follow clipboard changes made in other
    ''' applications while this form was in the background.
    ''' </summary>
    Private Sub FormPictureEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        EnableDisableButtonElements()

    End Sub

    ''' <summary>
    ''' Only an OK result replaces ModifiedOriginalImage, so Cancel leaves the caller's image as it
    ''' was. The window bounds and splitter ratio are saved on every close.
    ''' </summary>
    Private Sub FormPictureEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ModifiedOriginalImage = GetEditedImageWithOriginalResolution()
        End If

        FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Width = Me.Width
        FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Height = Me.Height
        FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Left = Me.Left
        FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.Top = Me.Top
        FormWorkspace.AppSettings.MyLocationSize.PictureEditorLocationSize.SplitterRatio2 = SplitPanel1.SizeInfo.RelativeRatio.Width

    End Sub

    ''' <summary>
    ''' Copies the shadow bitmap into a new Bitmap before calling SetResolution, so the editor's own
    ''' bitmap is not altered. Returns Nothing when the shadow editor is empty, for example after
    ''' DeleteImage.
    ''' </summary>
    Public Function GetEditedImageWithOriginalResolution() As System.Drawing.Image

        Dim tempImage As System.Drawing.Image = ShadowImageEditor.CurrentBitmap
        If Not tempImage Is Nothing Then
            Dim tempBitmap As Bitmap = New Bitmap(tempImage)
            tempBitmap.SetResolution(m_originalHorizontalRes, m_originalVerticalRes)
            tempImage = tempBitmap
        End If

        Return tempImage

    End Function

    ''' <summary>
    ''' The cast requires the visible editor's element to be a MyRadImageEditorElement. Every
    ''' command it raises is routed to a handler below that repeats the command on the shadow
    ''' editor.
    ''' </summary>
    Private Sub AddHandlers()

        Dim imageEditorElement As MyRadImageEditorElement = CType(RadImageEditor1.ImageEditorElement, MyRadImageEditorElement)

        AddHandler imageEditorElement.DoResize, AddressOf DoResize
        AddHandler imageEditorElement.DoResizeCanvas, AddressOf DoResizeCanvas
        AddHandler imageEditorElement.DoCrop, AddressOf DoCrop
        AddHandler imageEditorElement.DoSetHue, AddressOf DoSetHue
        AddHandler imageEditorElement.DoInvertColors, AddressOf DoInvertColors
        AddHandler imageEditorElement.DoBlur, AddressOf DoBlur
        AddHandler imageEditorElement.DoRotateFlip, AddressOf DoRotateFlip
        AddHandler imageEditorElement.DoRoundCorners, AddressOf DoRoundCorners
        AddHandler imageEditorElement.DoSetContrastAndBrightness, AddressOf DoSetContrastAndBrightness
        AddHandler imageEditorElement.DoSetSaturation, AddressOf DoSetSaturation
        AddHandler imageEditorElement.DoSharpen, AddressOf DoSharpen
        AddHandler imageEditorElement.DoDrawString, AddressOf DoDrawString
        AddHandler imageEditorElement.DoDrawShape, AddressOf DoDrawShape
        AddHandler imageEditorElement.DoRedo, AddressOf DoRedo
        AddHandler imageEditorElement.DoUndo, AddressOf DoUndo
        AddHandler imageEditorElement.DoSaveState, AddressOf DoSaveState
        AddHandler imageEditorElement.DoOpenImage, AddressOf DoOpenImage
        AddHandler imageEditorElement.DoSaveImage, AddressOf DoSaveImage

    End Sub

    ''' <summary>
    ''' Undo, redo and state saving are forwarded to the shadow editor, so its history covers the
    ''' full-size bitmap that is saved and returned.
    ''' </summary>
    Private Sub DoRedo()

        ShadowImageEditor.ImageEditorElement.Redo()

    End Sub

    Private Sub DoUndo()

        ShadowImageEditor.ImageEditorElement.Undo()

    End Sub

    Private Sub DoSaveState()

        ShadowImageEditor.ImageEditorElement.SaveState()

    End Sub

    ''' <summary>
    ''' Decodes the file through GetImageFromFile, so EXIF orientation is applied, then imports it
    ''' through ProcessImage like any other source.
    ''' </summary>
    Private Sub DoOpenImage(fileName As String)

        Dim tempImage As System.Drawing.Image = GetImageFromFile(fileName)
        ProcessImage(tempImage)

    End Sub

    ''' <summary>
    ''' Writes the full-size shadow bitmap rather than the preview, restamped with the recorded
    ''' resolution. The format comes from the target file's extension.
    ''' </summary>
    Private Sub DoSaveImage(fileName As String)

        Dim shadowImage As System.Drawing.Image = ShadowImageEditor.ImageEditorElement.CurrentBitmap
        Dim tempBitmap As Bitmap = New Bitmap(shadowImage)
        tempBitmap.SetResolution(m_originalHorizontalRes, m_originalVerticalRes)
        Dim tempEditedImage As System.Drawing.Image = tempBitmap
        Dim extension As String = System.IO.Path.GetExtension(fileName)
        Dim imageFormat As System.Drawing.Imaging.ImageFormat = ImageUtilities.GetImageFormatFromExtension(extension)
        tempEditedImage.Save(fileName, imageFormat)

    End Sub

    ''' <summary>
    ''' The width and height arrive in preview pixels and are scaled to shadow pixels. With a factor
    ''' of 2, a preview resize to 400 by 300 resizes the shadow to 800 by 600. Both recorded sizes
    ''' are updated, and the requested size is stored so Repeat Resize can reuse it.
    ''' </summary>
    Private Sub DoResize(width As Integer, height As Integer)

        Dim adjustmentFactor As Decimal = GetAdjustmentFactor()

        Dim adjustedWidth As Integer = Convert.ToInt32(width * adjustmentFactor)
        Dim adjustedHeight As Integer = Convert.ToInt32(height * adjustmentFactor)

        m_shadowImageSize = New System.Drawing.Size(adjustedWidth, adjustedHeight)
        m_displayImageSize = New System.Drawing.Size(width, height)
        Me.ShadowImageEditor.ImageEditorElement.Resize(adjustedWidth, adjustedHeight)
        ' Stepping the zoom track bar away to 9 and back to 10 registers a value change even when
        ' the zoom was already 10, which makes the preview re-apply its zoom to the resized
        ' bitmap.
        Me.RadImageEditor1.ImageEditorElement.ZoomElement.TrackBar.Value = 9
        Me.RadImageEditor1.ImageEditorElement.ZoomElement.TrackBar.Value = 10
        FormWorkspace.AppSettings.MyPictureEditorSettings.PreviousResizeWidth = width
        FormWorkspace.AppSettings.MyPictureEditorSettings.PreviousResizeHeight = height
    End Sub

    Private Sub RadButtonElementRepeatResize_Click(sender As Object, e As EventArgs) Handles RadButtonElementRepeatResize.Click

        RepeatPreviousResize()

    End Sub

    ''' <summary>
    ''' Resizes a newly loaded image to the last stored resize width, keeping this image's own
    ''' aspect ratio. Nothing happens when either stored dimension is 0 or when no image is shown.
    ''' </summary>
    Private Sub RepeatPreviousResize()

        Dim displayWidth As Integer = FormWorkspace.AppSettings.MyPictureEditorSettings.PreviousResizeWidth
        Dim displayHeight As Integer = FormWorkspace.AppSettings.MyPictureEditorSettings.PreviousResizeHeight

        'Resize the provided dimensions if needed so they do not exceed the image ratio.
        If Not Me.RadImageEditor1.CurrentBitmap Is Nothing Then
            If displayWidth <> 0 AndAlso displayHeight <> 0 Then
                Dim imageWidth As Integer = Me.RadImageEditor1.CurrentBitmap.Width
                Dim imageHeight As Integer = Me.RadImageEditor1.CurrentBitmap.Height
                ' VB's / operator returns a Double here, so the ratio keeps its fraction. An 800
                ' by 600 preview gives 0.75, and a stored width of 400 then yields a height of
                ' 300.
                Dim imageRatio As Decimal = imageHeight / imageWidth
                Dim correctedHeight As Integer = Convert.ToInt32(displayWidth * imageRatio)
                Me.RadImageEditor1.ImageEditorElement.Resize(displayWidth, correctedHeight)

                ' After the resize, clones of both editors' current bitmaps are passed to
                ' SetOriginalBitmap with False. Each element then receives its own copy rather
                ' than the bitmap it is displaying.
                Dim clonedEditorBitmap As Bitmap = CType(Me.RadImageEditor1.ImageEditorElement.CurrentBitmap.Clone(), Bitmap)
                Dim radImageEditorElement As MyRadImageEditorElement = CType(RadImageEditor1.ImageEditorElement, MyRadImageEditorElement)
                radImageEditorElement.SetOriginalBitmap(clonedEditorBitmap, False)

                Dim clonedShadowBitmap As Bitmap = CType(Me.ShadowImageEditor.ImageEditorElement.CurrentBitmap.Clone(), Bitmap)
                Dim shadowRadImageEditorElement As MyShadowRadImageEditorElement = CType(ShadowImageEditor.ImageEditorElement, MyShadowRadImageEditorElement)
                shadowRadImageEditorElement.SetOriginalBitmap(clonedShadowBitmap, False)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Scales only the new canvas size by the factor. Alignment and background colour apply
    ''' unchanged, and the visible editor is not touched here.
    ''' </summary>
    Private Sub DoResizeCanvas(width As Integer, height As Integer, imageAlignment As ContentAlignment, background As Color)

        Dim adjustmentFactor As Decimal = GetAdjustmentFactor()

        Dim adjustedWidth As Integer = Convert.ToInt32(width * adjustmentFactor)
        Dim adjustedHeight As Integer = Convert.ToInt32(height * adjustmentFactor)

        m_shadowImageSize = New System.Drawing.Size(adjustedWidth, adjustedHeight)
        m_displayImageSize = New System.Drawing.Size(width, height)
        Me.ShadowImageEditor.ImageEditorElement.ResizeCanvas(adjustedWidth, adjustedHeight, imageAlignment, background)

    End Sub

    ''' <summary>
    ''' Each rectangle coordinate is scaled separately with Convert.ToInt32, which rounds halves to
    ''' even. For example, 2.5 becomes 2, so the shadow crop can differ from an exact multiple by a
    ''' pixel.
    ''' </summary>
    Private Sub DoCrop(cropRect As Rectangle)

        Dim adjustmentFactor As Decimal = GetAdjustmentFactor()

        Dim adjustedX As Integer = Convert.ToInt32(cropRect.X * adjustmentFactor)
        Dim adjustedY As Integer = Convert.ToInt32(cropRect.Y * adjustmentFactor)
        Dim adjustedWidth As Integer = Convert.ToInt32(cropRect.Width * adjustmentFactor)
        Dim adjustedHeight As Integer = Convert.ToInt32(cropRect.Height * adjustmentFactor)
        Dim adjustedCropRect As New Rectangle(adjustedX, adjustedY, adjustedWidth, adjustedHeight)
        m_shadowImageSize = New System.Drawing.Size(adjustedWidth, adjustedHeight)
        m_displayImageSize = New System.Drawing.Size(cropRect.Width, cropRect.Height)
        Me.ShadowImageEditor.ImageEditorElement.Crop(adjustedCropRect)
        Me.ShadowImageEditor.Refresh()

    End Sub

    ''' <summary>
    ''' The position and font size are scaled so the text covers the same share of the full-size
    ''' image. With a factor of 2, 12-point text at (10, 20) is drawn at 24 points at (20, 40). The
    ''' angle is passed through unchanged.
    ''' </summary>
    Private Sub DoDrawString(text As String, fontSize As Integer, foreColor As Color, x As Integer, y As Integer, angle As Integer)

        Dim adjustmentFactor As Decimal = GetAdjustmentFactor()

        Dim adjustedX As Integer = Convert.ToInt32(x * adjustmentFactor)
        Dim adjustedY As Integer = Convert.ToInt32(y * adjustmentFactor)
        Dim adjustedFontSize As Integer = Convert.ToInt32(fontSize * adjustmentFactor)
        Me.ShadowImageEditor.ImageEditorElement.DrawString(text, adjustedFontSize, foreColor, adjustedX, adjustedY, angle)

    End Sub

    ''' <summary>
    ''' An empty path returns before any scaling. Otherwise each point is multiplied by the factor
    ''' and rounded to whole pixels. The original point-type bytes are reused, so the rebuilt path
    ''' keeps the same figure and curve structure. Border thickness is scaled the same way.
    ''' </summary>
    Private Sub DoDrawShape(shape As System.Drawing.Drawing2D.GraphicsPath, fill As Color, stroke As Color, borderThickness As Integer, myShapeType As ShapeType?)

        If shape.PointCount = 0 Then Return
        Dim adjustmentFactor As Decimal = GetAdjustmentFactor()
        Dim adjustedBorderThickness As Integer = Convert.ToInt32(borderThickness * adjustmentFactor)

        Dim points() As PointF = shape.PathPoints
        Dim types() As Byte = shape.PathData.Types

        Dim updatedPoints As New List(Of PointF)
        Dim pointX As Integer
        Dim pointY As Integer
        For Each point As PointF In points
            pointX = CInt(point.X * Convert.ToSingle(adjustmentFactor))
            pointY = CInt(point.Y * Convert.ToSingle(adjustmentFactor))
            Dim updatedPoint As New PointF(pointX, pointY)
            updatedPoints.Add(updatedPoint)
        Next

        Dim myShape As New System.Drawing.Drawing2D.GraphicsPath(updatedPoints.ToArray(), types)
        Me.ShadowImageEditor.ImageEditorElement.DrawShape(myShape, fill, stroke, adjustedBorderThickness, myShapeType)

    End Sub

    ''' <summary>
    ''' Hue and the other colour and filter operations below take values that do not depend on image
    ''' size. They are forwarded to the shadow editor as given.
    ''' </summary>
    Private Sub DoSetHue(hue As Integer)

        Me.ShadowImageEditor.ImageEditorElement.SetHue(hue)

    End Sub

    Private Sub DoBlur(bias As Integer)

        Me.ShadowImageEditor.ImageEditorElement.Blur(bias)

    End Sub

    Private Sub DoInvertColors()

        Me.ShadowImageEditor.ImageEditorElement.InvertColors()

    End Sub

    Private Sub DoRotateFlip(rotateFlipType As RotateFlipType)

        Me.ShadowImageEditor.ImageEditorElement.RotateFlip(rotateFlipType)

    End Sub

    Private Sub DoRoundCorners(cornerRadius As Integer, background As Color, borderThickness As Integer, borderColor As Color)

        Me.ShadowImageEditor.ImageEditorElement.RoundCorners(cornerRadius, background, borderThickness, borderColor)

    End Sub

    Private Sub DoSetContrastAndBrightness(contrast As Integer, brightness As Integer)

        Me.ShadowImageEditor.ImageEditorElement.SetContrastAndBrightness(contrast, brightness)

    End Sub

    Private Sub DoSharpen(strength As Double)

        Me.ShadowImageEditor.ImageEditorElement.Sharpen(strength)

    End Sub

    Private Sub DoSetSaturation(saturation As Integer)

        Me.ShadowImageEditor.ImageEditorElement.SetSaturation(saturation)

    End Sub

    ''' <summary>
    ''' Compares widths only. Height is assumed to scale by the same ratio, which holds while every
    ''' operation updates both sizes together. Both sizes come from LoadImageInEditor or an earlier
    ''' operation, so an image must have been loaded first.
    ''' </summary>
    Private Function GetAdjustmentFactor() As Decimal

        Dim widthAdjustmentFactor As Decimal = m_shadowImageSize.Width / m_displayImageSize.Width
        Return widthAdjustmentFactor

    End Function

    ''' <summary>
    ''' Finds the zoom that fits the bitmap into the editor area left after the commands column and
    ''' the zoom bar, taking the smaller axis ratio. For example, a 1000 by 700 element with 200 and
    ''' 100 reserved and a 400 by 400 bitmap gives min(2, 1.5) = 1.5.
    ''' </summary>
    Private Function GetAutoZoomFactor() As Single

        Dim w As Single = (Me.RadImageEditor1.ImageEditorElement.Size.Width - RadImageEditor1.ImageEditorElement.CommandsElementWidth) / Convert.ToSingle(Me.RadImageEditor1.ImageEditorElement.CurrentBitmap.Width)
        Dim h As Single = (Me.RadImageEditor1.ImageEditorElement.Size.Height - RadImageEditor1.ImageEditorElement.ZoomElementHeight) / Convert.ToSingle(Me.RadImageEditor1.ImageEditorElement.CurrentBitmap.Height)
        Return Math.Min(w, h)

    End Function

    ''' <summary>
    ''' Caps the ribbon at 90 pixels and each group at 72, then strips the group borders and
    ''' captions so the ribbon stays compact.
    ''' </summary>
    Private Sub PrepareRibbonBar()

        Me.RadRibbonBar1.RibbonBarElement.MaxSize = New Size(0, 90)
        Dim group As RadRibbonBarGroup = Nothing

        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs

            For Each item As RadItem In tab.Items

                If TypeOf item Is RadRibbonBarGroup Then
                    group = DirectCast(item, RadRibbonBarGroup)
                    group.MaxSize = New Size(0, 72)
                    group.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
                End If

            Next

        Next

        RemoveRibbonGroupBorders()
        RemoveRibbonGroupCaptions()

    End Sub

    ''' <summary>
    ''' Cancelling every key tip stops Alt from overlaying access-key letters on the ribbon.
    ''' </summary>
    Private Sub RadRibbonBar1_KeyTipShowing(sender As Object, e As CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing

        e.Cancel = True

    End Sub

    ''' <summary>
    ''' Each button gets its own screen tip instance, and some also get a keyboard shortcut. A
    ''' shortcut can reach the Click handlers below, which is why they test IsEnabled before acting.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()

        Dim t As RadOffice2007ScreenTipElement = Nothing

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Open Clipart Folder (Ctrl+O)"
        t.MainTextLabel.Text = "Select a folder with clipart image files to display in the editor as thumbnails."

        Me.RadButtonElementOpen.ScreenTip = t
        Me.RadButtonElementOpen.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.O))

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Open Image File"
        t.MainTextLabel.Text = "Select a single image file to open in the editor."

        Me.RadButtonElementOpenFile.ScreenTip = t

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Refresh Folder"
        t.MainTextLabel.Text = "Refresh the clipart folder in the event that changes were made to the image files contained within."

        Me.RadButtonElementRefresh.ScreenTip = t

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Reset Folder"
        t.MainTextLabel.Text = "Resets the clipart folder to the original default program clipart folder."

        Me.RadButtonElementReset.ScreenTip = t

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Paste (Ctrl+V)"
        t.MainTextLabel.Text = "Paste any image on the Clipboard to the editor pane."

        Me.RadButtonElementPaste.ScreenTip = t
        Me.RadButtonElementPaste.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.V))

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Copy (Ctrl+C)"
        t.MainTextLabel.Text = "Put a copy of the current image on the Clipboard so you can paste it somewhere else."

        Me.RadButtonElementCopy.ScreenTip = t
        Me.RadButtonElementCopy.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.C))

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Cut (Ctrl+X)"
        t.MainTextLabel.Text = "Remove the current image and put it on the Clipboard so you can paste it somewhere else."

        Me.RadButtonElementCut.ScreenTip = t
        Me.RadButtonElementCut.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.X))

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Delete (Del)"
        t.MainTextLabel.Text = "Delete the current image."

        Me.RadButtonElementDelete.ScreenTip = t
        Me.RadButtonElementDelete.Shortcuts.Add(New RadShortcut(Keys.None, Keys.Delete))

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Options"
        t.MainTextLabel.Text = "Set the default import size option."

        Me.RadButtonElementOptions.ScreenTip = t

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Repeat Resize"
        t.MainTextLabel.Text = "Repeat the last image resize event on a new image. The resized width is equal to the width of the previously resized image and the height is adjusted to the appropriate aspect ratio."

        Me.RadButtonElementRepeatResize.ScreenTip = t

    End Sub

    ''' <summary>
    ''' Screen tips appear after 400 ms and are restyled with the form's font before they are shown.
    ''' </summary>
    Private Sub RadRibbonBar1_ScreenTipNeeded(sender As Object, e As ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded

        e.Delay = 400
        Dim screenTip As RadOffice2007ScreenTipElement = TryCast(e.Item.ScreenTip, RadOffice2007ScreenTipElement)
        If screenTip IsNot Nothing Then
            RadExtensions.PrepareRadScreenTip(screenTip, Me.Font)
        End If

    End Sub

    ''' <summary>
    ''' Assumes child 2 of every ribbon group is its BorderPrimitive. DirectCast throws if the
    ''' group's element tree is laid out differently.
    ''' </summary>
    Private Sub RemoveRibbonGroupBorders()

        Dim group As RadRibbonBarGroup
        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs

            For Each item As RadItem In tab.Items

                If TypeOf item Is RadRibbonBarGroup Then
                    group = DirectCast(item, RadRibbonBarGroup)
                    Dim border As BorderPrimitive = DirectCast(group.GetChildAt(2), BorderPrimitive)
                    border.BottomWidth = 0
                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Assumes child 1 of every group is the caption layout panel. The caption text is hidden while
    ''' the panel itself stays visible, so the group's buttons still lay out.
    ''' </summary>
    Private Sub RemoveRibbonGroupCaptions()

        Dim group As RadRibbonBarGroup
        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs

            For Each item As RadItem In tab.Items

                If TypeOf item Is RadRibbonBarGroup Then
                    group = DirectCast(item, RadRibbonBarGroup)
                    Dim caption As ElementWithCaptionLayoutPanel = DirectCast(group.GetChildAt(1), ElementWithCaptionLayoutPanel)
                    caption.ShowCaption = False
                    Dim itmcaption As RadElement = CType(group.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel)
                    itmcaption.Visibility = ElementVisibility.Visible
                End If

            Next

        Next

    End Sub

    Private Sub RadButtonElementOpen_Click(sender As Object, e As EventArgs) Handles RadButtonElementOpen.Click

        OpenClipartFolder()

    End Sub

    Private Sub RadButtonElementOpenFile_Click(sender As Object, e As EventArgs) Handles RadButtonElementOpenFile.Click

        OpenPictureFile()

    End Sub

    Private Sub RadButtonElementRefresh_Click(sender As Object, e As EventArgs) Handles RadButtonElementRefresh.Click

        GetNewClipartWithThumbnails(FileUtilities.AcquireClipartFolder())
        ShowClipartInListView()
        EnableDisableButtonElements()

    End Sub

    Private Sub RadButtonElementReset_Click(sender As Object, e As EventArgs) Handles RadButtonElementReset.Click

        Dim originalClipartFolder As String = FileUtilities.AcquireOriginalClipartFolder()
        GetNewClipartWithThumbnails(originalClipartFolder)
        ShowClipartInListView()
        EnableDisableButtonElements()

    End Sub

    ''' <summary>
    ''' Checking IsEnabled makes Ctrl+V a no-op while EnableDisableButtonElements reports no image
    ''' on the clipboard. The Cut, Copy and Delete handlers follow the same rule.
    ''' </summary>
    Private Sub RadButtonElementPaste_Click(sender As Object, e As EventArgs) Handles RadButtonElementPaste.Click

        If RadButtonElementPaste.IsEnabled Then
            PasteImage()
        End If

    End Sub

    Private Sub RadButtonElementCut_Click(sender As Object, e As EventArgs) Handles RadButtonElementCut.Click

        If RadButtonElementCut.IsEnabled Then
            CutImage()
        End If

    End Sub

    Private Sub RadButtonElementCopy_Click(sender As Object, e As EventArgs) Handles RadButtonElementCopy.Click

        If RadButtonElementCopy.IsEnabled Then
            CopyImageToClipboard()
        End If

    End Sub

    Private Sub RadButtonElementDelete_Click(sender As Object, e As EventArgs) Handles RadButtonElementDelete.Click

        If RadButtonElementDelete.IsEnabled Then
            DeleteImage()
        End If

    End Sub

    ''' <summary>
    ''' Copies the current settings into the options dialog. Background index 0 to 4 selects the
    ''' matching radio button, the same mapping used by SetEditorBackgroundImage.
    ''' </summary>
    Private Sub RadButtonElementOptions_Click(sender As Object, e As EventArgs) Handles RadButtonElementOptions.Click

        Using form As New FormPictureEditorOptions()

            form.NumericUpDefaultSize.Value = FormWorkspace.AppSettings.MyPictureEditorSettings.DefaultImageImportSize
            form.ComboBoxResolution.Text = FormWorkspace.AppSettings.MyPictureEditorSettings.DefaultImageResolution
            form.CheckBoxApplyResToSaved.Checked = FormWorkspace.AppSettings.MyPictureEditorSettings.ApplyDefaultImageResolutionToSaved
            Select Case FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage
                Case 0
                    form.RadRadioButtonLightGrey.CheckState = System.Windows.Forms.CheckState.Checked

                Case 1
                    form.RadRadioButtonDarkGrey.CheckState = System.Windows.Forms.CheckState.Checked

                Case 2
                    form.RadRadioButtonGreen.CheckState = System.Windows.Forms.CheckState.Checked

                Case 3
                    form.RadRadioButtonBlue.CheckState = System.Windows.Forms.CheckState.Checked

                Case 4
                    form.RadRadioButtonRed.CheckState = System.Windows.Forms.CheckState.Checked

            End Select

            If form.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                ' Comparing a Decimal with Nothing compares it with 0. A zero size leaves every
                ' setting unchanged, including resolution and background. The new size is not
                ' clamped here; Load clamps the stored value to 2000 the next time the form opens.
                If form.NumericUpDefaultSize.Value <> Nothing Then

                    m_defaultImageSize = Convert.ToInt32(form.NumericUpDefaultSize.Value)
                    FormWorkspace.AppSettings.MyPictureEditorSettings.DefaultImageImportSize = Convert.ToInt32(form.NumericUpDefaultSize.Value)
                    FormWorkspace.AppSettings.MyPictureEditorSettings.DefaultImageResolution = form.ComboBoxResolution.Text
                    FormWorkspace.AppSettings.MyPictureEditorSettings.ApplyDefaultImageResolutionToSaved = form.CheckBoxApplyResToSaved.Checked

                    ' Each radio button's state is matched against Checked in order, and the first
                    ' checked one sets the background index. If none is checked, the stored index
                    ' stays as it was.
                    Select Case System.Windows.Forms.CheckState.Checked
                        Case form.RadRadioButtonLightGrey.CheckState
                            FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage = 0

                        Case form.RadRadioButtonDarkGrey.CheckState
                            FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage = 1

                        Case form.RadRadioButtonGreen.CheckState
                            FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage = 2

                        Case form.RadRadioButtonBlue.CheckState
                            FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage = 3

                        Case form.RadRadioButtonRed.CheckState
                            FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage = 4

                    End Select

                    SetEditorBackgroundImage(FormWorkspace.AppSettings.MyPictureEditorSettings.BackgroundImage)
                End If

            End If
        End Using

    End Sub

    ''' <summary>
    ''' Delete, Cut and Copy follow the visible editor's bitmap. Paste follows ClipboardHasImage,
    ''' which also returns False when the clipboard cannot be opened.
    ''' </summary>
    Private Sub EnableDisableButtonElements()

        If HasImage() Then
            Me.RadButtonElementDelete.IsEnabled = True
            Me.RadButtonElementCut.IsEnabled = True
            Me.RadButtonElementCopy.IsEnabled = True
        Else
            Me.RadButtonElementDelete.IsEnabled = False
            Me.RadButtonElementCut.IsEnabled = False
            Me.RadButtonElementCopy.IsEnabled = False
        End If

        If ClipboardHasImage() Then
            Me.RadButtonElementPaste.IsEnabled = True
        Else
            Me.RadButtonElementPaste.IsEnabled = False
        End If

    End Sub

    ''' <summary>
    ''' Assumes the seventh child of the commands stack is the open command and replaces its screen
    ''' tip.
    ''' </summary>
    Private Sub AddImageEditorScreenTips()

        Dim t As RadOffice2007ScreenTipElement = Nothing

        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Open Folder (Ctrl+O)"
        t.MainTextLabel.Text = "Select a folder with clipart images to open in the editor."
        Me.RadImageEditor1.ImageEditorElement.CommandsElement.CommandsStackElement.Children(6).ScreenTip = t

    End Sub

    ''' <summary>
    ''' Only the zoom drop-down arrow, text box and track bar parts get the shared Zoom Image tip.
    ''' Menu items, the zoom element itself and every other item return without a tip. The empty
    ''' case lets its four types fall through to the code after the Select.
    ''' </summary>
    Private Sub RadImageEditor1_ScreenTipNeeded(sender As Object, e As ScreenTipNeededEventArgs) Handles RadImageEditor1.ScreenTipNeeded

        e.Delay = 200
        Select Case e.Item.RadObjectType.Name

            Case "RadMenuItem"
                Return

            Case "ImageEditorZoomElement"
                Return

            Case "RadDropDownListArrowButtonElement", "RadTextBoxItem", "TrackBarBodyElement", "TrackBarThumbElement"

            Case Else
                Return

        End Select

        Dim t As RadOffice2007ScreenTipElement = Nothing
        t = New RadOffice2007ScreenTipElement()
        t.CaptionLabel.Text = "Zoom Image"
        t.MainTextLabel.Text = "Use the track bar or the drop-down list to set a specific zoom value for the image." & vbCrLf &
            vbCrLf & "Note: zoom has no effect on the actual size of the image."
        e.Item.ScreenTip = t
        RadExtensions.PrepareRadScreenTip(t, Me.Font)

    End Sub

    Private Sub RadImageEditor1_ToolTipTextNeeded(sender As Object, e As ToolTipTextNeededEventArgs) Handles RadImageEditor1.ToolTipTextNeeded

        Dim tipText As String = e.ToolTipText

    End Sub

    ''' <summary>
    ''' Reports on the visible editor. After DeleteImage it is False, because both editors' bitmaps
    ''' are cleared together.
    ''' </summary>
    Public Function HasImage() As Boolean

        Return Not (Me.RadImageEditor1.CurrentBitmap Is Nothing)

    End Function

    Private Sub ImageEditorElement_OpenImage(sender As Object, e As CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Collapses the Adjust and Effects headers in the commands stack and attaches
    ''' RadPropertyChanging to every menu item found there.
    ''' </summary>
    Private Sub GetImageInfo()

        Dim canvas As ImageEditorCanvasElement = Me.RadImageEditor1.ImageEditorElement.CanvasElement
        Dim commands As ImageEditorCommandsElement = Me.RadImageEditor1.ImageEditorElement.CommandsElement
        For Each item As Object In Me.RadImageEditor1.ImageEditorElement.CommandsElement.CommandsStackElement.Children

            Dim menuHeader As RadMenuHeaderItem = TryCast(item, RadMenuHeaderItem)

            If menuHeader IsNot Nothing AndAlso (menuHeader.Text = "Adjust" OrElse menuHeader.Text = "Effects") Then
                'Hide these two header tool buttons
                menuHeader.Visibility = ElementVisibility.Collapsed

            End If

            Dim menuItem As RadMenuItem = TryCast(item, RadMenuItem)

            If menuItem IsNot Nothing Then
                Dim item1 As RadMenuItem = menuItem
                AddHandler item1.RadPropertyChanging, AddressOf RadPropertyChanging
                Dim x As Integer = 0
            End If
        Next

    End Sub

    Private Sub RadPropertyChanging(sender As Object, args As RadPropertyChangingEventArgs)
        Dim menuItem As RadMenuItem = TryCast(sender, RadMenuItem)
        If menuItem IsNot Nothing Then

            Dim nm As String = menuItem.Text

            Dim x As Integer = 0
        End If
    End Sub

    Private Sub MenuItem_DropDownClosing(sender As Object, args As RadPopupClosingEventArgs)
        Dim menuItem As RadMenuItem = TryCast(sender, RadMenuItem)
        If menuItem IsNot Nothing Then
            Dim x As Integer = 0
        End If

    End Sub
    ''' <summary>
    ''' Starts in the remembered image folder, or in the clipart folder when no image folder is
    ''' stored.
    ''' </summary>
    Private Sub OpenPictureFile()


        Using fileChoice As New System.Windows.Forms.OpenFileDialog()

            fileChoice.ValidateNames = True
            fileChoice.InitialDirectory = FileUtilities.AcquireImageFolder()

            If fileChoice.InitialDirectory = String.Empty Then
                fileChoice.InitialDirectory = FileUtilities.AcquireClipartFolder()
            End If

            fileChoice.Filter = "Images Files (*.bmp;*.emf;*.gif;*.jpg;*.png;*.tif;*.wmf)|*.bmp;*.emf;*.gif;*.jpg;*.png;*.tif;*.tiff;*.wmf"
            Dim myResult As DialogResult = fileChoice.ShowDialog(Me)
            Dim myPicture As System.Drawing.Image = Nothing

            If myResult = DialogResult.OK Then

                ' GetImageFromFile handles its own decode errors by returning Nothing. An
                ' unreadable file then leaves myPicture as Nothing, and the editor keeps its
                ' current image without a message.
                If File.Exists(fileChoice.FileName) Then

                    Try
                        myPicture = GetImageFromFile(fileChoice.FileName)

                    Catch ex As OutOfMemoryException

                        Utilities.ShowWarningMessage("Picture could not be opened.")

                    Catch ex As FileNotFoundException

                        Utilities.ShowWarningMessage("Picture could not be opened.")

                    End Try

                Else
                    Utilities.ShowWarningMessage("Picture file cannot be found.")
                End If

                If myPicture IsNot Nothing Then
                    ProcessImage(myPicture)
                End If

                ' The chosen file's folder is remembered even when the image could not be loaded.
                If Path.GetDirectoryName(fileChoice.FileName) <> FormWorkspace.AppSettings.MyDefaultFolders.ImageFolder Then
                    FormWorkspace.AppSettings.MyDefaultFolders.ImageFolder = Path.GetDirectoryName(fileChoice.FileName)
                End If

            End If


        End Using

    End Sub

    ''' <summary>
    ''' Returns immediately on cancel. A scan that fails the folder checks leaves MyClipart as it
    ''' was, so the list is redrawn with the previous clipart. The new folder is saved only when at
    ''' least one thumbnail was built.
    ''' </summary>
    Private Sub OpenClipartFolder()

        Dim clipArtFolder As String = String.Empty
        Using folderSelector As New FolderBrowserDialog()

            folderSelector.ShowNewFolderButton = False
            folderSelector.Description = "Select a folder with pictures."
            folderSelector.SelectedPath = FormWorkspace.AppSettings.MyDefaultFolders.ClipartFolder

            If folderSelector.ShowDialog() = DialogResult.OK Then
                clipArtFolder = folderSelector.SelectedPath
            Else
                Return
            End If

        End Using
        ' Lets pending UI events run after the folder dialog closes, before the form is locked for
        ' the scan.
        Utilities.PauseForEvents(100)
        If Directory.Exists(clipArtFolder) Then
            If GetNewClipartWithThumbnails(clipArtFolder) Then
                FormWorkspace.AppSettings.MyDefaultFolders.ClipartFolder = clipArtFolder
            End If
            ShowClipartInListView()
        End If
        EnableDisableButtonElements()
    End Sub

    ''' <summary>
    ''' One-shot timer that runs once after Load. MyClipart lives on FormWorkspace, so thumbnails
    ''' built earlier are reused; a rescan happens only when the collection is empty.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Timer1.Enabled = False
        If FormWorkspace.MyClipart.Count = 0 Then
            GetNewClipartWithThumbnails(FileUtilities.AcquireClipartFolder())
            ShowClipartInListView()
        Else
            ShowClipartInListView()
        End If

    End Sub

    ''' <summary>
    ''' Returning False means a thumbnail request is never aborted. Image.GetThumbnailImage only
    ''' requires that a delegate be supplied.
    ''' </summary>
    Private Function ThumbnailCallback() As Boolean

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds FormWorkspace.MyClipart from one folder while the form is locked behind a progress
    ''' dialog. Returns True when at least one item was added. The Finally block runs on every exit,
    ''' including the early returns, where ProgressClose and LockForm(False) have nothing to undo.
    ''' It shows at most one warning, with the folder error taking priority over the online error
    ''' and then the long-path error.
    ''' </summary>
    Private Function GetNewClipartWithThumbnails(ByVal clipartFolder As String) As Boolean

        Dim folderError As Boolean = False
        Dim onlineError As Boolean = False
        Dim longPathError As Boolean = False
        Dim originalImage As Image = Nothing
        Dim thumbnailImage As Image = Nothing
        Dim attributes As FileAttributes = 0
        Dim thumbImageCount As Integer

        Try

            ' Both checks run before MyClipart is cleared, so a rejected folder keeps the current
            ' clipart.
            If Not FileUtilities.IsSafeImagesFolder(clipartFolder) Then
                folderError = True
                Return False
            End If

            If Not FileUtilities.IsOnlineImageFolder(clipartFolder) Then
                onlineError = True
                Return False
            End If

            Clipboard.Clear()

            Dim selectedDirectory As New DirectoryInfo(clipartFolder)
            Dim imageFiles() As FileInfo = Nothing
            ' The regex is tested against the extension only, ignoring case, so ".JPG" and ".Tiff"
            ' match while ".jpg.txt" does not.
            Dim imageFileRegex As New Regex("\.bmp$|\.gif$|\.jpg$|\.jpeg$|\.wmf$|\.emf$|\.png$|\.tif$|\.tiff$",
                                            RegexOptions.IgnoreCase)
            imageFiles = selectedDirectory.GetFiles("*.*")

            m_progressIsCanceled = False
            FormWorkspace.MyClipart.Clear()
            LockForm(True)

            Dim myMessage As String = "Please wait while image thumbnails are loaded for first session use."
            Me.ProgressStart(myMessage)
            Utilities.PauseForEvents(100)
            For Each imageFile As FileInfo In imageFiles

                ' Cancelling stops the scan between files. Items added so far stay in MyClipart,
                ' and the method still returns True if any were added.
                If m_progressIsCanceled = True Then
                    Exit For
                End If

                attributes = File.GetAttributes(imageFile.FullName)

                ' Files carrying the Offline attribute are skipped before anything else and are
                ' not counted toward the event pause below.
                If (attributes And FileAttributes.Offline) = FileAttributes.Offline Then
                    Continue For
                Else
                    If imageFileRegex.IsMatch(imageFile.Extension) Then
                        ' Process image if local (not offline)

                        Dim myClipartItem As New ClipartItem
                        myClipartItem.FileName = Path.GetFileName(imageFile.Name)

                        Try
                            ' Reading FullName for an over-long path throws PathTooLongException.
                            ' That file is skipped and the long-path warning is flagged for the
                            ' Finally block.
                            myClipartItem.FilePath = imageFile.FullName

                        Catch ex As PathTooLongException

                            longPathError = True
                            Continue For

                        End Try

                        'Exclude the existing dotNet filter for now
                        If imageFileRegex.IsMatch(imageFile.Extension) Then

                            originalImage = GetImageFromFile(imageFile.FullName)

                            ' A file that fails to decode still gets an item, using the error
                            ' resource image as its thumbnail without the 96-pixel framing. A
                            ' decoded image whose thumbnail step returns Nothing is left out of
                            ' the list.
                            If originalImage IsNot Nothing Then
                                thumbnailImage = GetThumbnailImage(originalImage)
                            Else
                                ' Provide an error image when an error occurs while retrieving the thumbnail image.
                                thumbnailImage = My.Resources.ImageError
                            End If

                            If originalImage IsNot Nothing Then
                                originalImage.Dispose()
                            End If

                            If thumbnailImage Is Nothing Then
                                Continue For
                            End If

                            myClipartItem.Thumbnail = thumbnailImage
                            FormWorkspace.MyClipart.Add(myClipartItem)

                        End If

                    End If

                    ' Counts each local file, images or not. On the 26th file the count resets and
                    ' pending events are processed for 50 ms, which keeps the progress dialog
                    ' responsive so a cancel can be noticed.
                    thumbImageCount += 1
                    If thumbImageCount > 25 Then
                        thumbImageCount = 0
                        Utilities.PauseForEvents(50)
                    End If

                End If
            Next

            ' A folder that yields no items, including a scan cancelled before the first image, is
            ' reported as a folder error and returns False.
            If FormWorkspace.MyClipart.Count = 0 Then
                folderError = True
                Return False
            End If

            Return True
        Finally

            Utilities.PauseForEvents(100)
            Me.ProgressClose()
            Me.LockForm(False)

            If folderError = True Then

                Utilities.ShowWarningMessage("Clipart could not be found in the selected folder. Please select and open a folder that contains clipart.")
            ElseIf onlineError = True Then

                Utilities.ShowWarningMessage("No online clipart could be found in the selected folder. Please select and open a folder that contains online clipart.")
            Else
                If longPathError = True Then

                    Utilities.ShowWarningMessage("The specified path, file name, or both were too long for one or more images. The fully qualified file name must be " &
                                                 "less than 260 characters, and the directory name must be less than 248 characters. This is a limit set " &
                                                   "by the Windows operating system.")
                End If
            End If

        End Try

    End Function

    ''' <summary>
    ''' Items are cleared before BeginUpdate, then every MyClipart entry is added as one batch. The
    ''' caption is shortened by StringUtilities, and the full path goes in Tag for
    ''' SelectedItemChanged to open.
    ''' </summary>
    Private Sub ShowClipartInListView()

        Me.ListViewClipart.Items.Clear()
        Me.ListViewClipart.BeginUpdate()

        Dim myListViewItem As Telerik.WinControls.UI.ListViewDataItem

        For Each myClipartItem As ClipartItem In FormWorkspace.MyClipart

            myListViewItem = New Telerik.WinControls.UI.ListViewDataItem()
            myListViewItem.Image = myClipartItem.Thumbnail
            myListViewItem.ImageAlignment = System.Drawing.ContentAlignment.BottomCenter
            myListViewItem.Text = StringUtilities.GetLimitedLengthString(myClipartItem.FileName)
            myListViewItem.Tag = myClipartItem.FilePath

            myListViewItem.TextAlignment = ContentAlignment.BottomCenter
            myListViewItem.TextImageRelation = TextImageRelation.ImageAboveText
            Me.ListViewClipart.Items.Add(myListViewItem)

        Next

        Me.ListViewClipart.EndUpdate()

    End Sub

    ''' <summary>
    ''' Returns Nothing for any listed I/O, format or GDI+ failure, so callers only need to check
    ''' for Nothing. A decoded image has its EXIF orientation applied before it is returned.
    ''' </summary>
    Private Function GetImageFromFile(ByVal filePath As String) As System.Drawing.Image

        Dim tempImage As System.Drawing.Image = Nothing
        Dim bitmap As System.Drawing.Image = Nothing

        Try

            Using tempStream As New System.IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read)

                ' The image reads from this in-memory copy for its whole lifetime, so the file
                ' itself can be closed.
                Dim imageStream As New System.IO.MemoryStream()
                tempStream.CopyTo(imageStream)
                imageStream.Position = 0

                Try
                    ' Passing True keeps the colour management data embedded in the file.
                    bitmap = System.Drawing.Image.FromStream(imageStream, True)

                Catch ex As ArgumentException
                Catch ex As OutOfMemoryException
                Catch ex As ExternalException

                End Try

                If bitmap IsNot Nothing Then
                    NormalizeOrientation(bitmap)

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
        Catch ex As ExternalException

        End Try

        tempImage = bitmap
        Return tempImage

    End Function

    ''' <summary>
    ''' Rotates or flips the image in place so that orientation tag values 2 to 8 display upright.
    ''' For example, value 6 turns a 4000 by 3000 image into 3000 by 4000. Value 1 needs no change,
    ''' and values outside 1 to 8 leave the image and tag untouched. Any exception leaves the image
    ''' as it was.
    ''' </summary>
    Private Sub NormalizeOrientation(image As System.Drawing.Image)

        Try

            If Not Array.IndexOf(image.PropertyIdList, ExifOrientationTagId) > -1 Then
                Return
            End If

            ' Only the first byte of the property value is read as the orientation number.
            Dim orientationValue As Integer = image.GetPropertyItem(ExifOrientationTagId).Value(0)

            If orientationValue < 1 OrElse orientationValue > 8 Then
                Return
            End If

            Select Case orientationValue
                Case 2

                    image.RotateFlip(RotateFlipType.RotateNoneFlipX)
                Case 3
                    image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 4
                    image.RotateFlip(RotateFlipType.Rotate180FlipX)
                Case 5
                    image.RotateFlip(RotateFlipType.Rotate90FlipX)
                Case 6
                    image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 7
                    image.RotateFlip(RotateFlipType.Rotate270FlipX)
                Case 8
                    image.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select

            ' Removing the tag after rotating keeps the rotation from being applied a second time
            ' if the image is saved and reopened.
            image.RemovePropertyItem(ExifOrientationTagId)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds a 96 by 96 white tile with the scaled image centred horizontally and resting on the
    ''' bottom edge, matching the list view's bottom-centred image alignment. Returns Nothing if the
    ''' source is unusable or GDI+ fails while scaling.
    ''' </summary>
    Private Function GetThumbnailImage(ByVal originalImage As System.Drawing.Image) As System.Drawing.Image

        Dim thumbnailImage As System.Drawing.Image = Nothing
        Dim thumbnailBitmap As Bitmap = Nothing
        Dim thumbnailEditImage As Graphics = Nothing
        Dim thumbnailWidth As Integer = 90
        Dim thumbnailHeight As Integer = 90
        '90 divides evenly into 300, 150, and 100, thus avoiding round off error

        Dim originalImageWidth As Integer
        Dim originalImageHeight As Integer

        Try
            originalImageWidth = originalImage.Width
            originalImageHeight = originalImage.Height
        Catch ex As ArgumentException
            Return Nothing

        End Try

        ' Shrinking the target box to the source size keeps small images from being enlarged. A 50
        ' by 30 image gets a scale of 1 and stays 50 by 30.
        If originalImageWidth < thumbnailWidth Then
            thumbnailWidth = originalImageWidth
        End If

        If originalImageHeight < thumbnailHeight Then
            thumbnailHeight = originalImageHeight
        End If

        ' Uses the tighter of the two ratios so the whole image fits. For 400 by 200, min(90/400,
        ' 90/200) = 0.225 gives 90 by 45.
        Dim scaleFactor As Double = Math.Min(thumbnailWidth / originalImageWidth, thumbnailHeight / originalImageHeight)
        Dim resizedThumbnailWidth As Integer = CInt(scaleFactor * originalImageWidth)
        Dim resizedThumbnailHeight As Integer = CInt(scaleFactor * originalImageHeight)
        Dim tempThumbnailImage As Image = Nothing

        Try
            tempThumbnailImage = originalImage.GetThumbnailImage(resizedThumbnailWidth, resizedThumbnailHeight,
                                                                 m_dummyCallBack, IntPtr.Zero)

        Catch ex As AccessViolationException
            Return Nothing
        Catch ex As OutOfMemoryException
            Return Nothing

        End Try

        Try

            'Create bitmap for thumbnail
            thumbnailBitmap = New Bitmap(96, 96)

            'Create graphics of thumbnail bitmap
            thumbnailEditImage = Graphics.FromImage(thumbnailBitmap)

            'Clear the graphics and set the background color to white
            thumbnailEditImage.Clear(Color.White)

            'Get locations where images should be drawn on the thumbnail
            Dim drawX As Integer = 0
            Dim drawY As Integer = 0

            ' The horizontal offset is half the spare width, while the vertical offset is all of
            ' it. A 90 by 45 thumbnail is drawn at (3, 51), flush with the bottom edge.
            If tempThumbnailImage.Width < 96 Then
                drawX = (96 - tempThumbnailImage.Width) \ 2
            End If

            If (tempThumbnailImage.Height < 96) Then
                drawY = (96 - tempThumbnailImage.Height)
            End If

            'Draw image locations onto the icon
            thumbnailEditImage.DrawImage(tempThumbnailImage, drawX, drawY, tempThumbnailImage.Width,
                                         tempThumbnailImage.Height)

            ' The tile is cloned before the Finally block disposes the bitmap, the scaled image
            ' and the Graphics object.
            thumbnailImage = ImageUtilities.GetClonedImage(thumbnailBitmap)

        Finally

            If Not thumbnailBitmap Is Nothing Then
                thumbnailBitmap.Dispose()
                thumbnailBitmap = Nothing
            End If

            If Not tempThumbnailImage Is Nothing Then
                tempThumbnailImage.Dispose()
                tempThumbnailImage = Nothing
            End If

            If Not thumbnailEditImage Is Nothing Then
                thumbnailEditImage.Dispose()
                thumbnailEditImage = Nothing
            End If

        End Try

        Return thumbnailImage

    End Function

    ''' <summary>
    ''' The item's Tag holds the full path. Files deleted since the scan are skipped silently, and
    ''' the wait cursor covers the load.
    ''' </summary>
    Private Sub ListViewClipart_SelectedItemChanged(sender As Object, e As EventArgs) Handles ListViewClipart.SelectedItemChanged

        If Me.ListViewClipart.Items.Count > 0 AndAlso
            Me.ListViewClipart.SelectedItems.Count > 0 Then

            Dim imageFilePath As String = Me.ListViewClipart.SelectedItems(0).Tag.ToString

            If System.IO.File.Exists(imageFilePath) Then

                Me.UseWaitCursor = True
                SelectImage(imageFilePath)
                Me.UseWaitCursor = False

            End If

        End If

    End Sub

    ''' <summary>
    ''' Empty or missing paths and paths with invalid characters show the same warning and load
    ''' nothing.
    ''' </summary>
    Private Sub SelectImage(imageFilePath As String)

        If imageFilePath = String.Empty Then
            Utilities.ShowWarningMessage("Picture file cannot be opened. It may be corrupt or in the wrong format.")
            Exit Sub
        End If

        If Not File.Exists(imageFilePath) Then
            Utilities.ShowWarningMessage("Picture file cannot be opened. It may be corrupt or in the wrong format.")
            Exit Sub
        End If

        Dim fileExtension As String = String.Empty
        Try
            fileExtension = Path.GetExtension(imageFilePath)

        Catch ex As ArgumentException
            Utilities.ShowWarningMessage("Picture file cannot be opened. It may be corrupt or in the wrong format.")
            Exit Sub

        End Try

        Dim tempImage As System.Drawing.Image = Nothing

        Try

            ' Compares extensions in upper case. WMF and EMF files are rendered through the
            ' metafile path; every other format is decoded with GetImageFromFile.
            If fileExtension.ToUpperInvariant() = ".WMF" OrElse fileExtension.ToUpperInvariant() = ".EMF" Then
                tempImage = GetMetaFileImageFromFile(imageFilePath)
            Else
                tempImage = GetImageFromFile(imageFilePath)
            End If

            ProcessImage(tempImage)
            ImageFileName = Path.GetFileName(imageFilePath)

        Finally

            ' ProcessImage never disposes the image it is given; it works on clones. That is why
            ' this method releases its own copy afterwards.
            If tempImage IsNot Nothing Then
                tempImage.Dispose()
                tempImage = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Tries sources in order: the first dropped file when file names are on the clipboard, then an
    ''' enhanced metafile, then a plain bitmap. The result is oriented, cropped of surrounding white
    ''' space and imported through a clone.
    ''' </summary>
    Private Sub PasteImage()

        Dim clipboardData As IDataObject
        Dim tempImage As System.Drawing.Image = Nothing

        Try

            If Not ClipboardHasImage() Then
                Exit Sub
            End If

            Me.UseWaitCursor = True
            clipboardData = Clipboard.GetDataObject()
            Dim fileExtension As String = String.Empty

            If clipboardData.GetDataPresent(DataFormats.FileDrop) Then

                Dim files() As String = DirectCast(clipboardData.GetData(DataFormats.FileDrop), String())
                Dim imageFile As String = files(0)

                If ImageUtilities.IsAnImageFile(imageFile) Then

                    fileExtension = Path.GetExtension(imageFile)

                    If fileExtension.ToUpperInvariant() = ".WMF" OrElse fileExtension.ToUpperInvariant() = ".EMF" Then
                        tempImage = GetMetaFileImageFromFile(imageFile)
                    Else
                        ' Files other than metafiles are opened with the Bitmap constructor rather
                        ' than GetImageFromFile, so the file stays open until the Finally block
                        ' disposes tempImage.
                        tempImage = New System.Drawing.Bitmap(imageFile)
                    End If

                End If

            Else

                ' When a metafile is present, a bitmap form of the clipboard data is preferred if
                ' one exists. The native metafile route is used only when no bitmap is available.
                If clipboardData.GetDataPresent(DataFormats.EnhancedMetafile) Then
                    If Clipboard.ContainsImage() Then
                        tempImage = CType(System.Windows.Forms.Clipboard.GetImage(), System.Drawing.Bitmap)

                    Else

                        tempImage = CType(GetMetaFileImageFromClipboard(), System.Drawing.Bitmap)

                    End If

                Else

                    If Clipboard.ContainsImage() Then
                        tempImage = CType(System.Windows.Forms.Clipboard.GetImage(), System.Drawing.Bitmap)

                    End If

                End If

            End If

            If tempImage IsNot Nothing Then

                NormalizeOrientation(tempImage)

                tempImage = ImageUtilities.CropImageWhiteSpace(tempImage)
                ProcessImage(ImageUtilities.GetClonedImage(tempImage))
                Me.ImageFileName = "Pasted from Clipboard"

            End If

        Finally

            If tempImage IsNot Nothing Then
                tempImage.Dispose()
                tempImage = Nothing
            End If

            Me.UseWaitCursor = False

        End Try

    End Sub

    ''' <summary>
    ''' Returns False when the clipboard cannot be read, for example while another process holds it
    ''' open. With file names present, only the first file is tested. Otherwise an enhanced metafile
    ''' or a bitmap counts as an image.
    ''' </summary>
    Private Function ClipboardHasImage() As Boolean

        Dim returnValue As Boolean
        Dim clipboardData As IDataObject = Nothing

        Try
            clipboardData = Clipboard.GetDataObject()

        Catch ex As Runtime.InteropServices.COMException
            Return False
        Catch ex As ExternalException
            Return False

        End Try
        If clipboardData Is Nothing Then Return False

        If clipboardData.GetDataPresent(DataFormats.FileDrop) Then

            Dim files() As String = DirectCast(clipboardData.GetData(DataFormats.FileDrop), String())
            Dim imageFile As String

            If files IsNot Nothing Then

                If files.Length > 0 Then
                    imageFile = files(0)

                    If ImageUtilities.IsAnImageFile(imageFile) Then
                        returnValue = True
                    Else
                        returnValue = False
                    End If

                Else
                    returnValue = False
                End If

            Else
                returnValue = False
            End If

        Else
            If clipboardData.GetDataPresent(DataFormats.EnhancedMetafile) OrElse System.Windows.Forms.Clipboard.ContainsImage() Then
                returnValue = True
            Else
                returnValue = False
            End If
        End If

        Return returnValue

    End Function

    Private Function GetMetaFileImageFromClipboard() As System.Drawing.Image

        ' For drag and drop, get object from pDataObject.GetData(DataFormats.EnhancedMetafile).
        Dim pData As IntPtr = IntPtr.Zero

        ' Reads the enhanced metafile handle through the Win32 clipboard API.
        If NativeMethods.OpenClipboard(Me.Handle) Then

            ' 14 = CF_ENHMETAFILE
            If NativeMethods.IsClipboardFormatAvailable(14) <> 0 Then

                pData = NativeMethods.GetClipboardData(14)
                NativeMethods.CloseClipboard()

            End If

        End If

        Dim myMetafileBitmap As System.Drawing.Image = Nothing
        Dim myMetafile As Metafile = Nothing

        Try
            ' Passing True lets the Metafile delete the native handle when it is disposed. The
            ' rendered bitmap is cloned before the Finally block disposes both intermediates; an
            ' ArgumentException shows a message and returns Nothing.
            myMetafile = New Metafile(pData, True)
            myMetafileBitmap = ProcessMetaFileImage(myMetafile)
            Return ImageUtilities.GetClonedImage(myMetafileBitmap)

        Catch ex As ArgumentException
            Utilities.ShowInfoMessage(Me, "Cannot convert the current clipboard data to an image.")
            Return Nothing

        Finally

            If myMetafile IsNot Nothing Then
                myMetafile.Dispose()
                myMetafile = Nothing
            End If

            If myMetafileBitmap IsNot Nothing Then
                myMetafileBitmap.Dispose()
                myMetafileBitmap = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Renders the metafile to a bitmap. When rendering returns Nothing or the file cannot be read
    ''' as a Metafile, it falls back to GetMetaFileThumbnailImageFromFile. The Return expression is
    ''' evaluated before Finally runs, so the clone exists before its source is disposed.
    ''' </summary>
    Private Function GetMetaFileImageFromFile(ByVal filePath As String) As System.Drawing.Image

        Dim myMetafileBitmap As System.Drawing.Image = Nothing
        Dim myMetafile As Metafile = Nothing

        Try
            myMetafile = New Metafile(filePath)
            myMetafileBitmap = ProcessMetaFileImage(myMetafile)

            If myMetafileBitmap IsNot Nothing Then
                Return ImageUtilities.GetClonedImage(myMetafileBitmap)
            Else
                Return GetMetaFileThumbnailImageFromFile(filePath)
            End If

        Catch ex As ArgumentException
            Return GetMetaFileThumbnailImageFromFile(filePath)

        Finally

            If myMetafile IsNot Nothing Then
                myMetafile.Dispose()
                myMetafile = Nothing
            End If

            If myMetafileBitmap IsNot Nothing Then
                myMetafileBitmap.Dispose()
                myMetafileBitmap = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Renders a metafile onto a white bitmap sized from its header bounds. DPI above 360 and any
    ''' side above 3000 are each reduced by a factor from ImageUtilities. Returns Nothing if GDI+
    ''' fails while drawing.
    ''' </summary>
    Private Function ProcessMetaFileImage(metaFile As Metafile) As System.Drawing.Image

        Dim editGraphics As Graphics = Nothing
        Dim myMetaFileBitmap As Bitmap = Nothing
        Dim tempMetaFile As Metafile = Nothing

        Try

            tempMetaFile = CType(metaFile.Clone(), Metafile)
            Dim metaFileHeader As MetafileHeader = tempMetaFile.GetMetafileHeader()
            Dim myWidth As Integer = metaFileHeader.Bounds.Width
            Dim myHeight As Integer = metaFileHeader.Bounds.Height
            Dim myHorizontalResolution As Decimal = metaFileHeader.DpiX
            Dim myVerticalResolution As Decimal = metaFileHeader.DpiY

            'Reduce the horizontal and vertical resolution if it is too high. This speeds up drawing time.
            If myHorizontalResolution > 360 OrElse myVerticalResolution > 360 Then
                ' The same factor scales resolution and pixel size, so the physical size stays the
                ' same. A factor of 0.5 would turn 720 DPI at 2000 by 1000 into 360 DPI at 1000 by
                ' 500.
                Dim reductionFactor As Decimal = ImageUtilities.GetAllowedResolutionReductionFactor(myHorizontalResolution, myVerticalResolution)
                myHorizontalResolution *= reductionFactor
                myVerticalResolution *= reductionFactor
                myWidth = Convert.ToInt32(myWidth * reductionFactor)
                myHeight = Convert.ToInt32(myHeight * reductionFactor)
            End If

            'Reduce the height and width if either is over 3000. This also speeds up drawing time.
            If myWidth > 3000 OrElse myHeight > 3000 Then
                Dim reductionFactor As Decimal = ImageUtilities.GetAllowedBitmapSizeReductionFactor(myWidth, myHeight)
                myWidth = Convert.ToInt32(myWidth * reductionFactor)
                myHeight = Convert.ToInt32(myHeight * reductionFactor)
                myHorizontalResolution *= reductionFactor
                myVerticalResolution *= reductionFactor
            End If

            Dim tempimgsize As New Rectangle(0, 0, myWidth, myHeight)

            myMetaFileBitmap = New Bitmap(myWidth, myHeight)
            myMetaFileBitmap.SetResolution(Convert.ToSingle(myHorizontalResolution), Convert.ToSingle(myVerticalResolution))
            editGraphics = Graphics.FromImage(myMetaFileBitmap)
            editGraphics.Clear(Color.White)

            Try
                ' Drawing into a rectangle of the reduced size scales the metafile's content to
                ' fit the bitmap.
                editGraphics.DrawImage(tempMetaFile, tempimgsize)
            Catch ex As ExternalException
                Return Nothing
            End Try

            ' The clone is taken before Finally disposes the Graphics object, the rendered bitmap
            ' and the cloned metafile.
            Return ImageUtilities.GetClonedImage(myMetaFileBitmap)

        Finally

            If Not editGraphics Is Nothing Then
                editGraphics.Dispose()
                editGraphics = Nothing
            End If

            If Not myMetaFileBitmap Is Nothing Then
                myMetaFileBitmap.Dispose()
            End If

            If Not tempMetaFile Is Nothing Then
                tempMetaFile.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Fallback for metafiles that cannot be rendered directly. It decodes the file as an image and
    ''' scales it to fit 800 by 800, returning the error resource image on failure.
    ''' </summary>
    Private Function GetMetaFileThumbnailImageFromFile(ByVal filePath As String) As System.Drawing.Image

        Dim thumbnailMetaFile As System.Drawing.Image = Nothing
        Dim tempImage As System.Drawing.Image = Nothing

        Try
            tempImage = GetImageFromFile(filePath)

            If tempImage Is Nothing Then
                Return My.Resources.ImageError
            End If

            Dim originalWidth As Integer = tempImage.Width
            Dim originalHeight As Integer = tempImage.Height
            Dim thumbnailWidth As Integer = 800
            Dim thumbnailHeight As Integer = 800
            ' Unlike GetThumbnailImage, this scale can exceed 1, so a 400 by 200 image gets min(2,
            ' 4) = 2 and becomes 800 by 400.
            Dim scaleFactor As Double = Math.Min(thumbnailWidth / originalWidth, thumbnailHeight / originalHeight)
            Dim scaledWidth As Integer = CInt(scaleFactor * originalWidth)
            Dim scaledHeight As Integer = CInt(scaleFactor * originalHeight)

            Try
                thumbnailMetaFile = tempImage.GetThumbnailImage(scaledWidth, scaledHeight, m_dummyCallBack,
                                                                IntPtr.Zero)

            Catch ex As AccessViolationException
                Return My.Resources.ImageError
            Catch ex As OutOfMemoryException
                Return My.Resources.ImageError

            End Try
            Return ImageUtilities.GetClonedImage(thumbnailMetaFile)

        Finally

            If Not tempImage Is Nothing Then
                tempImage.Dispose()
                tempImage = Nothing
            End If

            If Not thumbnailMetaFile Is Nothing Then
                thumbnailMetaFile.Dispose()
                thumbnailMetaFile = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Central import step for every source. It validates the image, clamps its resolution to
    ''' between 96 and the default, and clones it. It then shrinks it to fit m_defaultImageSize,
    ''' stores it as ModifiedOriginalImage and loads it into both editors. Intermediate images are
    ''' disposed along the way, but the caller's image is never disposed.
    ''' </summary>
    Private Sub ProcessImage(ByVal myImage As System.Drawing.Image)

        Dim sourceImage As System.Drawing.Image = myImage
        'Validate the image and replace with the error image if necessary
        If Not ImageUtilities.IsImageValid(myImage) Then
            myImage = My.Resources.ImageError
        End If

        'Check and correct low resolution if necessary. This should run once on the imported metafile.
        Dim minHorizontal As Integer = 96
        Dim minVertical As Integer = 96

        ' Each replacement disposes the image it supersedes, unless that image is the caller's or
        ' the helper returned the same object.
        If myImage.HorizontalResolution < minHorizontal OrElse myImage.VerticalResolution < minVertical Then
            Dim increasedImage As System.Drawing.Image = ImageUtilities.IncreaseResolution(myImage)
            If myImage IsNot sourceImage AndAlso myImage IsNot increasedImage Then myImage.Dispose()
            myImage = increasedImage
        End If

        Dim defaultRes As Integer = ImageUtilities.GetDefaultResolution()

        If (myImage.HorizontalResolution > defaultRes) OrElse (myImage.VerticalResolution > defaultRes) Then
            Dim decreasedImage As System.Drawing.Image = ImageUtilities.DecreaseResolution(myImage, defaultRes)
            If myImage IsNot sourceImage AndAlso myImage IsNot decreasedImage Then myImage.Dispose()
            myImage = decreasedImage
        End If


        Dim tempImage As System.Drawing.Image = ImageUtilities.GetClonedImage(myImage)
        If myImage IsNot sourceImage Then myImage.Dispose()

        'Check and correct the image size if necessary.
        Dim tempImageWidth As Integer = ImageUtilities.GetImageWidthWithResolution(tempImage)
        Dim tempImageHeight As Integer = ImageUtilities.GetImageHeightWithResolution(tempImage)

        ' The limit applies to the resolution-adjusted size from ImageUtilities, not the raw pixel
        ' count. With a limit of 800, 1600 by 1200 becomes 800 by 600. A 1000 by 2000 image keeps
        ' its width on the first test, then the height test turns it into 400 by 800.
        If (tempImageWidth > m_defaultImageSize) OrElse (tempImageHeight > m_defaultImageSize) Then

            If tempImageWidth > m_defaultImageSize Then
                tempImageHeight = CInt((m_defaultImageSize / tempImageWidth) * tempImageHeight)
                tempImageWidth = m_defaultImageSize
            End If

            If tempImageHeight > m_defaultImageSize Then
                tempImageWidth = CInt((m_defaultImageSize / tempImageHeight) * tempImageWidth)
                tempImageHeight = m_defaultImageSize
            End If
            ' Maps the fitted size back to pixels by applying the same ratio to the bitmap's real
            ' pixel width. The height is converted by an ImageUtilities helper.
            Dim resizedWidth As Integer = CInt(tempImage.Width * (tempImageWidth / ImageUtilities.GetImageWidthWithResolution(tempImage)))
            Dim resizedHeight As Integer = ImageUtilities.GetResizedImageHeightWithoutResolution(tempImage, tempImageHeight)
            Me.ModifiedOriginalImage = ImageUtilities.ScaleImage(tempImage, resizedWidth, resizedHeight, True)

        Else
            Me.ModifiedOriginalImage = ImageUtilities.GetClonedImage(tempImage)
        End If
        tempImage.Dispose()

        ' Collecting after the load, with short event pauses before and after, frees the large
        ' intermediate bitmaps from the import promptly.
        LoadImageInEditor(Me.ModifiedOriginalImage)
        Me.EnableDisableButtonElements()
        Utilities.PauseForEvents(100)
        GC.Collect()
        Utilities.PauseForEvents(100)

    End Sub

    ''' <summary>
    ''' Copies the visible editor's preview bitmap to the clipboard, then clears both editors and
    ''' ModifiedOriginalImage.
    ''' </summary>
    Private Sub CutImage()

        If Not Me.RadImageEditor1.CurrentBitmap Is Nothing Then
            CopyImageToClipboard()
            DeleteImage()
        End If

        Me.EnableDisableButtonElements()

    End Sub

    ''' <summary>
    ''' The clipboard receives the visible editor's bitmap, which is the preview rather than the
    ''' full-size shadow bitmap.
    ''' </summary>
    Private Sub CopyImageToClipboard()

        If Not Me.RadImageEditor1.CurrentBitmap Is Nothing Then
            System.Windows.Forms.Clipboard.SetImage(Me.RadImageEditor1.CurrentBitmap)
        End If

        Me.EnableDisableButtonElements()

    End Sub

    Private Sub DeleteImage()

        ' Both editors are cleared. ModifiedOriginalImage becomes Nothing, so OK after a delete
        ' returns Nothing.
        Me.RadImageEditor1.CurrentBitmap = Nothing
        Me.ShadowImageEditor.CurrentBitmap = Nothing
        Me.RadImageEditor1.Refresh()
        Me.ModifiedOriginalImage = Nothing
        Me.EnableDisableButtonElements()

    End Sub

    ''' <summary>
    ''' Indexes 0 to 4 match the Options dialog's radio buttons in order. Any other value leaves the
    ''' current background in place.
    ''' </summary>
    Private Sub SetEditorBackgroundImage(backgroundImage As Integer)

        Select Case backgroundImage
            Case 0
                RadImageEditor1.ImageEditorElement.CanvasElement.BackgroundImage = My.Resources.ImageEditorBackgroundLightGrey
            Case 1
                RadImageEditor1.ImageEditorElement.CanvasElement.BackgroundImage = My.Resources.ImageEditorBackgroundDarkGrey
            Case 2
                RadImageEditor1.ImageEditorElement.CanvasElement.BackgroundImage = My.Resources.ImageEditorBackgroundGreen
            Case 3
                RadImageEditor1.ImageEditorElement.CanvasElement.BackgroundImage = My.Resources.ImageEditorBackgroundLavender
            Case 4
                RadImageEditor1.ImageEditorElement.CanvasElement.BackgroundImage = My.Resources.ImageEditorBackgroundRose
        End Select

    End Sub

    ''' <summary>
    ''' Starts the progress dialog for a new operation.
    ''' </summary>
    ''' <param name="text">The text to be displayed on the progress dialog</param>
    Public Sub ProgressStart(ByVal text As String)

        ' Only one progress dialog exists at a time; a call while one is open is ignored. The new
        ' dialog is centred over this form. For a form at left 100 and 800 wide, a 300-wide dialog
        ' is placed at 100 + 400 - 150 = 350.
        If MyProgress Is Nothing Then
            m_progressIsCanceled = False
            MyProgress = New FormProgress2(text)
            MyProgress.Owner = Me
            MyProgress.Left = Me.Left + (Me.Width \ 2) - (MyProgress.Width \ 2)
            MyProgress.Top = Me.Top + (Me.Height \ 2) - (MyProgress.Height \ 2)
            MyProgress.Show()
            MyProgress.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Runs on every close, including the one started by ProgressClose, so the cancel flag is
    ''' always set afterwards. Clearing MyProgress lets the next ProgressStart create a fresh
    ''' dialog.
    ''' </summary>
    Private Sub MyProgress_Closed(sender As Object, e As EventArgs) Handles MyProgress.Closed

        m_progressIsCanceled = True

        Try

            If Not MyProgress.IsDisposed Then
                MyProgress.Dispose()
            End If

        Catch ex As NullReferenceException

        End Try

        Try

            If Not MyProgress Is Nothing Then
                MyProgress = Nothing
            End If

        Catch ex As NullReferenceException

        End Try

    End Sub

    ''' <summary>
    ''' Calls Finish and then Close. Close raises Closed, which disposes the dialog and sets
    ''' MyProgress to Nothing.
    ''' </summary>
    Public Sub ProgressClose()

        If Not MyProgress Is Nothing Then

            If Not MyProgress.IsDisposed Then

                Try
                    MyProgress.Finish()
                Catch ex As NullReferenceException

                End Try

                Try
                    MyProgress.Close()
                Catch ex As NullReferenceException

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' The same request twice in a row does nothing. Otherwise it enables or disables windows
    ''' through the Win32 handle, working four levels deep: top-level controls and three levels of
    ''' children, each child before its parent. Controls nested more deeply are not visited.
    ''' </summary>
    Public Sub LockForm(ByVal lock As Boolean)

        'If the input request matches the existing state, ignore the request.
        If lock AndAlso m_formIsLocked Then
            Return
        ElseIf (Not lock) AndAlso (Not m_formIsLocked) Then
            Return
        End If

        Dim mode As Boolean

        If lock Then
            mode = False
            m_formIsLocked = True
        Else
            mode = True
            m_formIsLocked = False
        End If

        For Each baseControl As Control In Me.Controls

            For Each sub1Control As Control In baseControl.Controls

                For Each sub2Control As Control In sub1Control.Controls
                    For Each sub3Control As Control In sub2Control.Controls
                        EnableInput(sub3Control, mode)
                    Next
                    EnableInput(sub2Control, mode)
                Next

                EnableInput(sub1Control, mode)

            Next

            EnableInput(baseControl, mode)

        Next

    End Sub

    ''' <summary>
    ''' Reading Handle creates the window handle if it does not exist yet. EnableWindow changes the
    ''' native window state directly rather than going through the control's Enabled property.
    ''' </summary>
    Public Sub EnableInput(ByVal control As Control, ByVal enabled As Boolean)

        Dim controlHandle As System.IntPtr = CType(control.Handle.ToInt32(), IntPtr)
        NativeMethods.EnableWindow(controlHandle, enabled)

    End Sub

    Private Sub FormPictureEditor_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "PictureEditor.htm")
    End Sub

    ''' <summary>
    ''' Cancelling stops the title-bar help button from entering the question-mark cursor mode and
    ''' opens the help topic directly instead.
    ''' </summary>
    Private Sub FormPictureEditor_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        e.Cancel = True
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "PictureEditor.htm")
    End Sub

    Private Sub RadSplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles RadSplitContainer1.SplitterMoved
        Dim x As Integer = 0
        Dim sz As Single = RadSplitContainer1.SizeInfo.RelativeRatio.Width
        Dim sz1 As Single = SplitPanel1.SizeInfo.RelativeRatio.Width
        Dim sz2 As Single = SplitPanel2.SizeInfo.RelativeRatio.Width

    End Sub

    Private Sub SplitPanel1_SizeChanged(sender As Object, e As EventArgs) Handles SplitPanel1.SizeChanged
        Dim x As Integer = 0
        Dim sz1 As Single = SplitPanel1.SizeInfo.RelativeRatio.Width

    End Sub

    Private Sub SplitPanel2_SizeChanged(sender As Object, e As EventArgs) Handles SplitPanel2.SizeChanged
        Dim x As Integer = 0
        Dim sz2 As Single = SplitPanel2.SizeInfo.RelativeRatio.Width

    End Sub

    ''' <summary>
    ''' Updates the size labels on every paint so they follow each edit. The preview's pixel width
    ''' and height are passed to the inch and centimetre helpers. The unit word is singular only
    ''' when the formatted inch text is exactly 1.
    ''' </summary>
    Private Sub RadImageEditor1_Paint(sender As Object, e As PaintEventArgs) Handles RadImageEditor1.Paint

        If Not RadImageEditor1.CurrentBitmap Is Nothing Then
            Dim imageWidth1 As Integer = RadImageEditor1.CurrentBitmap.Size.Width
            Dim imageHeight1 As Integer = RadImageEditor1.CurrentBitmap.Size.Height

            Dim imageWidth2 As Integer = Utilities.HundredthsOfInchToTenthsOfInch(imageWidth1)
            Dim imageHeight2 As Integer = Utilities.HundredthsOfInchToTenthsOfInch(imageHeight1)
            Dim imageWidthText As String = Utilities.FractionToLowestTermString(imageWidth2, 10)
            Dim imageHeightText As String = Utilities.FractionToLowestTermString(imageHeight2, 10)

            Dim imageWCM As String = Utilities.HundredthsOfInchToCM(imageWidth1)
            Dim imageHCM As String = Utilities.HundredthsOfInchToCM(imageHeight1)

            Dim inchWords1 As String = String.Empty
            If imageWidthText.Trim = "1" Then
                inchWords1 = " inch"
            Else
                inchWords1 = " inches"
            End If
            Dim inchWords2 As String = String.Empty
            If imageHeightText.Trim = "1" Then
                inchWords2 = " inch"
            Else
                inchWords2 = " inches"
            End If

            RadLabelElementWidth.Text = "Image width: " & imageWidth1 & " (" & imageWidthText & inchWords1 & ") (" & imageWCM & " cm)"
            RadLabelElementHeight.Text = "Image height: " & imageHeight1 & " (" & imageHeightText & inchWords2 & ") (" & imageHCM & " cm)"
        Else
            RadLabelElementWidth.Text = "Image width: 0"
            RadLabelElementHeight.Text = "Image height: 0"


        End If
    End Sub

End Class
End Namespace
