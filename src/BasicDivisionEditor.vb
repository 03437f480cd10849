''' <summary>
''' Dialog for entering the two operands of a division exercise, with TextBox1 holding the dividend
''' and TextBox2 the divisor as BasicDivisionExercise.Edit fills them. Keystrokes in both boxes are
''' limited to numeric and control characters. Closing with OK runs IsValidEdit, which cancels the
''' close until both boxes parse as decimals and the divisor is nonzero.
''' </summary>
Public Class BasicDivisionEditor

#Region " Window Style "

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim SysFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(SysFont.Name, 9, SysFont.Style)

        'Populate textbox array
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

#End Region

#Region " Variables "
    ''' <summary>
    ''' Index 0 is TextBox1 and index 1 is TextBox2, and callers address the boxes by these indexes.
    ''' </summary>
    Friend TextBoxArray As TextBox()
#End Region

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        'Preselect and focus first box
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        'Restrict to numbers
        Select Case True
            ' Decimal points, minus signs and spaces are rejected here. Pasted text is still
            ' checked by IsValidEdit.
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean

        Dim x As Integer
        Dim testValue As Decimal

        For x = 0 To TextBoxArray.Length - 1
            If Decimal.TryParse(TextBoxArray(x).Text, testValue) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(x).SelectionStart = 0
                TextBoxArray(x).SelectionLength = 20
                TextBoxArray(x).Focus()
                Return False
            End If
        Next

        'Make sure divisor is not zero
        If Decimal.Parse(TextBox2.Text) = 0D Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True

    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Validation only runs for OK, so a Cancel close is never blocked by invalid input.
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
