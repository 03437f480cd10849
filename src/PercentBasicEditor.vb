' Provides a small modal dialog for entering a percent and a number as whole numbers. Keystrokes
' are filtered to digits and control keys. When the dialog is closed with OK, both boxes must
' parse as 32-bit integers; otherwise closing is cancelled and the first box is reselected.
Imports System.Windows.Forms

Public Class PercentBasicEditor
    Public Sub New()
        InitializeComponent()
        Dim messageBoxFont = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Me.Font = New System.Drawing.Font(messageBoxFont.Name, 9, messageBoxFont.Style)
    End Sub
    Private Sub MyEditor_Activated(sender As System.Object, e As System.EventArgs) Handles MyBase.Activated
        ' Selecting the whole text on activation lets the first keystroke replace the current
        ' percent.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    Private Sub TextBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim numbersOnly As Boolean = True
        ' Digits and control characters such as Backspace pass through, and any other key is
        ' swallowed by setting Handled. Pasted text does not raise KeyPress, which is why
        ' IsValidEdit parses the text again.
        Select Case numbersOnly = Char.IsNumber(e.KeyChar)
            Case True
                e.Handled = False
            Case Else
                Select Case numbersOnly = Char.IsControl(e.KeyChar)
                    Case True
                        e.Handled = False
                    Case Else
                        e.Handled = True
                End Select
        End Select
    End Sub
    Private Function IsValidEdit() As Boolean
        Dim I As Integer
        If Not (Int32.TryParse(TextBox1.Text, I) And Int32.TryParse(TextBox2.Text, I)) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub MyEditor_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; Cancel or the close box lets the dialog close as it is.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
