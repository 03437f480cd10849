Namespace Probability
Public Class SpinnerEditor

#Region "Initialization"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set the font from the default.
        Dim messageFont As Font = SystemFonts.MessageBoxFont()
        ' Replaces the designer's Segoe UI font with the system message box font's name and style
        ' at 9 points, so the dialog follows the user's system font.
        Me.Font = New Font(messageFont.Name, 9, messageFont.Style)
    End Sub

#End Region

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        ' Selecting the whole entry each time the form is activated lets typing replace the
        ' current value in one step.
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim charIsAcceptable As Boolean = True
        ' Each Case compares True with the test, so the first test that passes selects its branch.
        ' Control characters are let through so Backspace and clipboard keys still work.
        Select Case True
            ' If the key is a number, do nothing.
            Case charIsAcceptable = Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case charIsAcceptable = Char.IsControl(e.KeyChar)
                e.Handled = False
            ' If the key is a valid decimal place or thousands separator, get the separators defined by
            ' the regional settings and compare to e.keychar.
            Case charIsAcceptable = MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case Else
                ' Reject anything else.
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim textboxValue As Decimal
        ' Test if the value in the texbox is numeric. Note that at the moment, the 4 digits maximum is not checked.
        If Decimal.TryParse(TextBox1.Text, textboxValue) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            ' Select the text for editing.
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Only an OK close is checked. Cancelling here keeps the dialog open with the bad text
            ' selected, while Cancel or the close box skips validation.
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub

End Class
End Namespace
