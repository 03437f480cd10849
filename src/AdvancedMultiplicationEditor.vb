' Dialog for editing the two factors of a multiplication exercise. The two text boxes take only
' digits, control keys, the decimal separator and a minus sign as the user types. Closing with OK
' runs a full Decimal parse on each box and keeps the dialog open on the first box that fails.
' TextBoxArray lets the caller fill and read the boxes by index.
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class AdvancedMultiplicationEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ThisFont As Font = SystemFonts.MessageBoxFont
        ' Child controls inherit the form font unless they set their own, so both boxes get the
        ' system message box face and style at 9 points.
        Me.Font = New Font(ThisFont.Name, 9, ThisFont.Style)

        ' Edit fills boxes by the index of each Number, so an exercise can pass at most two
        ' numbers.
        ReDim TextBoxArray(1)
        TextBoxArray(0) = TextBox1
        TextBoxArray(1) = TextBox2


    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    ''' <summary>
    ''' Setting Handled to True drops the key, so SUPPRESS (False) lets a key through. Control
    ''' characters such as Backspace are allowed so the text stays editable. The minus sign is
    ''' accepted at any position, so input like "1-2" still gets through here and is rejected only
    ''' by IsValidEdit.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Const PERMIT As Boolean = True
        Const SUPPRESS As Boolean = False

        'Numbers 0 - 9 PERMIT
        If Char.IsNumber(e.KeyChar) = PERMIT Then
            e.Handled = SUPPRESS
        ElseIf Char.IsControl(e.KeyChar) = PERMIT Then
            e.Handled = SUPPRESS

            ' Decimal separator PERMIT
        ElseIf Utilities.IsDecimalSeparator(e.KeyChar) = PERMIT Then
            e.Handled = SUPPRESS

        ElseIf e.KeyChar = "-" = PERMIT Then
            ' Negative numbers PERMIT
            e.Handled = SUPPRESS
            ' SUPPRESS everything else
        Else
            e.Handled = PERMIT
        End If

    End Sub

    ''' <summary>
    ''' Stops at the first box that fails to parse, so only one message shows and that box gets
    ''' focus. An empty box fails too.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        ' Test each TextBox for convertability to Decimal.
        Dim i As Integer
        Dim NewDecimal As Decimal
        For i = 0 To TextBoxArray.Length - 1
            If Decimal.TryParse(TextBoxArray(i).Text, NewDecimal) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Only an OK close is validated, and cancelling the close keeps ShowDialog open. Any other
    ''' result closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            ' Test validity of data in each TextBox.
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
