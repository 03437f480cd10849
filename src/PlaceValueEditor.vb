' Dialog for editing one number. It sets its font, selects all the text when activated, and
' filters keystrokes down to numeric characters, control keys and the current culture's decimal
' separator. When it is closed with OK, the text must parse as a Decimal, or the close is
' cancelled.
Imports System.Windows.Forms
Public Class PlaceValueEditor
    ' <summary>
    '     Create new instance of PlaceValueEditor.
    ' </summary>
    Public Sub New()
        ' Initialize form components.
        InitializeComponent()

        ' Reset to default scale
        Dim containerFont = SystemFonts.MessageBoxFont
        ' Keeps the family and style of the system message box font but fixes the size at 9
        ' points.
        Font = New Font(containerFont.Name, 9, containerFont.Style)
    End Sub

    ' <summary>
    '     Occurs when form is activated.
    ' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ' <summary>
    '     Restrict characters allowed.
    ' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim decSeparator = MyMath.Utilities.GetCurrentDecimalSeparator
        Dim c As Char = e.KeyChar
        Const acceptCharacter As Boolean = True

        ' Comparing with the True constant is the same as testing each condition directly.
        ' Backspace is a control character, so it passes, but a minus sign or group separator is
        ' swallowed.
        If acceptCharacter = Char.IsNumber(c) Then
            e.Handled = False
        ElseIf acceptCharacter = Char.IsControl(c) Then
            e.Handled = False
        ElseIf acceptCharacter = (c = decSeparator) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim dcl As Decimal

        ' TryParse uses the current culture, so it agrees with the separator allowed in the key
        ' filter.
        If Decimal.TryParse(TextBox1.Text, dcl) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated, so any other DialogResult closes without a parse check.
        ' Setting Cancel keeps the dialog open so the user can correct the text.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
