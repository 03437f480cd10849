''' <summary>
''' A dialog that sets its font to 9 points in the system message-box font family, selects all of
''' TextBox1's text when activated, and on closing with OK cancels the close whenever IsValidEdit
''' returns False.
''' </summary>
Public Class MeanMedianModeEditor
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        Dim messageFont As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(messageFont.Name, 9, messageFont.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress

    End Sub

    Private Shared Function IsValidEdit() As Boolean
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
