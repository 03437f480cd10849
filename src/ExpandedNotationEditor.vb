' Provides a modal dialog for entering the number of an expanded-notation exercise. The text box
' accepts only digits, control keys and the decimal separator, and its text is fully selected
' whenever the form is activated. When the dialog closes with OK, IsValidEdit checks the text and
' cancels the close if it fails. The text must parse as a Decimal, must not start with a minus
' sign and may have at most three decimal places.
Option Explicit On
Option Strict On

Imports System.Windows.Forms

Public Class ExpandedNotationEditor
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Dim defaultFont As Font = SystemFonts.MessageBoxFont
    Me.Font = New Font(defaultFont.Name, 9, defaultFont.Style)

  End Sub
  ''' <summary>
  ''' Selecting all of the text lets the user type straight over the current value.
  ''' </summary>
  Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
    TextBox1.Focus()
    TextBox1.SelectionStart = 0
    TextBox1.SelectionLength = TextBox1.Text.Length
  End Sub
  Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
  Handles TextBox1.KeyPress
    Const OK_TO_ADD As Boolean = True
    ' Marking the key as handled drops it, so letters and signs never reach the text box.
    If OK_TO_ADD = Char.IsNumber(e.KeyChar) _
    OrElse OK_TO_ADD = Char.IsControl(e.KeyChar) _
    OrElse OK_TO_ADD = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
      e.Handled = False
    Else
      e.Handled = True
    End If
  End Sub
  Private Function IsValidEdit() As Boolean

    Dim newValue As Decimal
    Dim fractionalPart As Decimal
    Dim fractionalPartText As String
    If Not Decimal.TryParse(TextBox1.Text.Trim, newValue) Then
      MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
      TextBox1.SelectionStart = 0
      TextBox1.SelectionLength = 0
      TextBox1.Focus()
      Return False
    End If

    ' TryParse has already succeeded, so the trimmed text has at least one character and Substring
    ' cannot fail here.
    If TextBox1.Text.Trim.Substring(0, 1) = "-" Then
      MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
      TextBox1.SelectionStart = 0
      TextBox1.SelectionLength = 0
      TextBox1.Focus()
      Return False
    End If

    If newValue <> 0 Then
      ' The remainder is positive here, because negatives were rejected above. For 12.125, CStr
      ' gives "0.125", length 5, which is accepted. For 12.1255, it gives "0.1255", length 6,
      ' which is rejected. Decimal keeps trailing zeros, so 1.5000 gives "0.5000" and is rejected
      ' too.
      fractionalPart = newValue - Decimal.Truncate(newValue)
      If fractionalPart > 0 Then
        fractionalPartText = CStr(fractionalPart)
        If fractionalPartText.Length > 5 Then
          MsgBox("Decimal places cannot be greater than three.", MsgBoxStyle.Exclamation, Application.ProductName)
          TextBox1.SelectionStart = 0
          TextBox1.SelectionLength = 0
          TextBox1.Focus()
          Return False
        End If
      End If
    End If


    Return True

  End Function
  Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
  Handles Me.FormClosing
    If Me.DialogResult = Windows.Forms.DialogResult.OK Then
      ' check validity of new value.
      If Not IsValidEdit() Then e.Cancel = True
    End If
  End Sub

End Class
