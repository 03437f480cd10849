''' <summary>
''' Dialog that lists polygon items as a checked list, showing each name and pre-checking it from
''' its Active flag, in the message-box font face at 9 points. When the user closes it with OK but
''' no item is checked, a warning appears and the close is cancelled, so OK only goes through with a
''' selection.
''' </summary>
Public Class PolygonSelector
    Public Sub New(ByVal polygonItems As MyCollections.TCollection(Of Geometry.PolygonItem))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ff As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(ff.Name, 9, ff.Style)
        For Each pi As Geometry.PolygonItem In polygonItems
            CheckListValues.Items.Add(pi.Name, pi.Active)
        Next
    End Sub

    Private Sub PolygonSelector_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            Dim atLeastOneItemIsChecked As Boolean
            For i As Integer = 0 To CheckListValues.Items.Count - 1
                If CheckListValues.GetItemCheckState(i) = CheckState.Checked Then
                    atLeastOneItemIsChecked = True
                    Exit For
                End If
            Next
            If Not atLeastOneItemIsChecked Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub
End Class
