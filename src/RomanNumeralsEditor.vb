''' <summary>
''' Dialog for entering a whole number: keys are limited to digits and control keys, the text is
''' selected on activation so typing replaces it, and closing with OK is cancelled unless the text
''' parses as an Integer.
''' </summary>
Public Class RomanNumeralsEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim s As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(s.Name, 9, s.Style)

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim iAllowNumeral As Boolean = True
        ' Select Case True runs the first case that is True, so digits and control keys such as
        ' Backspace pass and all other keys are swallowed.
        Select Case True
            Case Char.IsNumber(e.KeyChar) = iAllowNumeral
                e.Handled = False
            Case Char.IsControl(e.KeyChar) = iAllowNumeral
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim iValue As Integer
        ' Fails for an empty box or a value beyond the Integer range.
        If (Integer.TryParse(Me.TextBox1.Text, iValue) = False) Then
            MsgBox("Not a valid number.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (Me.DialogResult = System.Windows.Forms.DialogResult.OK) Then
            If (Me.IsValidEdit = False) Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
