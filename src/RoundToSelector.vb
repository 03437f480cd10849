' A dialog that lists pattern item values as check boxes, each pre-checked from its item's Active
' flag. It will not close with OK unless at least one box is checked.
Imports System.Windows.Forms

Public Class RoundToSelector
    Public Sub New(ByVal items As MyCollections.TCollection(Of Algebra.PatternItem))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim tempFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message box font face and style but fixes the size at 9.
        Me.Font = New Font(tempFont.Name, 9, tempFont.Style)

        For Each item As Algebra.PatternItem In items
            checkList.Items.Add(item.Value, item.Active)
        Next
    End Sub

    Private Sub PolygonSelector_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK result is validated. Any other result closes the dialog without the check.
        If DialogResult = DialogResult.OK Then
            Dim mySelectionFound As Boolean
            For i = 0 To checkList.Items.Count - 1
                If checkList.GetItemCheckState(i) = CheckState.Checked Then
                    mySelectionFound = True
                    Exit For
                End If
            Next
            If Not mySelectionFound Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                ' Cancelling the close keeps the dialog open, so the user can pick an item.
                e.Cancel = True
            End If
        End If
    End Sub

End Class
