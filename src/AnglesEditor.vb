''' <summary>
''' Dialog for entering a whole-number angle in degrees. Keystrokes are limited to digits and
''' control keys, and the text is selected whenever the form is activated. Closing with OK is
''' cancelled unless the text parses to an integer from 1 to 359; any other way of closing skips the
''' check.
''' </summary>
Public Class AnglesEditor

    Public Sub New()
        InitializeComponent()
        Dim f As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font's face and style, but at 9 points.
        Me.Font = New Font(f.Name, 9, f.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        ' Selecting the whole text lets the first keystroke replace the current value.
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Const isOK As Boolean = True
        ' isOK is always True, so this reads as "if the key is numeric". Control keys such as
        ' Backspace fall through to the next branch and are also let through.
        If isOK = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf isOK = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim mynumber As Integer
        ' Empty text, or a value too large for Integer such as 99999999999, fails here.
        If Integer.TryParse(TextBox1.Text, mynumber) = False Then
            MsgBox("Not a valid number.", vbOKOnly Or vbExclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Dim x As Integer = CInt(TextBox1.Text)
            ' Both 0 and 360 are rejected.
            Select Case x
                Case Is > 359
                    MsgBox("Not a valid angle value.", vbOKOnly Or vbExclamation, Application.ProductName)
                    TextBox1.SelectionStart = 0
                    TextBox1.SelectionLength = 20
                    TextBox1.Focus()
                    Return False
                Case Is < 1
                    MsgBox("Not a valid angle value.", vbOKOnly Or vbExclamation, Application.ProductName)
                    TextBox1.SelectionStart = 0
                    TextBox1.SelectionLength = 20
                    TextBox1.Focus()
                    Return False
                Case Else
                    Return True
            End Select
        End If
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If Me.IsValidEdit = False Then
                ' Keeping the form open lets the user correct the value after the message.
                e.Cancel = True
            End If
        End If
    End Sub

End Class
