' Drop-down editor that shows pattern items in a checked list and writes the checks back to their
' Active flags when OK is clicked. Items must be set and Setup called before it is shown.
Namespace Properties.Editors
Public Class EditorPatternsControl
    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    Friend Property Items As MyCollections.TCollection(Of Algebra.PatternItem)
    Public Sub New()
        InitializeComponent()
        Dim mbFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(mbFont.Name, 9, mbFont.Style)
    End Sub
    '
    Public Sub Setup()
        chklstPatterns.Items.Clear()
        For Each cItem In Items
            ' Items are added in collection order, so list index i matches Items.Item(i) when the
            ' checks are written back.
            chklstPatterns.Items.Add(cItem.Value, cItem.Active)
        Next
    End Sub
    '
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        For i As Integer = 0 To chklstPatterns.Items.Count - 1
            If chklstPatterns.GetItemCheckState(i) = CheckState.Checked Then
                Items.Item(i).Active = True
            ElseIf chklstPatterns.GetItemCheckState(i) = CheckState.Unchecked Then
                Items.Item(i).Active = False
            End If
        Next
        EditorService.CloseDropDown()
    End Sub
    '
End Class
End Namespace
