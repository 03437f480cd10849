Public Class NumberPatternsEditor

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    ' Use the MessageBox font for this dialog
    Dim f As Drawing.Font = SystemFonts.MessageBoxFont
    ' Keeps the designer's 9 point size but takes the family and style of the system message box
    ' font.
    Me.Font = New Drawing.Font(f.Name, 9.0!, f.Style)
  End Sub

  ''' <summary>
  ''' Runs each time the dialog is activated, so the pattern text is selected again for overtyping.
  ''' </summary>
  Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    TextBox1.Focus()
    TextBox1.SelectionStart = 0
    TextBox1.SelectionLength = TextBox1.Text.Length
  End Sub

  Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
  End Sub

  Private Shared Function IsValidEdit() As Boolean
    Return True
  End Function

  Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If DialogResult = System.Windows.Forms.DialogResult.OK Then
      If IsValidEdit() = False Then
        e.Cancel = True
      End If
    End If

  End Sub

End Class
