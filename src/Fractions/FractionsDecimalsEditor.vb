Imports System.Windows.Forms

Namespace Fractions
Public Class FractionsDecimalsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        ' Runs after InitializeComponent so that it replaces the designer's Segoe UI font with the
        ' system message box font family, kept at 9 points.
        Font = New Font(messageBoxFont.Name, 9.0!, messageBoxFont.Style)

    End Sub

    ''' <summary>
    ''' Activated fires every time the dialog regains focus, so the whole-number text is reselected
    ''' each time and typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    Public Sub Setup(fraction As Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException(NameOf(fraction))
        End If
        ' A zero whole part is shown blank. AcquireEditedValues turns a blank back into 0.
        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    ' Received a keypresses, so test the character codes and handle as necessary.
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDen1.KeyPress, txtNum1.KeyPress, txtWhl1.KeyPress
        Const IsNumber As Boolean = True
        ' Digits are accepted, and so are control characters such as Backspace. Every other key is
        ' swallowed.
        If IsNumber = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
            ' Check for control characters.
        ElseIf IsNumber = Char.IsControl(e.KeyChar) Then
            e.Handled = False
            ' Handle everything else.
        Else
            e.Handled = True
        End If
    End Sub

    ' Determine if the student input is valid.
    Private Function IsValidEdit() As Boolean
        ' See if the value entered is blank or zero.
        If txtNum1.Text = "" Or Val(txtNum1.Text) = 0 Then
            ' Only the numerator and denominator are checked. The whole-number box may be left
            ' blank.
            InvalidMessage(txtNum1)
            Return False
        End If
        If txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If
        Return True
    End Function

    ' Display message that literal value entered is not valid.
    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        ' The length of 20 is larger than the 2-character MaxLength, so the whole entry is
        ' selected.
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    ' Return edited value.
    Public Function AcquireEditedValues() As Fraction
        If txtWhl1.Text = String.Empty Then
            ' A blank would make CInt fail, so it is written back as 0.
            txtWhl1.Text = CStr(0)
        End If
        ' The constructor takes the numerator, then the denominator, then the whole number.
        Return New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is validated. If the input is invalid, the close is cancelled and the dialog
        ' stays open.
        If DialogResult <> DialogResult.OK Then Exit Sub
        ' Confirm values are valid before allowing form to close.
        If Not IsValidEdit() Then e.Cancel = True
    End Sub
End Class
End Namespace
