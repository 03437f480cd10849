' Edits a pair of mixed fractions in a dialog. Setup copies the first two fractions of a
' FractionGroup into six text boxes, and the key filter lets through only digits and control keys.
' Closing with OK runs IsValidEdit, which keeps the form open on an empty or zero numerator or
' denominator. AcquireEditedValues then reads the boxes back into a new two-fraction group.
Imports ZallaLor.MathResourceStudio7.Fractions.FractionGroup

Namespace Fractions
Public Class ComparingFractionsEditor
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' MUST stay here, after InitializeComponent.
        ' Add any initialization after the InitializeComponent() call.
        Dim objFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font's name and style but fixes the size at 9 points.
        Me.Font = New Font(objFont.Name, 9, objFont.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' Selecting all the text on every activation means typing replaces the first whole part
        ' rather than appending to it.
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    Public Sub Setup(ByVal fractionValueGroup As FractionGroup)

        ' A whole part of 0 is shown as an empty box, and AcquireEditedValues turns an empty box
        ' back into 0.
        If fractionValueGroup.Fractions(0).CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = fractionValueGroup.Fractions(0).CardinalNumber
        End If

        txtNum1.Text = fractionValueGroup.Fractions(0).Numerator
        txtDen1.Text = fractionValueGroup.Fractions(0).Denominator

        If fractionValueGroup.Fractions(1).CardinalNumber = 0 Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = fractionValueGroup.Fractions(1).CardinalNumber
        End If

        txtNum2.Text = fractionValueGroup.Fractions(1).Numerator
        txtDen2.Text = fractionValueGroup.Fractions(1).Denominator
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtWhl1.KeyPress, txtNum1.KeyPress, txtDen1.KeyPress, txtWhl2.KeyPress, txtNum2.KeyPress, txtDen2.KeyPress

        Const boolWholeNumbersOnly As Boolean = True
        ' Select Case on a True constant runs the first Case whose expression is True, so digits
        ' and control keys such as Backspace pass and every other key is swallowed.
        Select Case boolWholeNumbersOnly

            Case Char.IsNumber(e.KeyChar)
                e.Handled = False

            Case Char.IsControl(e.KeyChar)
                e.Handled = False

            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Function IsValidEdit() As Boolean

        ' Numerators are rejected only when exactly "0", while denominators reject any all-zero
        ' text such as "000" via TrimStart.
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) Then
            InvalidMessage(txtNum1)
            Return False

        ElseIf txtDen1.Text = "" Or txtDen1.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtDen1)
            Return False

        ElseIf txtNum2.Text = "" Or txtNum2.Text = CStr(0) Then
            InvalidMessage(txtNum2)
            Return False

        ElseIf txtDen2.Text = "" Or txtDen2.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtDen2)
            Return False
        Else
            Return True
        End If

    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.",
               MsgBoxStyle.Exclamation+MsgBoxStyle.OkOnly,
               Application.ProductName)

        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub

    Public Function AcquireEditedValues() As FractionGroup
        Dim editedFractionGroup = New FractionGroup()

        ' Writing "0" into the box first keeps the CInt call below from receiving an empty string.
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = 0
        If txtWhl2.Text = String.Empty Then txtWhl2.Text = 0

        Dim editedFraction = New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        editedFractionGroup.Fractions.Add(editedFraction)

        editedFraction = New Fraction(CInt(txtNum2.Text), CInt(txtDen2.Text), CInt(txtWhl2.Text))
        editedFractionGroup.Fractions.Add(editedFraction)

        Return editedFractionGroup
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated, so any other result closes without checks.
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
End Class
End Namespace
