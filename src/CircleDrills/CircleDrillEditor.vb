' Provides the modal dialog that edits a circle drill's target number. On activation the whole
' entry is selected so typing replaces it, and key presses are limited to digits, control keys,
' the culture's decimal separator and a minus sign. When the dialog is closed with OK, FormClosing
' calls IsValidEdit and keeps the dialog open unless the text parses as a Decimal no greater than
' 9999. CircleDrillExercise.Edit reads TextBox1 only after an OK result.
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace CircleDrills
Public Class CircleDrillEditor

    Public Sub New()
        InitializeComponent()
        Dim MessageFont = SystemFonts.MessageBoxFont
        Font = New Font(MessageFont.Name, CSng(9), MessageFont.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' The filter only acts on typed characters, so it does not guarantee a parseable value; a lone
    ''' "-" or two separators can still be typed, which is why IsValidEdit re-parses the whole text
    ''' at close.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim CurrentDecimalSeparator As Char = MyMath.Utilities.GetCurrentDecimalSeparator()

        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case e.KeyChar = CurrentDecimalSeparator
                e.Handled = False
            Case e.KeyChar = "-"c
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub
    ''' <summary>
    ''' Parses with the current culture, so with "." as the separator "12.5" and "-3" pass and
    ''' "10000" fails the upper bound; there is no lower bound. On failure the warning is shown, the
    ''' text from its start is selected and focus returns to the box.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim target As Decimal

        If Not Decimal.TryParse(TextBox1.Text, target) Then
            Call Utilities.ShowWarningMessage(My.Resources.MessageNotValidNumber)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        If target > 9999 Then
            Call Utilities.ShowWarningMessage(My.Resources.MessageNumberCannotBeGreaterThan & " " & 9999)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Validation runs only for an OK result; Cancel or the close box skips it, and setting
    ''' e.Cancel keeps the dialog open for another try.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
End Namespace
