' Dialog for editing one fraction through whole-number, numerator and denominator text boxes.
' Setup loads a fraction, and typing is limited to digits and control keys. Closing with OK is
' cancelled until the numerator and denominator are non-zero, after which AcquireEditedValues
' builds the edited Fraction.
Namespace Fractions
Public Class SimplifyingFractionsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim font1 As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(font1.Name, 9, font1.Style)
    End Sub

    ''' <summary>
    ''' Selects the whole-number text on activation so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    Public Sub Setup(fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException(NameOf(fraction))

        ' A zero whole part shows as an empty box; AcquireEditedValues turns an empty box back
        ' into 0.
        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNum1.KeyPress, _
    txtDen1.KeyPress, txtWhl1.KeyPress

        Dim valid As Boolean = True

        ' valid is always True, so each test matches when the Char check is True: digits and
        ' control keys such as Backspace pass, and anything else is swallowed.
        If valid = System.Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf valid = System.Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Function IsValidEdit() As Boolean

        ' Trimming leading zeros catches both an empty box and all-zero input such as 000.
        If txtNum1.Text.TrimStart("0"c) = "" Then
            Call InvalidMessage(txtNum1)
            Return False
        End If
        If txtDen1.Text.TrimStart("0"c) = "" Then
            Call InvalidMessage(txtDen1)
            Return False
        End If

        Return True

    End Function

    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction

        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)
        Dim editedFraction As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))

        Return editedFraction
    End Function

    ''' <summary>
    ''' Only an OK close is validated; other closes skip the checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() Then
                'continue
            Else
                e.Cancel = True
            End If
        End If

    End Sub


End Class
End Namespace
