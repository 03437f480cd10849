''' <summary>
''' A dialog for editing two decimal values, exposed by index through TextBoxArray so callers can
''' fill and read both boxes in a loop. Keystrokes are limited to digits, control keys, the decimal
''' separator and the minus sign. Closing with OK runs validation, which keeps the form open on the
''' first box that does not parse.
''' </summary>
Public Class AdvancedDivisionDivisorsEditor
    Friend TextBoxArray() As TextBox

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        Dim f As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(f.Name, 9.0!, f.Style)

        Me.TextBoxArray = New TextBox() {Me.TextBox1, Me.TextBox2}
    End Sub

    ''' <summary>
    ''' All text in the first box is selected each time the form activates, so typing replaces the
    ''' old value.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' The minus sign is accepted at any position, so text such as "1-2" can still be typed;
    ''' IsValidEdit rejects it on close.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case CStr(e.KeyChar) = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Boxes are checked in array order and the check stops at the first failure, so only that box
    ''' is reported.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim x As Decimal
        For i = 0 To Me.TextBoxArray.Length - 1
            If Not Decimal.TryParse(Me.TextBoxArray(i).Text, x) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(i).SelectionStart = 0
                Me.TextBoxArray(i).SelectionLength = 20
                Me.TextBoxArray(i).Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Validation runs only for OK; cancelling or closing the form any other way skips the
        ' check and never cancels the close.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
