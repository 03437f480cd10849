' Dialog for editing one fraction and one whole number for a multiplication task, using three text
' boxes that accept only digits. The caller fills the boxes with Setup and shows the form. If the
' form closes with OK, the caller reads the values back through AcquireFraction1 and
' AcquireFraction2. Closing with OK first runs IsValidEdit and cancels the close while any box
' fails, so those reads see checked input.
Namespace Fractions
Public Class MultiplicationXWholeNumbersEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ff As Font = SystemFonts.MessageBoxFont
        ' Keeps the family and style of the system message-box font but fixes the size at 9
        ' points.
        Me.Font = New Font(ff.Name, 9, ff.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each time the dialog is activated, the numerator box gets focus with all its text
        ' selected, so typing replaces the old value.
        txtNum.Focus()
        txtNum.SelectionStart = 0
        txtNum.SelectionLength = txtNum.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction, ByVal wholeNumber As Long)
        If (fraction Is Nothing) Then
            Throw New ArgumentNullException("fraction")
        End If
        If (fraction.CardinalNumber = 0) Then
            txtWhl.Text = String.Empty
        Else
            txtWhl.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum.Text = CStr(fraction.Numerator)
        txtDen.Text = CStr(fraction.Denominator)
        txtWhl.Text = CStr(wholeNumber)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum.KeyPress, txtDen.KeyPress, txtWhl.KeyPress
        'allow only numbers and control keys (backspace)
        Dim boolIsNumberOrControlKey As Boolean = True
        ' The flag is always True, so each test passes only when the key is a number or a control
        ' key such as backspace. Any other key, for example '-' or '.', is marked handled and
        ' never reaches the box.
        If (boolIsNumberOrControlKey = Char.IsNumber(e.KeyChar)) Then
            e.Handled = False
        ElseIf (boolIsNumberOrControlKey = Char.IsControl(e.KeyChar)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Numerator and denominator must be non-empty and not zero; the whole number only has to be
    ''' non-empty. MaxLength limits them to 2 and 5 digits, so CInt cannot overflow.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        ' Leading zeros are stripped before the empty check, so "007" passes while "0" and "000"
        ' are rejected.
        If txtNum.Text.Trim.TrimStart("0"c) = "" Then
            InvalidMessage(txtNum)
            Return False
        End If
        If txtDen.Text.Trim.TrimStart("0"c) = "" Then
            InvalidMessage(txtDen)
            Return False
        End If
        If ((txtWhl.Text.Trim = "")) Then
            InvalidMessage(txtWhl)
            Return False
        End If
        Return True
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireFraction1() As Fraction
        Dim fraction As Fraction = Nothing
        ' Empty boxes are set to "0" first, because CInt throws on an empty string; the
        ' whole-number part of this fraction is always 0.
        If (txtNum.Text.Trim = String.Empty) Then txtNum.Text = CStr(0)
        If (txtDen.Text.Trim = String.Empty) Then txtDen.Text = CStr(0)
        fraction = New Fraction(CInt(txtNum.Text.Trim), CInt(txtDen.Text.Trim), 0)
        Return fraction
    End Function

    Public Function AcquireFraction2() As Fraction
        Dim fraction As Fraction = Nothing
        If (txtWhl.Text = String.Empty) Then txtWhl.Text = CStr(0)
        ' Only the whole number is set here; numerator and denominator are passed as 0.
        fraction = New Fraction(0, 0, CInt(txtWhl.Text.Trim))
        Return fraction
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (Me.DialogResult = DialogResult.OK) Then
            If (Not IsValidEdit()) Then
                ' Cancelling the close keeps the dialog open, with the failing box already focused
                ' and selected by InvalidMessage.
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

End Class
End Namespace
