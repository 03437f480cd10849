Imports System.Drawing.Drawing2D
Imports Telerik.WinControls.UI

''' <summary>
''' The picture editor's preview. Its element repeats every operation, state save, undo and redo
''' as a Do... event, so FormPictureEditor can apply the same edit to the full-resolution shadow.
''' </summary>
Public Class MyRadImageEditor
    Inherits RadImageEditor

    ''' <summary>
    ''' The control builds its element through this override. Without it the plain base element
    ''' would be used and no Do event would ever be raised.
    ''' </summary>
    Protected Overrides Function CreateImageEditorElement() As RadImageEditorElement
        Return New MyRadImageEditorElement()
    End Function

End Class

''' <summary>
''' Each overridden operation calls the base method first and then raises its event with the same
''' arguments. A handler therefore runs after the preview has already changed, and it receives
''' values in the preview's own pixel coordinates.
''' </summary>
Public Class MyRadImageEditorElement
    Inherits RadImageEditorElement

    Public Event DoResize(width As Integer, height As Integer)
    Public Event DoResizeCanvas(width As Integer, height As Integer, imageAlignment As ContentAlignment, background As Color)
    Public Event DoCrop(cropRect As Rectangle)
    Public Event DoSetHue(hue As Integer)
    Public Event DoInvertColors()
    Public Event DoBlur(bias As Integer)
    Public Event DoRotateFlip(rotateFlipType As RotateFlipType)
    Public Event DoRoundCorners(cornerRadius As Integer, background As Color, borderThickness As Integer, borderColor As Color)
    Public Event DoSetContrastAndBrightness(contrast As Integer, brightness As Integer)
    Public Event DoSetSaturation(saturation As Integer)
    Public Event DoSharpen(strength As Double)
    Public Event DoDrawString(text As String, fontSize As Integer, foreColor As Color, x As Integer, y As Integer, angle As Integer)
    Public Event DoDrawShape(shape As GraphicsPath, fill As Color, stroke As Color, borderThickness As Integer, shapeType As ShapeType?)
    Public Event DoRedo()
    Public Event DoUndo()
    Public Event DoSaveState()
    Public Event DoOpenImage(fileName As String)
    Public Event DoSaveImage(fileName As String)

    ''' <summary>
    ''' This passes straight to SetNewBitmap and raises no event, so a bitmap set here is not
    ''' repeated on anything else. disposeOldState is passed through unchanged.
    ''' </summary>
    Public Sub SetOriginalBitmap(ByVal value As Bitmap, ByVal disposeOldState As Boolean)
        SetNewBitmap(value, disposeOldState)
    End Sub

    Public Overrides Sub Resize(width As Integer, height As Integer)
        MyBase.Resize(width, height)
        RaiseEvent DoResize(width, height)
    End Sub

    Public Overrides Sub ResizeCanvas(width As Integer, height As Integer, imageAlignment As ContentAlignment, background As Color)
        MyBase.ResizeCanvas(width, height, imageAlignment, background)
        RaiseEvent DoResizeCanvas(width, height, imageAlignment, background)
    End Sub

    Public Overrides Sub Crop(rect As Rectangle)
        MyBase.Crop(rect)
        RaiseEvent DoCrop(rect)
    End Sub

    Public Overrides Sub SetHue(hue As Integer)
        MyBase.SetHue(hue)
        RaiseEvent DoSetHue(hue)
    End Sub

    Public Overrides Sub InvertColors()
        MyBase.InvertColors()
        RaiseEvent DoInvertColors()
    End Sub

    Public Overrides Sub Blur(bias As Integer)
        MyBase.Blur(bias)
        RaiseEvent DoBlur(bias)
    End Sub

    Public Overrides Sub RotateFlip(rotateFlipType As RotateFlipType)
        MyBase.RotateFlip(rotateFlipType)
        RaiseEvent DoRotateFlip(rotateFlipType)
    End Sub

    Public Overrides Sub RoundCorners(cornerRadius As Integer, background As Color, borderThickness As Integer, borderColor As Color)
        MyBase.RoundCorners(cornerRadius, background, borderThickness, borderColor)
        RaiseEvent DoRoundCorners(cornerRadius, background, borderThickness, borderColor)
    End Sub

    Public Overrides Sub SetContrastAndBrightness(contrast As Integer, brightness As Integer)
        MyBase.SetContrastAndBrightness(contrast, brightness)
        RaiseEvent DoSetContrastAndBrightness(contrast, brightness)
    End Sub

    Public Overrides Sub SetSaturation(saturation As Integer)
        MyBase.SetSaturation(saturation)
        RaiseEvent DoSetSaturation(saturation)
    End Sub

    Public Overrides Sub Sharpen(strength As Double)
        MyBase.Sharpen(strength)
        RaiseEvent DoSharpen(strength)
    End Sub

    Public Overrides Sub DrawString(text As String, fontSize As Integer, foreColor As Color, x As Integer, y As Integer, angle As Integer)
        MyBase.DrawString(text, fontSize, foreColor, x, y, angle)
        RaiseEvent DoDrawString(text, fontSize, foreColor, x, y, angle)
    End Sub

    ''' <summary>
    ''' The handler receives the same GraphicsPath object the base method drew, not a copy.
    ''' </summary>
    Public Overrides Sub DrawShape(shape As GraphicsPath, fill As Color, stroke As Color, borderThickness As Integer, shapeType As ShapeType?)
        MyBase.DrawShape(shape, fill, stroke, borderThickness, shapeType)
        RaiseEvent DoDrawShape(shape, fill, stroke, borderThickness, shapeType)
    End Sub

    ''' <summary>
    ''' Undo, redo and state saves are forwarded like edits. A handler that keeps its own history
    ''' stays in step only if it applies them in the order they are raised.
    ''' </summary>
    Public Overrides Sub Redo()
        MyBase.Redo()
        RaiseEvent DoRedo()
    End Sub

    Public Overrides Sub Undo()
        MyBase.Undo()
        RaiseEvent DoUndo()
    End Sub

    ''' <summary>
    ''' A saved state marks the point that a later Undo returns to, so the handler needs this event
    ''' to match each Undo it receives.
    ''' </summary>
    Public Overrides Sub SaveState()
        MyBase.SaveState()
        RaiseEvent DoSaveState()
    End Sub

    ''' <summary>
    ''' The form opens the file into both editors itself, through its own size and resolution rules.
    ''' </summary>
    Public Overrides Sub OpenImage(fileName As String)
        ' The base method is not called, so the preview loads nothing by itself. It changes only
        ' if a handler sets a bitmap, and with no handler attached nothing happens.
        RaiseEvent DoOpenImage(fileName)
    End Sub

    ''' <summary>
    ''' The form saves the full-resolution shadow, not this preview.
    ''' </summary>
    Public Overrides Sub SaveImage(fileName As String)
        ' The base method is not called, so the preview's own bitmap is never written to the file
        ' here.
        RaiseEvent DoSaveImage(fileName)
    End Sub

End Class
