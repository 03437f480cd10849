Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>Document > Global Colors... as the main window opens it for the active document.</summary>
Public Class GlobalColorTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub TickingTextBlocksAndTitles_RecoloursThem()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        document.AddDesignElement("Text Block")
        ' The cast works only if the element just added is the active one when it is read, so each
        ' element is read right after it is added.
        Dim textBlock = DirectCast(ActiveElement(document), TextElement)
        document.AddDesignElement("Title")
        Dim title = DirectCast(ActiveElement(document), TitleElement)
        ' Both elements start as blue, so the assertions can show that OK in the dialog replaced
        ' this colour with the application's text block and title colours.
        textBlock.MyColor = Color.Blue
        title.MyColor = Color.Blue
        ' The handler ticks Change only in the rows for titles and text blocks, unticks every
        ' other row, and closes with OK, so only those two kinds of element are recoloured.
        Answer("FormGlobalColor", Sub(f)
                                      Dim rows = DirectCast(f, FormGlobalColor).MyRadGridView1.Rows
                                      For i = 0 To rows.Count - 1
                                          rows(i).Cells("columnChange").Value = {"Design Elements: Titles", "Design Elements: Text Blocks"}.Contains(CStr(rows(i).Cells("columnElement").Value))
                                      Next
                                      f.DialogResult = DialogResult.OK
                                  End Sub)
        document.EditGlobalColors()
        Assert.Equal(Workspace.AppSettings.MyDocumentColors.ColorTextBlocks, textBlock.MyColor)
        Assert.Equal(Workspace.AppSettings.MyDocumentColors.ColorTitles, title.MyColor)
    End Sub

    <Fact>
    Public Sub ChangeColumnTakesTheWidthTheDialogSets()
        Workspace.NewDocument()
        Dim width As Integer
        ' The width is read while the dialog is open, and the dialog is then cancelled, so the
        ' document is left unchanged.
        Answer("FormGlobalColor", Sub(f)
                                      width = DirectCast(f, FormGlobalColor).MyRadGridView1.Columns("columnChange").Width
                                      f.DialogResult = DialogResult.Cancel
                                  End Sub)
        Workspace.ActiveDocument.EditGlobalColors()
        Assert.Equal(110, width)
    End Sub

End Class
