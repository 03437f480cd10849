Imports System.ComponentModel

''' <summary>
''' Modal editor for an exercise's two factors; the caller fills and enables the TextBoxArray
''' entries before ShowDialog.
''' </summary>
Public Class BasicMultiplicationConstantFactorEditor

    Friend TextBoxArray() As TextBox

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim fnt As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(fnt.Name, 9.0, fnt.Style)

        'set up array
        TextBoxArray = {TextBox1, TextBox2}

    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    'Make sure that only numbers can be entered in the textbox
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim b As Boolean

        'user has pressed a key
        'make sure that the key is a number or control char and not a letter or symbol

        b = Char.IsNumber(e.KeyChar)
        ' Char.IsNumber also passes non-ASCII digits, while a decimal point or minus sign is
        ' blocked; pasted text is not filtered here and is checked on OK.
        If b = True Then
            e.Handled = False   'char is a number, display it
        Else
            b = Char.IsControl(e.KeyChar)
            If b = True Then
                e.Handled = False   'char is a control, allow it. Example: backspace
            Else
                e.Handled = True    'char not a number or control, don't allow it
            End If
        End If

    End Sub


    Private Function IsValidEdit() As Boolean

        Dim hid As Decimal
        Dim cntr As Integer

        For cntr = 0 To TextBoxArray.Length - 1
            ' Empty text fails the parse, as does any text the current culture cannot read.
            If Not Decimal.TryParse(TextBoxArray(cntr).Text, result:=hid) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(cntr).SelectionStart = 0
                TextBoxArray(cntr).SelectionLength = 20
                TextBoxArray(cntr).Focus()
                Return False
            End If
        Next

        Return True

    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim b As Boolean

        'User has clicked on Ok button
        If Me.DialogResult = DialogResult.OK Then
            ' Cancelling the close keeps the dialog open, so ShowDialog returns OK only once every
            ' box parses.
            b = IsValidEdit()
            If b = False Then   'entry not valid
                e.Cancel = True 'cancel the closing
            End If
        End If
    End Sub

End Class
