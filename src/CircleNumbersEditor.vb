''' <summary>
''' A dialog that edits up to six numbers in text boxes, screening keystrokes as they are typed and
''' checking the enabled boxes when it is closed with OK. All six boxes share one key filter.
''' Closing with an OK result runs the validation, which cancels the close, shows a message and puts
''' focus in the first failing box. Disabled boxes are never checked.
''' </summary>
Public Class CircleNumbersEditor

    ''' <summary>
    ''' Validation walks this array by index, so its order decides which failing box is reported
    ''' first.
    ''' </summary>
    Friend TextBoxArray As TextBox()

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Dim msgfont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message-box font's face and style but fixes the size at 9 points.
        Me.Font = New Font(msgfont.Name, 9, msgfont.Style)
        ' Must follow InitializeComponent, which creates the text boxes these elements refer to.
        TextBoxArray = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6}
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress
        Dim allow As Boolean = True
        ' Since allow is True, each test reduces to the condition itself. Only typed keys are
        ' screened, so text like "1-2" can still reach the parse check.
        If allow = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allow = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allow = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf allow = (CStr(e.KeyChar) = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' All enabled boxes are parse-checked before any range check, so "abc" in the fourth box is
    ''' reported even if the first holds 20000000.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim k As Integer
        Dim n As Decimal

        For k = 0 To TextBoxArray.Length - 1
            If TextBoxArray(k).Enabled Then
                If Not Decimal.TryParse(TextBoxArray(k).Text, n) Then
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                    TextBoxArray(k).SelectionStart = 0
                    TextBoxArray(k).SelectionLength = 0
                    TextBoxArray(k).Focus()
                    Return False
                End If
            End If
        Next k

        For k = 0 To TextBoxArray.Length - 1
            If TextBoxArray(k).Enabled Then
                ' The first loop already parsed every enabled box, so this conversion reuses a
                ' known-good value.
                n = CDec(TextBoxArray(k).Text)
                ' The bound is inclusive: 9999999 passes, 9999999.5 fails.
                If n > 9999999 Then
                    MsgBox("Number is too large. Maximum value is 9999999.", MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(k).SelectionStart = 0
                    TextBoxArray(k).SelectionLength = 0
                    TextBoxArray(k).Focus()
                    Return False
                End If
            End If
        Next k

        For k = 0 To TextBoxArray.Length - 1
            If TextBoxArray(k).Enabled Then
                n = CDec(TextBoxArray(k).Text)
                If n < -9999999 Then
                    MsgBox("Number is too small. Minimum value is -9999999.", MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(k).SelectionStart = 0
                    TextBoxArray(k).SelectionLength = 0
                    TextBoxArray(k).Focus()
                    Return False
                End If
            End If
        Next k

        Return True
    End Function


    Private Sub CircleNumbersEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Validation runs only for OK, so cancelling closes without checks.
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
