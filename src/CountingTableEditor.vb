''' <summary>Edits the start, the step and the title of one counting table.</summary>
Public Class CountingTableEditor

    Public Sub New()
        InitializeComponent()
        Dim s As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(s.Name, 9, s.Style)
    End Sub

    ''' <summary>OK closes only with whole numbers in both number boxes.</summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then Return
        Dim value As Integer
        For Each box As System.Windows.Forms.TextBox In New System.Windows.Forms.TextBox() {TextBox1, TextBox2}
            If Not Integer.TryParse(box.Text.Trim, value) Then
                MsgBox("Not a valid number.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectAll()
                box.Focus()
                e.Cancel = True
                Return
            End If
        Next
    End Sub

End Class
