' Dialog for switching problems on or off through a grid, using the collection passed to the
' constructor. The constructor fills one row per problem: an editable checkbox in column 0 and the
' read-only value in column 1. The two "activate" checkboxes set column 0 for all rows or for the
' selected rows. Only the OK click writes the checkbox states back into the problems, matching
' grid rows to list items by position.
Namespace Algebra
Public Class ProblemSelector
    Private ReadOnly _problems As MyCollections.TCollection(Of NumberProblem)
    Public ReadOnly Property Problems As MyCollections.TCollection(Of NumberProblem)
        Get
            Return _problems
        End Get
    End Property

    Public Sub New(problems As MyCollections.TCollection(Of NumberProblem))
        InitializeComponent()

        Dim winFont = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(winFont.Name, 9, winFont.Style)
        DataGridView.Font = New Drawing.Font(winFont.Name, 9.75, winFont.Style)
        Me.BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter

        _problems = problems

        ' Populate the table 

        For n = 0 To problems.Count - 1
            ' Rows.Add appends, so row n lines up with problems(n) as long as the grid starts
            ' empty.
            DataGridView.Rows.Add()
            DataGridView.Rows(n).Cells(0).Value = problems(n).Active
            DataGridView.Rows(n).Cells(1).Value = problems(n).Value
        Next

        DataGridView.Columns(1).ReadOnly = True
        DataGridView.Columns(0).ReadOnly = False
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' Counts data rows so each one maps to the problem at the same position. It advances even
        ' after a caught exception, so later rows keep that mapping.
        Dim index As Integer
        For Each row As DataGridViewRow In DataGridView.Rows
            Try

                ' Skips the grid's placeholder row for new entries, which has no matching problem.
                If row.IsNewRow Then Continue For
                If row.Cells(0).Value IsNot Nothing Then
                    ' The cell holds an Object, which is implicitly converted to Boolean here.
                    Problems(index).Active = row.Cells(0).Value
                End If

            Catch ex As NullReferenceException

            End Try

            index += 1
        Next
    End Sub

    Private Sub CheckBoxActivateAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxActivateAll.CheckedChanged
        Dim value = CheckBoxActivateAll.Checked
        For Each row As DataGridViewRow In DataGridView.Rows
            row.Cells(0).Value = value
        Next
    End Sub


    Private Sub CheckBoxActivateSelected_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxActivateSelected.CheckedChanged
        Dim value = CheckBoxActivateSelected.Checked
        For Each row As DataGridViewRow In DataGridView.SelectedRows
            row.Cells(0).Value = value
        Next
    End Sub

End Class
End Namespace
