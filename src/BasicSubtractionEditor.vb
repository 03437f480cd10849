''' <summary>
''' Dialog that lets the user edit the two operands of a subtraction in a pair of text boxes.
''' TextBoxArray gives callers access to the boxes by index, and keystrokes are limited to digits
''' and control characters. When the dialog closes with OK, every box must parse as a Decimal;
''' otherwise the close is cancelled and the bad entry is selected.
''' </summary>
Public Class BasicSubtractionEditor
    Friend TextBoxArray() As System.Windows.Forms.TextBox

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        Dim fnt As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fnt.Name, 9, fnt.Style)

        ' Order matters: index 0 is the first operand and index 1 the second, matching the
        ' positions callers fill.
        Me.TextBoxArray = New TextBox() {Me.TextBox1, Me.TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ' Only allow digits and control characters.
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Const AllowedChar As Boolean = True
        ' Select Case True runs the first Case whose expression is True, so digits and control
        ' keys pass and anything else, such as a period or minus sign, is swallowed.
        Select Case AllowedChar
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ' Ensure that text box entries can be converted to a decimal.
    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim d As Decimal
        For i = 0 To Me.TextBoxArray.Length - 1
            If Not Decimal.TryParse(Me.TextBoxArray(i).Text, d) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(i).SelectionStart = 0
                Me.TextBoxArray(i).SelectionLength = 20
                Me.TextBoxArray(i).Focus()

                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
