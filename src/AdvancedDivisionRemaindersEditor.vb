' A two-box input dialog that restricts typing to digits, control keys and minus, then validates
' the entries when it closes with OK. The constructor gathers the boxes into TextBoxArray in
' order, and callers fill and read the boxes through that array. On activation the first box gets
' focus with its text selected. On an OK close, IsValidEdit rejects any non-number or a zero
' second box, cancels the close and focuses the bad box.
Option Explicit On
Option Strict On
Public Class AdvancedDivisionRemaindersEditor

#Region "Constructors"

    Public Sub New()

        InitializeComponent()

        Dim defaultFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font face and style but fixes the size at 9 points.
        Me.Font = New Font(defaultFont.Name, 9.0F, defaultFont.Style)

        ' Order matters: index 0 is TextBox1 and index 1 is TextBox2, the box IsValidEdit checks
        ' for zero.
        Me.TextBoxArray = New TextBox() _
        {Me.TextBox1, _
         Me.TextBox2}
    End Sub

#End Region

#Region "Variables"

    Friend TextBoxArray As TextBox()

#End Region

#Region "Form Functions"

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        '' put the cursor in the first editbox
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0I
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, _
                                                                                                    TextBox2.KeyPress

        ' Select Case True takes the first case whose condition is True; any other key, including
        ' a decimal point, is swallowed.
        Select Case True

            Case Char.IsNumber(e.KeyChar)
                '' ditto!
                e.Handled = False

            Case Char.IsControl(e.KeyChar)
                '' allow backspace, delete, etc...
                e.Handled = False

            Case e.KeyChar = "-"
                '' allow negation
                e.Handled = False

            Case Else
                '' no sir!
                e.Handled = True

        End Select
    End Sub

    Private Function IsValidEdit() As Boolean

        Dim i As Int32
        Dim d As Decimal

        '' Check that contents are actually numbers in accepted format
        For i = 0 To Me.TextBoxArray.Length - 1

            '' check for valid decimal value
            If Decimal.TryParse(Me.TextBoxArray(i).Text, d) = False Then

                MsgBox("Not a valid number.", vbExclamation, Application.ProductName)

                Me.TextBoxArray(i).SelectionStart = 0
                ' A length past the end of the text is clamped, so this selects the whole entry.
                Me.TextBoxArray(i).SelectionLength = 20

                Me.TextBoxArray(i).Focus()

                Return False
            End If
        Next

        '' check that divisor is not 0
        If Decimal.Parse(Me.TextBox2.Text) = 0D Then

            ' Reached only when both boxes parsed and TextBox2 equals zero, for example "0" or
            ' "-0".
            MsgBox("Divisor cannot be 0.", vbExclamation, Application.ProductName)

            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 20

            Me.TextBox2.Focus()

            Return False
        End If

        Return True
    End Function

    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only an OK close is validated, so Cancel or the window's close button skips the checks.
        If (Me.DialogResult = Windows.Forms.DialogResult.OK) Then

            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

#End Region

End Class
