Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Dialog for editing the addends of a Multiple Addends exercise: one box per addend, enabled by
''' the exercise for the addends it has. OK closes it only when every enabled box parses as a Decimal.
''' </summary>
Public Class MultipleAddendsEditor
    Friend TextBoxArray As TextBox()

    Public Sub New()
        InitializeComponent()
        Dim fontTemp As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(fontTemp.Name, 9, fontTemp.Style)
        ' ReDim with upper bound 5 gives six boxes, indices 0 to 5.
        ReDim TextBoxArray(5)
        For i As Integer = 0 To TextBoxArray.Length - 1
            ' Rows are 48 pixels apart with each label 18 pixels above its box. For i = 2, the
            ' label sits at y 118 and the box at y 136.
            Dim caption As New Label With {.AutoSize = True, .Font = New Font("Microsoft Sans Serif", 8.25!),
                .Location = New Point(7, 22 + i * 48), .Text = "Addend " & (i + 1) & ":"}
            Dim box As New TextBox With {.Enabled = False, .Font = New Font("Microsoft Sans Serif", 8.25!),
                .Location = New Point(10, 40 + i * 48), .MaxLength = 16, .Size = New Size(146, 20),
                .TextAlign = HorizontalAlignment.Right, .WordWrap = False, .TabIndex = i}
            AddHandler box.KeyPress, AddressOf TextBox_KeyPress
            GroupBox1.Controls.Add(caption)
            GroupBox1.Controls.Add(box)
            TextBoxArray(i) = box
        Next
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Activated fires each time the dialog regains focus, so the first box is focused and
        ' selected again every time.
        TextBoxArray(0).Focus()
        TextBoxArray(0).SelectAll()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Only digits, control keys, the decimal separator and minus are accepted. Pasted text or
        ' a misplaced minus can still get through, which IsValidEdit catches on OK.
        e.Handled = Not (Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse Utilities.IsDecimalSeparator(e.KeyChar) OrElse e.KeyChar = "-")
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim testDecimal As Decimal
        For Each box As TextBox In TextBoxArray
            ' Disabled boxes are skipped. TryParse uses the current culture, matching the decimal
            ' separator the key filter allows.
            If box.Enabled AndAlso Decimal.TryParse(box.Text, testDecimal) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectAll()
                box.Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK result is checked; Cancel closes without validation. Cancelling the close
        ' keeps the dialog open with the bad box selected.
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Me.IsValidEdit() = False Then
            e.Cancel = True
        End If
    End Sub
End Class
