' Dialog for editing one fraction. Setup loads the numerator and denominator into two text boxes,
' and keystrokes are limited to digits and control keys. Closing with OK runs a check that cancels
' the close while either box is empty or zero. Once ShowDialog returns OK, AcquireEditedValues
' builds a new Fraction from the boxes and relies on that check having passed.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Namespace Fractions
Public Class FractionRectanglesEditor

    Public Sub New()

        InitializeComponent()

        'Match the application font.
        Dim applicationFont As Font = SystemFonts.MessageBoxFont
        Font = New Font(applicationFont.Name, 9.0!, applicationFont.Style)

    End Sub

    ''' <summary>
    ''' Runs on every activation, so the numerator is selected again whenever the dialog regains
    ''' focus, and typing replaces the whole value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        'Place the cursor in the first text box,
        'highlighting the default value.
        txtNum1.Focus()
        txtNum1.SelectionStart = 0
        txtNum1.SelectionLength = txtNum1.Text.Length

    End Sub

    Public Sub Setup(ByVal fraction As Fraction)

        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress

        'Limit input in all text boxes to positive integers.

        Dim allow As Boolean = True

        ' Comparing with True is the same as testing IsNumber directly. Control characters such as
        ' backspace also pass, so existing text can still be edited.
        If allow = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allow = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Function IsValidEdit() As Boolean

        ' The numerator is checked first, so when both boxes are bad only the numerator is
        ' flagged. Text such as "00" gives Val 0 and is rejected.
        If txtNum1.Text = "" Or Val(txtNum1.Text) = 0 Then
            'Alert user of invalid entry
            InvalidMessage(txtNum1)
            Return False
        ElseIf txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
            'Alert user of invalid entry
            InvalidMessage(txtDen1)
            Return False
        Else
            Return True
        End If

    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)

        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub

    Public Function AcquireEditedValues() As Fraction

        ' Both texts have passed the close check by now, so each holds only digits and is nonzero.
        Dim fraction As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), 0)

        Return fraction

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The check runs only for OK, so cancelling closes the dialog without it.
        If DialogResult = DialogResult.OK Then

            If Not IsValidEdit() Then
                'Cancel the form close event
                e.Cancel = True
            End If

        End If

    End Sub

End Class
End Namespace
