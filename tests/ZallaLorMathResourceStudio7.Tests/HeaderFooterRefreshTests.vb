Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' A font edited through a grid row's "..." button shows at once: in the row, and in the
''' Header/Footer dialog's preview on the screen.
''' </summary>
Public Class HeaderFooterRefreshTests
    Inherits DialogAnsweringTests

    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>Selects the row and presses its "..." button; the font dialog is answered with 20 points. Returns the row's text.</summary>
    Private Function EditFontThroughTheRow(grid As PropertyGrid, parentLabel As String) As String
        Dim row = FindRow(FindRow(grid.FirstProperty, parentLabel).Children, "Font").Property
        GetType(PropertyGrid).GetMethod("SelectRow", Hidden).Invoke(grid, {row, False})
        Answer("FormFontDialog", Sub(dialog)
                                     DirectCast(dialog, FormFontDialog).MyFont = New Font("Arial", 20, FontStyle.Bold)
                                     dialog.DialogResult = DialogResult.OK
                                 End Sub)
        GetType(PropertyGrid).GetMethod("RaiseButtonClicked", Hidden).Invoke(grid, {row})
        Application.DoEvents()
        ' Where the program rebuilt the grid after the edit, the row is selected again.
        If GetType(PropertyGrid).GetProperty("InPlaceCtrl", Hidden).GetValue(grid) Is Nothing Then
            GetType(PropertyGrid).GetMethod("SelectRow", Hidden).Invoke(grid, {FindRow(FindRow(grid.FirstProperty, parentLabel).Children, "Font").Property, False})
        End If
        Return DirectCast(GetType(PropertyGrid).GetProperty("InPlaceCtrl", Hidden).GetValue(grid), Control).Controls.OfType(Of TextBox)().Single().Text
    End Function

    <Fact>
    Public Sub AnActivityFontRowShowsTheFontItsButtonChose()
        Dim document = NewDocumentWithBasicAddition()
        Assert.Equal("Arial, 20, Bold", EditFontThroughTheRow(document.MyPropertyGrid1, "Instructions"))
    End Sub

    <Fact>
    Public Sub TheHeaderDialogShowsTheEditedFontInItsRowAndItsPreview()
        Dim document = NewDocumentWithBasicAddition()
        Using dialog As New FormHeaderFooter()
            dialog.IsDocument = True
            dialog.LoadHeader(document.DocumentData.Properties.MyHeaderProperties, document.FilePath, document.FileName, document.DocumentData.Properties.SerialNumber, document.DocumentPages.Pages.Count, CStr(document.DocumentData.Properties.VersionNumber))
            dialog.Show()
            dialog.Activate()
            Assert.Equal("Arial, 20, Bold", EditFontThroughTheRow(dialog.MyPropertyGrid, "Fields"))
            dialog.PictureBox1.Refresh()
            Application.DoEvents()
            ' What the screen shows in the preview: the header's text and rule are dark.
            Dim dark As Integer
            Using shot As New Bitmap(dialog.PictureBox1.Width, dialog.PictureBox1.Height), g = Graphics.FromImage(shot)
                g.CopyFromScreen(dialog.PictureBox1.PointToScreen(Point.Empty), Point.Empty, shot.Size)
                For x = 0 To shot.Width - 1
                    For y = 0 To shot.Height - 1
                        If shot.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
                    Next
                Next
            End Using
            Assert.True(dark > 100, "dark pixels in the preview: " & dark)
        End Using
    End Sub

End Class
