' Dialog for editing the two numbers of an addition exercise. Keystrokes are filtered as they are
' typed, and the full entry is parsed as a Decimal only when the dialog closes with OK, which
' keeps it open while any box fails to parse.
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class AdvancedAdditionEditor
    ''' <summary>
    ''' Holds the boxes in the order the exercise fills and reads them, so index 0 maps to the
    ''' group's first number.
    ''' </summary>
    Friend TextBoxArray As TextBox()

    Public Sub New()
        InitializeComponent()
        Dim fontTemp As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(fontTemp.Name, 9, fontTemp.Style)
        TextBoxArray = {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        ' Selecting all of the text on activation lets the first value be overtyped at once.
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Lets through digits, control keys such as backspace, the decimal separator and the minus
    ''' sign; because a sign or separator can still be typed twice, the closing check is what
    ''' ensures a parsable value.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case e.KeyChar = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim X As Integer
        Dim blnTestDecimal As Decimal
        For X = 0 To Me.TextBoxArray.Length - 1
            If Decimal.TryParse(Me.TextBoxArray(X).Text, blnTestDecimal) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(X).SelectionStart = 0
                Me.TextBoxArray(X).SelectionLength = 20
                Me.TextBoxArray(X).Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated, and setting e.Cancel leaves the dialog open with the
        ' failing box focused.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
