''' <summary>
''' Dialog that shows two numbers in text boxes, admits only digit and control keystrokes, and on
''' closing with OK refuses to close until both boxes parse as Decimal.
''' </summary>
Public Class BasicAdditionConstantAddendEditor

    Friend TextBoxArray() As System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Note: When converting from VB6 to VB.NET, the application font is lost.
        'Restore it for the form.
        Dim ff As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(ff.Name, 9.0!, ff.Style)

        ' Fixed order: index 0 is TextBox1 and index 1 is TextBox2, which is the order the
        ' validation loop checks them in.
        TextBoxArray = New System.Windows.Forms.TextBox() {Me.TextBox1, Me.TextBox2}

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles Me.Activated

        TextBox1.Focus()

        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = (TextBox1.Text).Length

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, _
        TextBox2.KeyPress

        ' Supresses any non-numeric input 

        Const bWantDecimal As Boolean = True

        ' Because the flag is True, digits and control keys such as Backspace pass through; every
        ' other key, including '.' and '-', is swallowed.
        If bWantDecimal = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf bWantDecimal = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If


    End Sub

    Private Function IsValidEdit() As Boolean

        Dim i As Integer
        Dim dblTempContainer As Decimal

        For i = 0 To TextBoxArray.Length - 1
            If Decimal.TryParse(TextBoxArray(i).Text, dblTempContainer) = False Then
                MsgBox("Not a valid number.", _
                MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                ' A length of 20 selects the whole entry for typical input so it can be retyped.
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return (False)
            End If
        Next

        Return (True)

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only an OK result is validated; Cancel closes without any check.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If


    End Sub

End Class
