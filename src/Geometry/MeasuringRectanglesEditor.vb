' Dialog form for entering one whole number. The constructor sets a 9-point message-box font,
' activation selects the current text, and key filtering admits only digits and control keys.
' Closing with DialogResult.OK is cancelled until IsValidEdit accepts the text as an integer from
' 25 to 1300.
Namespace Geometry
Public Class MeasuringRectanglesEditor
    Public Sub New()
        Me.InitializeComponent()

        Dim defaultFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(defaultFont.Name, 9, defaultFont.Style)
    End Sub

    ''' <summary>
    ''' Selecting all text on each activation lets a typed value replace the old one.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Control characters such as Backspace pass so editing still works. Char.IsNumber also admits
    ''' non-ASCII numeric characters, and pasted text bypasses this filter, so IsValidEdit still has
    ''' to parse.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim digitOnly As Boolean = True
        ' Set digitOnly to False to disable digit only input.
        If digitOnly = Char.IsNumber(e.KeyChar) Then
            e.Handled = False ' digit
        ElseIf digitOnly = Char.IsControl(e.KeyChar) Then
            e.Handled = False ' control chars
        Else
            e.Handled = True ' all other chars
        End If
    End Sub

    ''' <summary>
    ''' On each failure it shows a message, reselects the text and refocuses the box so the user can
    ''' retype at once.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim dummy As Integer

        If Not Integer.TryParse(TextBox1.Text, dummy) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Dim answer As Integer = CInt(TextBox1.Text)

        ' Both bounds are inclusive, so 25 and 1300 are accepted.
        Select Case answer
            Case Is > 1300
                MsgBox("Value cannot be greater than 1300.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False
            Case Is < 25
                MsgBox("Value cannot be less than 25.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False
            Case Else
                Return True
        End Select
    End Function


    ''' <summary>
    ''' Only an OK result is validated, so closing any other way skips the check; setting e.Cancel
    ''' keeps the form open for correction.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (DialogResult = DialogResult.OK) Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
