Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' The forms and drop-downs whose designers read their own resources: each is made as the grid and
''' the Document menu make it.
''' </summary>
Public Class FormResourcesTests

    <Fact>
    Public Sub EachFormWithResourcesIsMade()
        Dim workspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        Dim makers As New List(Of Func(Of Control)) From {
            Function() New Algebra.PatternsEditor(New TCollection(Of Algebra.PatternItem), ""),
            Function() New Algebra.EquationsIPatternsEditor(New TCollection(Of Algebra.PatternItem), ""),
            Function() New ConsumerMath.CompoundInterestTemplateEditor(New TCollection(Of WordProblems.WordProblemTemplate), ""),
            Function() New DesignElements.FormEpigraphs()}
        For Each make In makers
            Using made = make()
                Assert.True(made.Controls.Count > 0)
            End Using
        Next
    End Sub

End Class
