' Modal dialog for editing a percent exercise's two inputs. Keystrokes are filtered to digits, the
' decimal separator and control keys. When the dialog is closed with OK, both text boxes are
' parsed as Decimal, and if either fails the close is cancelled and the bad box gets focus.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class PercentAdvancedEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim myFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Me.Font = New Font(myFont.Name, 9, myFont.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        ' Selecting all the text on activation lets the first keystroke replace the value instead
        ' of appending to it.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Setting Handled to True drops the key, so a minus sign is dropped too; pasted text never
    ''' raises KeyPress, so IsValidEdit still re-parses both boxes.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress

        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Function IsValidEdit() As Boolean

        Dim decimalValue As Decimal

        If (Decimal.TryParse(TextBox1.Text, decimalValue)) Then
            'OK

        Else
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        If (Decimal.TryParse(TextBox2.Text, decimalValue)) Then
            'OK

        Else
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If


        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close with DialogResult OK is validated; setting e.Cancel keeps the dialog open
        ' so the flagged box can be corrected.
        If (Me.DialogResult = DialogResult.OK) Then
            If (IsValidEdit() = False) Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
