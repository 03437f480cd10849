' Telerik image editor dialog factory that builds each dialog through the base factory and, for
' the resize dialog only, ticks its aspect-ratio check box before returning it.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.ImageEditor.Dialogs
Public Class MyImageEditorDialogFactory
    Inherits ImageEditorDialogFactory

    Public Overrides Function CreateDialog(ByVal type As Type, ByVal imageEditorElement As RadImageEditorElement) As ImageEditorBaseDialog
        Dim dialog As ImageEditorBaseDialog = MyBase.CreateDialog(type, imageEditorElement)
        If TypeOf dialog Is ResizeDialog Then
            ' Relies on the dialog's first child control containing a check box with exactly this
            ' name.
            Dim radCheckBox As RadCheckBox = (DirectCast(DirectCast(dialog.Controls(0).Controls("radCheckBoxAspectRation"), RadCheckBox), RadCheckBox))
            radCheckBox.Checked = True
        End If

        Return dialog
    End Function
End Class
