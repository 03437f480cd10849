' Provides the dialog for entering the two numbers of a division exercise. Keystrokes are limited
' to digits, control keys and the minus sign. An OK close is cancelled unless both boxes parse as
' Decimal and the second box is nonzero.
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class AdvancedDivisionNoRemaindersEditor
    ''' <summary>
    ''' Index order decides which box IsValidEdit checks and focuses first.
    ''' </summary>
    Friend TextBoxArray() As TextBox
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Set font to match appropriate Windows version.
        Dim oldFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style, but fixes the size at 9 points.
        Me.Font = New Font(oldFont.Name, 9, oldFont.Style)

        'Set up textbox array
        TextBoxArray = New TextBox() {TextBox1, TextBox2}

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        ' Selecting all of TextBox1 on activation lets typing replace the old value.
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        ElseIf e.KeyChar = "-" = True Then
            e.Handled = False
        Else
            ' Any other key, including the decimal point, is swallowed.
            e.Handled = True
        End If
    End Sub
    Private Function IsValidEdit() As Boolean
        Dim ctr As Integer
        Dim test As Decimal
        For ctr = 0 To TextBoxArray.Length - 1
            If Not Decimal.TryParse(TextBoxArray(ctr).Text, test) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(ctr).SelectionStart = 0
                TextBoxArray(ctr).SelectionLength = 20
                TextBoxArray(ctr).Focus()
                Return False
            End If
        Next

        ' This compares the parsed value, so any written form of zero is matched.
        If Decimal.Parse(TextBox2.Text) = 0D Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Validation runs only for an OK close; setting e.Cancel keeps the dialog open with the bad
    ''' box focused.
    ''' </summary>
    Private Sub AdvancedAdditionEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
