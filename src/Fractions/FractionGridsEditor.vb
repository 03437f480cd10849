' Dialog for editing one fraction. Setup fills the numerator and denominator boxes, typing is
' limited to digits and control keys, and closing with OK runs validation, which keeps the dialog
' open on bad input. After a successful close the caller reads the new fraction from
' AcquireEditedValues.
Namespace Fractions
Public Class FractionGridsEditor

    Public Sub New()
        InitializeComponent()
        Dim sysFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message font's family and style but fixes the size at 9 points.
        Me.Font = New Font(sysFont.Name, 9, sysFont.Style)
    End Sub

    ''' <summary>
    ''' Selects the whole numerator on activation so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        txtNum1.Focus()
        txtNum1.SelectionStart = 0
        txtNum1.SelectionLength = txtNum1.Text.Length
    End Sub

    Public Sub Setup(fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    ''' <summary>
    ''' Control characters such as Backspace are let through; any other character that is not a
    ''' number is discarded.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDen1.KeyPress, txtNum1.KeyPress
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    Private Function IsValidEdit() As Boolean
        ' Rejects an empty box, a numerator of exactly "0", or a denominator of zero.
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) Then
            InvalidMessage(txtNum1)
            Return False
        End If
        If txtDen1.Text = "" OrElse Val(txtDen1.Text) = 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If
        Return True
    End Function

    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", vbExclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        ' Depends on IsValidEdit having passed during closing, so both boxes hold non-empty
        ' numeric text.
        Return New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), 0)
    End Function

    ''' <summary>
    ''' Validation runs only for an OK result; cancelling closes the dialog without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub

End Class
End Namespace
