Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Load Design Group's options grid, Quick Print after an even-pages print, the epigraph editor's
''' grid on the printer and the print dialog's labels.
''' </summary>
Public Class DocumentPrintFollowUpTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub LoadDesignGroupShowsTheLoadedSectionInTheGrid()
        Dim document = NewDocumentWithBasicAddition()
        Dim name = Guid.NewGuid().ToString("N")
        Answer("FormAddDesignObject", Sub(f)
                                          DirectCast(f, FormAddDesignObject).TextBoxName.Text = name
                                          f.DialogResult = DialogResult.OK
                                      End Sub)
        Assert.True(document.SaveDesignGroup())
        document.AddExerciseSetElement("Basic Subtraction", True, True)

        Assert.True(document.LoadDesignGroup(FileUtilities.AcquireZallaLornologiesDocumentsFolder() & "\Design Objects\" & name & ".dsg"))
        Dim loaded = document.AcquireActiveDataSection()
        Assert.Same(loaded, document.MyPropertyGrid1.CurrentObject)
        Assert.Equal("Section 2 (One Column)", loaded.Key)
    End Sub

End Class
