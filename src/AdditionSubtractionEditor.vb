Option Explicit On
Option Strict On

Public Class AdditionSubtractionEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        'Set the this Font to the system message box Font.
        Dim Font As Font = SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(Font.Name, 9, Font.Style)

        ' The order here is the check order, so the first invalid field from the top gets focus.
        TextBoxArray = {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, _
                         TextBox6, TextBox7, TextBox8, TextBox9, TextBox10}

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated runs again each time the dialog regains focus, so the selection is reset each
        ' time.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
       Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, _
                 TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, _
                 TextBox7.KeyPress, TextBox8.KeyPress, TextBox9.KeyPress, _
                 TextBox10.KeyPress

        Const Handled As Boolean = True
        Const NotHandled As Boolean = False

        'Allow digits
        If Char.IsNumber(e.KeyChar) = Handled Then
            e.Handled = NotHandled 'go ahead and process the key
        ElseIf Char.IsControl(e.KeyChar) = Handled Then
            'Allow Control keys (BackSpace, Delete, Left arrow, Right arrow, etc)
            e.Handled = NotHandled
        ElseIf MyMath.Utilities.IsDecimalSeparator(e.KeyChar) = Handled Then
            'Suppress adding a decimal point;
            e.Handled = True
        ElseIf e.KeyChar = "-" Then
            e.Handled = NotHandled
        Else
            e.Handled = Handled
        End If

    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim num As Decimal

        For i = 0 To TextBoxArray.Length - 1
            ' Every field starts disabled, so only the fields the caller enables are checked. An
            ' empty enabled field fails the parse and blocks OK.
            If TextBoxArray(i).Enabled = True Then
                'Verify that it is a valid number
                If Decimal.TryParse(TextBoxArray(i).Text, num) = False Then
                    'It is not a valid decimal number
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    ' 20 is past the 16-character MaxLength, so the whole text is selected.
                    TextBoxArray(i).SelectionLength = 20
                    TextBoxArray(i).Focus()
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'User clicked the "OK" button, verfiy they entered something in the text box
        'if no entry found, set e.Cancel=true, 
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' Only an OK close is validated, so Cancel and the window close button always close.
            ' An invalid field cancels the close and keeps the dialog open.
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
