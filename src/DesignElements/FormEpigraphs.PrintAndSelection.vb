' Prints and previews the epigraph grid and ties the selection text box to the thesaurus and edit
' buttons. Print and PrintPreview each wrap DataGridView1 and FilePath in a PrintGrid whose
' PrintDocument1 feeds a dialog, and they dispose both when it closes.
Imports ZallaLor.MathResourceStudio7.MyControls

Namespace DesignElements
Partial Public Class FormEpigraphs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The print dialog's Document is set to the grid's PrintDocument1, so printer choices made in
    ''' the dialog apply to that document before Print runs.
    ''' </summary>
    Private Sub Print()
        Using printDialog1 As New PrintDialog()
            Using g As New PrintGrid(Me.DataGridView1, FilePath)
                printDialog1.Document = g.PrintDocument1
                If printDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' A Win32Exception raised while printing is caught and dropped, so the form
                    ' shows no error.
                    Try
                        g.PrintDocument1.Print()
                    Catch ex As System.ComponentModel.Win32Exception
                    End Try
                End If
            End Using
        End Using
    End Sub
    Private Sub PrintPreview()
        Using printPrevDialog1 As New PrintPreviewDialog()
            Using g As New PrintGrid(Me.DataGridView1, FilePath)
                ' The preview window is fixed at 600 by 460 and renders from the same
                ' PrintDocument1 that Print uses.
                printPrevDialog1.Height = 460
                printPrevDialog1.Width = 600
                printPrevDialog1.ShowIcon = False
                printPrevDialog1.Document = g.PrintDocument1
                printPrevDialog1.ShowDialog()
            End Using
        End Using
    End Sub
    Private Sub TextBoxSelection_Enter(sender As Object, e As EventArgs) Handles TextBoxSelection.Enter
        ' Points the shared Thesaurus1 at this box so that lookups act on its text.
        Thesaurus1.TextBoxBase = TextBoxSelection
        UpdateEditButtonsForSelection()
    End Sub
    Private Sub TextBoxSelection_Leave(sender As Object, e As EventArgs) Handles TextBoxSelection.Leave
        EnableEditMenu(False)
    End Sub
    Private Sub TextBoxSelection_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxSelection.KeyDown
        UpdateEditButtonsForSelection()
    End Sub
    Private Sub TextBoxSelection_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBoxSelection.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            UpdateEditButtonsForSelection()
        End If
    End Sub
    Private Sub TextBoxSelection_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TextBoxSelection.MouseDoubleClick
        UpdateEditButtonsForSelection()
    End Sub

    Private Sub TextBoxSelection_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSelection.TextChanged
    End Sub
    ''' <summary>
    ''' Falls back to the selected cells when no full row is selected; with neither, first keeps its
    ''' default of 0, so row 0 is returned.
    ''' </summary>
    Private Function GetFirstSelectedGridRowIndex() As Integer
        Dim selected As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
        Dim first As Integer
        If selected.Count > 0 Then
            first = selected(0).Index
        Else
            Dim cells As DataGridViewSelectedCellCollection = Me.DataGridView1.SelectedCells
            If cells.Count > 0 Then
                first = cells(0).RowIndex
            End If
        End If
        Return first
    End Function

End Class
End Namespace
