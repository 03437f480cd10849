''' <summary>
''' A modal dialog that edits the two operands of a subtraction exercise: keystrokes are filtered as
''' typed, and closing with OK is refused until each box parses as a Decimal. The caller fills
''' TextBoxArray before ShowDialog and reads it back afterwards.
''' </summary>
Public Class AdvancedSubtractionEditor

    Friend TextBoxArray As TextBox()

    Public Sub New()
        InitializeComponent()
        'set fonts
        Dim font As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(font.Name, 9, font.Style)
        'initialize textbox array
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim valid As Boolean = True
        ' valid stays True, so each Case holds when its test is true; digits, control keys such as
        ' Backspace, the decimal separator and minus pass, anything else is swallowed.
        Select Case True
            Case valid = Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case valid = Char.IsControl(e.KeyChar)
                e.Handled = False
            Case valid = MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case valid = (e.KeyChar = "-")
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean

        Dim n As Integer
        Dim decimalOutput As Decimal

        For n = 0 To TextBoxArray.Length - 1
            ' Stops at the first failing box, selecting and focusing it for retyping.
            If Not Decimal.TryParse(TextBoxArray(n).Text, decimalOutput) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(n).SelectionStart = 0
                TextBoxArray(n).SelectionLength = 20
                TextBoxArray(n).Focus()
                Return False
            End If
        Next n

        Return True

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; any other result closes unchecked.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
