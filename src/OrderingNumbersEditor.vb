''' <summary>
''' A dialog for editing up to six numbers: it filters keystrokes as they are typed and checks the
''' enabled boxes when the form closes with OK. The constructor collects the six designer text boxes
''' into TextBoxArray, which the validation walks in order. If any enabled entry fails to parse or
''' falls outside ±9999999, closing is cancelled and that box gets focus.
''' </summary>
Public Class OrderingNumbersEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' This call is required by the Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        With SystemFonts.MessageBoxFont
            Me.Font = New Font(.Name, 9, .Style)
        End With
        ' This must come after InitializeComponent, because the designer creates the text boxes.
        TextBoxArray = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress
        Const ALLOW As Boolean = True
        Const REJECT As Boolean = Not ALLOW

        ' Select Case True takes the first Case whose condition is True, so digits, control keys
        ' such as backspace, the decimal separator and "-" go through. Every other key is
        ' swallowed. A minus can land anywhere, so the parse check catches a misplaced one.
        Select Case ALLOW
            Case Is = Char.IsNumber(e.KeyChar)
                e.Handled = REJECT
            Case Is = Char.IsControl(e.KeyChar)
                e.Handled = REJECT
            Case Is = MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = REJECT
            Case Is = (e.KeyChar = "-")
                e.Handled = REJECT
            Case Else
                e.Handled = ALLOW
        End Select
    End Sub

    ''' <summary>
    ''' There are three separate passes. A parse error in the sixth box is reported before a range
    ''' error in the first. Disabled boxes are skipped.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim i As Integer
        Dim value As Decimal
        Const maximum As Decimal = 9999999D
        Const minimum As Decimal = -maximum

        For i = 0 To TextBoxArray.Length - 1
            If TextBoxArray(i).Enabled Then
                If Not Decimal.TryParse(TextBoxArray(i).Text, value) Then
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    TextBoxArray(i).SelectionLength = 0
                    TextBoxArray(i).Focus()
                    Return False
                End If
            End If
        Next

        For i = 0 To TextBoxArray.Length - 1
            If TextBoxArray(i).Enabled Then
                ' This implicit String-to-Decimal conversion works because the first pass already
                ' parsed every enabled box.
                value = TextBoxArray(i).Text
                If value > maximum Then
                    MsgBox("Number is too large. Maximum value is 9999999.", MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    TextBoxArray(i).SelectionLength = 0
                    TextBoxArray(i).Focus()
                    Return False
                End If
            End If
        Next

        For i = 0 To TextBoxArray.Length - 1
            If TextBoxArray(i).Enabled Then
                value = TextBoxArray(i).Text
                If value < minimum Then
                    MsgBox("Number is too small. Minimum value is -9999999.", MsgBoxStyle.Information, Application.ProductName)
                    TextBoxArray(i).SelectionStart = 0
                    TextBoxArray(i).SelectionLength = 0
                    TextBoxArray(i).Focus()
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    Private Sub OrderingNumbersEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                ' Cancelling keeps the dialog open on the focused box. Closing with any other
                ' result skips validation.
                e.Cancel = True
            End If
        End If
    End Sub

End Class
