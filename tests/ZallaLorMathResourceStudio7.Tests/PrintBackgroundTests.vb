Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Document > Background... on the printable area, as the page view draws it and the printer
''' prints it (the PDF printer prints to the sheet's edges).
''' </summary>
Public Class PrintBackgroundTests
    Inherits DialogAnsweringTests

    Private Shared Function CornerInked(document As UDocumentView) As Boolean
        Dim page As Page = document.DocumentPages.Pages(0)
        Using picture As New Bitmap(page.PageWidth, page.PageHeight), graphics As Graphics = Graphics.FromImage(picture)
            graphics.Clear(Color.White)
            page.Draw(graphics, 0, 0, 1.0F, False, True, 1)
            Return picture.GetPixel(5, 5).GetBrightness() < 0.5
        End Using
    End Function

    <Fact>
    Public Sub BackgroundOnThePrintableAreaReachesTheSheetsCornerAlsoAfterThePrinterIsChosenAgain()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        Dim background = document.DocumentData.Properties.MyBackgroundProperties
        background.MyBackgroundImage = New Bitmap(200, 200)
        Using graphics As Graphics = Graphics.FromImage(background.MyBackgroundImage)
            graphics.Clear(Color.Black)
        End Using
        background.Visible = True
        background.Stretch = 1
        document.RefreshNoElementsAndBuild()
        Assert.True(CornerInked(document), "new document")

        ' File > Print..., the printer chosen again in the print dialog, then Cancel.
        Answer("FormPrintDialog", Sub(dialog)
                                      Dim printers = dialog.Controls.OfType(Of ComboBox)().First()
                                      printers.SelectedIndex = -1
                                      printers.SelectedIndex = 0
                                      dialog.CancelButton.PerformClick()
                                  End Sub)
        document.Print()
        Assert.True(CornerInked(document), "printer chosen again")
    End Sub

End Class
