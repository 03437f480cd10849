Option Explicit On
Option Strict On

Public Class PercentDecimalsEditor
    Public Sub New()
        InitializeComponent()
        ' Keeps the system message-box font face and style but fixes the size at 9 points, the
        ' size the designer layout was built for.
        Dim font As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(font.Name, 9.0!, font.Style)
    End Sub

    ''' <summary>
    ''' Activated fires every time the dialog becomes active. A length of 10 is past txtWhl1's
    ''' MaxLength of 4, so the whole value is selected and typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = 10
    End Sub

    ''' <summary>
    ''' Takes a Fraction and extracts the individual values.
    ''' </summary>
    ''' <param name="fraction">A Fraction, holding a Numerator, Denominator and Whole number.</param>
    ''' <remarks></remarks>
    Public Sub Setup(ByVal fraction As Fractions.Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException(NameOf(fraction))
        End If

        ' A zero whole part is shown as an empty box; AcquireEditedValues turns an empty box back
        ' into 0.
        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If

        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    ''' <summary>
    ''' Only allow change if a digit was entered (or it was a "control character").
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Only allow change if a digit was entered (or it was a "control character").</remarks>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDen1.KeyPress, txtNum1.KeyPress, txtWhl1.KeyPress
        Const allow As Boolean = True
        ' Only digits and control keys such as Backspace get through, so there is no way to type a
        ' minus sign or decimal point.
        If allow = (e.KeyChar >= "0"c And e.KeyChar <= "9"c) Then
            e.Handled = False
        ElseIf allow = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty whole-number box is allowed because an empty box becomes 0 when read.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If Not MyMath.Utilities.IsWholeNumber(txtNum1.Text, 1) Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf Not MyMath.Utilities.IsWholeNumber(txtDen1.Text, 1) Then
            InvalidMessage(txtDen1)
            Return False
        ElseIf txtWhl1.Text <> "" AndAlso Not MyMath.Utilities.IsWholeNumber(txtWhl1.Text, 0) Then
            InvalidMessage(txtWhl1)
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

    ''' <summary>
    ''' Obtains the edited values from the text boxes and returns a Fraction.
    ''' </summary>
    ''' <returns>A Fraction to replace an existing exercise value set.</returns>
    Public Function AcquireEditedValues() As Fractions.Fraction
        ' Writing "0" back into the box keeps CInt from failing on an empty string.
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = CStr(0)
        End If

        Dim fraction As New Fractions.Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        Return fraction
    End Function

    ''' <summary>
    ''' Validation runs only for OK; cancelling the close keeps the dialog open, so ShowDialog
    ''' returns OK only with accepted values.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
