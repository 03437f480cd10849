' Dialog for entering one fraction: Setup loads a fraction's numerator and denominator into two
' text boxes, and keystrokes are filtered to digits and control keys. Closing with OK runs
' validation, which cancels the close when either box is empty or zero. After the dialog has
' closed with OK, AcquireEditedValues builds the new Fraction from the box texts.
Namespace Fractions

Public Class EquivalentFractionsEditor

#Region " Fields "
#End Region ' Fields

#Region " Constructor "

    Public Sub New()

        InitializeComponent()

		Dim myFont As Font = SystemFonts.MessageBoxFont
		' Keeps the system message box font's face and style but fixes the size at 9 points.
		Font = New Font(myFont.Name, 9, myFont.Style)
	End Sub

#End Region ' Constructor

#Region " Methods "

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtNum1.Focus()
        txtNum1.SelectionStart = 0
        ' Selecting the whole numerator text on activation lets the first keystroke replace the
        ' current value.
        txtNum1.SelectionLength = txtNum1.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        txtNum1.Text = fraction.Numerator
        txtDen1.Text = fraction.Denominator
    End Sub

	Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDen1.KeyPress, txtNum1.KeyPress

		Dim validkeys As Boolean = True

		' Digits and control characters such as Backspace pass through, and any other key is
		' swallowed.
		If validkeys = Char.IsNumber(e.KeyChar) Then
			'If validkeys = True then you are pressing a valid key
			e.Handled = False
		ElseIf validkeys = Char.IsControl(e.KeyChar) Then
			e.Handled = False
		Else
			'e.handled=True cancels this keypress event
			e.Handled = True
		End If

	End Sub

    ''' <summary>
    ''' Empty or a zero value is refused; with MaxLength 2 and digit-only keys the largest value is 99.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If txtNum1.Text = "" Or Val(txtNum1.Text) = 0 Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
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
        ' CInt relies on the closing validation having passed, so call this only after the dialog
        ' has closed with OK.
        Dim fraction As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text))
        Return fraction
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Validation runs only for OK, so Cancel closes without checks, and a failed check keeps
        ' the dialog open with focus on the offending box.
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

#End Region ' Methods

End Class

End Namespace
