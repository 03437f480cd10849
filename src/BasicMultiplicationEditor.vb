''' <summary>
''' A dialog with two text boxes that accept only digit and control keystrokes. When it is closed
''' with OK, it refuses to close until each box parses as a decimal.
''' </summary>
Public Class BasicMultiplicationEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the boxes that IsValidEdit checks; any new box must be added here to be validated.
    ''' </summary>
    Friend TextBoxArray() As TextBox

    Sub New()
        InitializeComponent()
        Dim def As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(def.Name, 9.0!, def.Style)
        Me.TextBoxArray = New TextBox() {TextBox1, _
                TextBox2}
    End Sub
    ''' <summary>
    ''' Each activation focuses the first box and selects all its text, so typing replaces the old
    ''' value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        Const acceptNumbers As Boolean = True
        ' Select Case True runs the first case whose expression is True. Digits and control keys
        ' such as Backspace pass through, and anything else is dropped, including a decimal point
        ' or minus sign.
        Select Case True
            Case acceptNumbers = Char.IsNumber(e.KeyChar) : e.Handled = False
            Case acceptNumbers = Char.IsControl(e.KeyChar) : e.Handled = False
            Case Else : e.Handled = True
        End Select
    End Sub
    Private Function IsValidEdit() As Boolean
        For Each textBox As TextBox In TextBoxArray
            Dim d As Decimal
            ' Parses with the current culture. On the first failure, that box is focused with its
            ' text selected and checking stops.
            If Decimal.TryParse(textBox.Text, d) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
                textBox.SelectionStart = 0
                textBox.SelectionLength = 20
                textBox.Focus()
                Return False
            End If
        Next
        Return True
    End Function
    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Cancelling keeps the dialog open; closing with any result other than OK skips
            ' validation.
            If Not Me.IsValidEdit Then e.Cancel = True
        End If
    End Sub
End Class
