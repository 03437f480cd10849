''' <summary>
''' A modal dialog for entering a dividend (TextBox1) and a divisor (TextBox2). Key presses in both
''' boxes are limited to digits, control keys, a decimal separator and a minus sign. When the form
''' closes with an OK result, both entries must parse as Decimal and the divisor must be nonzero. If
''' either check fails, the close is cancelled and the failing box is focused with its text
''' selected.
''' </summary>
Public Class AdvancedDivisionEditor
    Friend TextBoxArray() As TextBox

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set the font for GDI+ painting on the form.
        Dim f As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(f.Name, 9, f.Style)

        ' The array order is what callers rely on: index 0 is the dividend box and index 1 the
        ' divisor box, matching the order of the exercise's numbers.
        Me.TextBoxArray = New TextBox() {Me.TextBox1, Me.TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        ' Minus and separators are accepted at any position, so text like "1-2" can be typed;
        ' IsValidEdit rejects it when the form closes.
        If (CInt(True) = CInt(Char.IsNumber(e.KeyChar))) Then
            e.Handled = False
        ElseIf (CInt(True) = CInt(Char.IsControl(e.KeyChar))) Then
            e.Handled = False
        ElseIf (CInt(True) = CInt(MyMath.Utilities.IsDecimalSeparator(e.KeyChar))) Then
            e.Handled = False
        ElseIf (CInt(True) = CInt(e.KeyChar = "-")) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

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

        ' This is reached only after the loop has shown both boxes parse, so Decimal.Parse cannot
        ' throw here; "0.00" and "-0" both parse to 0 and are rejected.
        If (Decimal.Parse(Me.TextBox2.Text) = 0) Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 20
            Me.TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; Cancel or the close box closes without checks.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
