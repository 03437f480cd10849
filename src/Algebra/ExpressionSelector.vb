' Shows a pattern collection in a two-column grid, with an editable check column for each item's
' Active flag and a read-only column for its Value. The constructor adds one row per pattern in
' collection order. The two checkboxes set the check column for all rows or for selected rows.
' Only the OK handler writes check states back, matching rows to patterns by position.
Imports ZallaLor.MathResourceStudio7.Algebra
Imports ZallaLor.MathResourceStudio7.Plugins

Namespace Algebra
Public Class ExpressionSelector
    Public Sub New(ByVal patterns As MyCollections.TCollection(Of PatternItem))
        ' This call is required by the designer.
        InitializeComponent()
        ' The face and style come from the system message-box font, but the sizes are fixed: 9 for
        ' the form and 9.75 for the grid.
        Dim originalFont = SystemFonts.MessageBoxFont
        Font = New Font(originalFont.Name, 9, originalFont.Style)
        DataGridView.Font = New Font(originalFont.Name, 9.75, originalFont.Style)
        BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter
        Me.Patterns = patterns
        'Add patterns to the inventory grid
        For index = 0 To patterns.Count - 1
            ' Rows are added in pattern order, so row index equals pattern index. ButtonOk_Click
            ' depends on this.
            DataGridView.Rows.Add()
            DataGridView.Rows(index).Cells(0).Value = patterns(index).Active
            DataGridView.Rows(index).Cells(1).Value = patterns(index).Value
        Next
        DataGridView.Columns(1).ReadOnly = True
        DataGridView.Columns(0).ReadOnly = False
    End Sub

    Dim _patterns As New MyCollections.TCollection(Of PatternItem)

    Public Property Patterns As MyCollections.TCollection(Of PatternItem)
        Get
            Return _patterns
        End Get
        Set(value As MyCollections.TCollection(Of PatternItem))
            _patterns = value
        End Set
    End Property

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Dim index As Integer
        For Each row As DataGridViewRow In DataGridView.Rows
            Try
                ' Continue For skips the increment at the end, but the new row comes last, so
                ' earlier positions stay aligned.
                If row.IsNewRow Then Continue For
                ' A row whose cell is Nothing still advances index, and its pattern keeps its
                ' current Active value.
                If Not row.Cells(0).Value Is Nothing Then
                    Patterns(index).Active = CBool(row.Cells(0).Value)
                End If
            Catch ex As NullReferenceException
            End Try
            index += 1
        Next
    End Sub

    Private Sub CheckBoxActivateAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxActivateAll.CheckedChanged
        Dim value = CheckBoxActivateAll.Checked
        For Each r As DataGridViewRow In DataGridView.Rows
            ' This only changes grid cells. The patterns change only when OK is clicked.
            r.Cells(0).Value = value
        Next
    End Sub
    Private Sub CheckBoxActivateSelected_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxActivateSelected.CheckedChanged
        Dim value = CheckBoxActivateSelected.Checked
        For Each r As DataGridViewRow In DataGridView.SelectedRows
            r.Cells(0).Value = value
        Next
    End Sub
End Class
End Namespace
