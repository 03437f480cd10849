''' <summary>
''' Dialog for typing a replacement number, shown in the system message-box font at 9 points. Each
''' time the form is activated, the text box takes focus with its whole text selected, so typing
''' overwrites the old value. Only numeric characters, control keys such as Backspace, and whatever
''' IsDecimalSeparator accepts get through, so signs cannot be typed. When the form closes with OK,
''' the text must parse as a Decimal; if it does not, a warning is shown, the text is reselected and
''' the close is cancelled.
''' </summary>
Public Class CirclesEditor
#Region "New and Overrides"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        Dim msgBoxFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(msgBoxFont.Name, 9.0!, msgBoxFont.Style)
    End Sub 'New

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub 'MyEditor_Activated
#End Region 'New and Overrides

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim validKey As Boolean = True
        If validKey = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        If validKey = Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        If validKey = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        e.Handled = True
    End Sub 'TextBox1_KeyPress

    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        If Not Decimal.TryParse(TextBox1.Text, value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function 'IsValidEdit

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub 'MyEditor_FormClosing

End Class 'CirclesEditor
