Imports System.Reflection
Imports ZallaLor.MathResourceStudio7

''' <summary>
''' The main window: Ctrl+wheel at the zoom's ends; a missing file in File > Recent
''' Documents; the colour Answer Key Color shows again;
''' the symbols of the status bar above the page.
''' </summary>
Public Class MainWindowTests
    Inherits DialogAnsweringTests

    ''' <summary>
    ''' Calls the protected `On...` method of `Control` named by `onEvent`, so the control's
    ''' handlers run as if the event had fired. A name that matches no such method makes `GetMethod`
    ''' return Nothing.
    ''' </summary>
    Private Shared Sub Raise(target As Control, onEvent As String, e As EventArgs)
        GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Wheeling up with Ctrl held at 400% zoom must leave both the document's zoom and the saved
    ''' setting at 400.
    ''' </summary>
    <Fact>
    Public Sub CtrlWheelUpAt400KeepsTheZoomAndItsSettingAt400()
        Workspace.Show()
        Dim document = NewDocumentWithBasicAddition()
        Application.DoEvents()
        ' The slider's value is kept so the Finally block can put it back.
        Dim zoom = Workspace.SliderItemZoom.Value
        Workspace.SliderItemZoom.Value = 400
        Try
            ' The Ctrl state is set on the workspace directly, so the wheel handler treats the
            ' scroll as zoom without any key event.
            Workspace.CtrlIsDown = True
            ' A delta of 120 is one notch up.
            Raise(document.PanelDocumentViewDocumentBase, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))

            Assert.Equal(400, document.Zoom)
            Assert.Equal(400, Workspace.AppSettings.DocumentZoom)
        Finally
            ' The next tests' documents open at the setting's zoom: 400% pages would fill the memory.
            Workspace.CtrlIsDown = False
            Workspace.SliderItemZoom.Value = zoom
        End Try
    End Sub

    <Fact>
    Public Sub AMissingFileLeavesTheRecentDocumentsMenu()
        ' The file at this path is never created, so the recent list holds a document that does
        ' not exist.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        RecentDocumentUtilities.AddToRecentDocuments(path)

        ' Opening and closing the File menu lets the window rebuild its Recent Documents items
        ' before the assertion looks at them.
        Workspace.MenuFile.ShowDropDown()
        Workspace.MenuFile.HideDropDown()

        Assert.DoesNotContain(Workspace.MenuItemRecent.DropDownItems.Cast(Of ToolStripItem)(), Function(item) item.Text = path)
    End Sub

    ''' <summary>
    ''' The first dialog chooses blue. The second is cancelled and only reports the colour the
    ''' picker opened with.
    ''' </summary>
    <Fact>
    Public Sub AnswerKeyColorReopensWithTheColourChosen()
        NewDocumentWithBasicAddition()
        Answer("FormColorDialog", Sub(f)
                                      DirectCast(f, FormColorDialog).ColorPickerButton1.SelectedColor = Color.Blue
                                      f.DialogResult = DialogResult.OK
                                  End Sub)
        Workspace.MenuItemKeyColor.PerformClick()

        Dim shown As Color
        Answer("FormColorDialog", Sub(f)
                                      shown = DirectCast(f, FormColorDialog).ColorPickerButton1.SelectedColor
                                      f.DialogResult = DialogResult.Cancel
                                  End Sub)
        Workspace.MenuItemKeyColor.PerformClick()

        ' The colours are compared by ARGB value, because `Color` equality also compares how a
        ' colour was made, not only its value.
        Assert.Equal(Color.Blue.ToArgb(), shown.ToArgb())
    End Sub

    <Fact>
    Public Sub TheStatusBarShowsItsButtonsSymbolsInPlaceOfTheirTexts()
        Workspace.Show()
        Dim document = NewDocumentWithBasicAddition()
        Application.DoEvents()

        ' The texts of all items on every `ToolStrip` under the document are joined into one
        ' string.
        Dim shown = String.Join(" ", AllControls(document).OfType(Of ToolStrip)().SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Select(Function(item) item.Text))

        Assert.DoesNotContain("ButtonItem", shown)
        ' Only characters at or above `&HF000`, in the private use area, are kept, and they must
        ' come in exactly this order.
        Assert.Equal(ChrW(&HF106) & ChrW(&HF106) & ChrW(&HF107), New String(shown.Where(Function(c) c >= ChrW(&HF000)).ToArray()))
    End Sub

End Class
