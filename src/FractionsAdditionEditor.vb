''' <summary>
''' Provides a dialog for editing the two mixed numbers of a fraction addition item, each shown as a
''' whole part, a numerator and a denominator. Setup fills the six text boxes from a FractionGroup,
''' and KeyPress filtering lets only digits and control keys through. When the dialog closes with
''' OK, the fields are validated and the close is cancelled on the first failure.
''' AcquireEditedValues then builds a new FractionGroup from the text boxes. Setup reads only the
''' group's first two fractions.
''' </summary>
Public Class FractionsAdditionEditor

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Dim ft As Font = System.Drawing.SystemFonts.MessageBoxFont
		' Replaces the designer font with the system message-box font face and style at 9 points.
		Me.Font = New Font(ft.Name, 9, ft.Style)
	End Sub

	''' <summary>
	''' Selects all of the first whole-number box on each activation, so typing replaces its
	''' contents.
	''' </summary>
	Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
		txtWhl1.Focus()
		txtWhl1.SelectionStart = 0
		txtWhl1.SelectionLength = txtWhl1.Text.Length
	End Sub

	Public Sub Setup(fractionValueGroup As Fractions.FractionGroup)
		' A zero whole part is shown as an empty box. For example, 0 and 3/4 fill the boxes with
		' "", "3" and "4", and AcquireEditedValues turns the empty box back into 0.
		If fractionValueGroup.Fractions(0).CardinalNumber = 0 Then
			txtWhl1.Text = String.Empty
		Else
			txtWhl1.Text = CStr(fractionValueGroup.Fractions(0).CardinalNumber)
		End If
		txtNum1.Text = CStr(fractionValueGroup.Fractions(0).Numerator)
		txtDen1.Text = CStr(fractionValueGroup.Fractions(0).Denominator)

		If fractionValueGroup.Fractions(1).CardinalNumber = 0 Then
			txtWhl2.Text = String.Empty
		Else
			txtWhl2.Text = CStr(fractionValueGroup.Fractions(1).CardinalNumber)
		End If
		txtNum2.Text = CStr(fractionValueGroup.Fractions(1).Numerator)
		txtDen2.Text = CStr(fractionValueGroup.Fractions(1).Denominator)

	End Sub

	Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNum2.KeyPress, txtDen2.KeyPress, txtNum1.KeyPress, txtDen1.KeyPress, txtWhl1.KeyPress, txtWhl2.KeyPress
		' Lets digits and control characters such as Backspace through and suppresses every other
		' key. Char.IsNumber also accepts other Unicode numeric characters, and pasted text skips
		' this handler, so IsValidEdit still has to check the fields.
		Select Case Char.IsNumber(e.KeyChar)
			Case True
				e.Handled = False
			Case Else
				Select Case Char.IsControl(e.KeyChar)
					Case True
						e.Handled = False
					Case Else
						e.Handled = True
				End Select
		End Select
	End Sub

	''' <summary>
	''' Checks numerators, denominators and whole numbers, and stops at the first failure so only one
	''' message appears. Whole numbers may be left blank.
	''' </summary>
	Private Function IsValidEdit() As Boolean

		' The whole-number boxes are checked with a second argument of 0 and the numerator and
		' denominator boxes with 1.
		If txtWhl1.Text <> "" AndAlso Not MyMath.Utilities.IsWholeNumber(txtWhl1.Text, 0) Then
			InvalidMessage(Me.txtWhl1)
			Return False
		End If
		If Not MyMath.Utilities.IsWholeNumber(txtNum1.Text, 1) Then
			InvalidMessage(Me.txtNum1)
			Return False
		End If
		If Not MyMath.Utilities.IsWholeNumber(txtDen1.Text, 1) Then
			InvalidMessage(Me.txtDen1)
			Return False
		End If

		If txtWhl2.Text <> "" AndAlso Not MyMath.Utilities.IsWholeNumber(txtWhl2.Text, 0) Then
			InvalidMessage(Me.txtWhl2)
			Return False
		End If
		If Not MyMath.Utilities.IsWholeNumber(txtNum2.Text, 1) Then
			InvalidMessage(Me.txtNum2)
			Return False
		End If
		If Not MyMath.Utilities.IsWholeNumber(txtDen2.Text, 1) Then
			InvalidMessage(Me.txtDen2)
			Return False
		End If

		Return True

	End Function

	Private Shared Sub InvalidMessage(txtBox As TextBox)
		MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
		txtBox.SelectionStart = 0
		' Selects up to 20 characters so the user can retype the bad value at once.
		txtBox.SelectionLength = 20
		txtBox.Focus()
	End Sub

	Public Function AcquireEditedValues() As Fractions.FractionGroup
		Dim fractionValueGroup As New Fractions.FractionGroup

		' CInt of an empty string throws, so empty whole-number boxes are set to 0 first. This
		' changes the visible text.
		If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)
		If txtWhl2.Text = String.Empty Then txtWhl2.Text = CStr(0)

		' The Fraction constructor takes the numerator, then the denominator, then the whole part.
		Dim tempFraction As New Fractions.Fraction(CInt(txtNum1.Text), _
												   CInt(txtDen1.Text), _
												   CInt(txtWhl1.Text))
		fractionValueGroup.Fractions.Add(tempFraction)
		tempFraction = New Fractions.Fraction(CInt(txtNum2.Text), _
												   CInt(txtDen2.Text), _
												   CInt(txtWhl2.Text))
		fractionValueGroup.Fractions.Add(tempFraction)

		Return fractionValueGroup

	End Function

	Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) _
	   Handles MyBase.FormClosing
		' Validation runs only when the dialog closes with OK; any other result closes without
		' checks. Setting e.Cancel keeps the dialog open so the user can correct the field.
		If Me.DialogResult = Windows.Forms.DialogResult.OK Then
			If Not IsValidEdit() Then e.Cancel = True
		End If
	End Sub

End Class
