' Edits a group of three fractions in a dialog. The first fraction is a mixed number in whole,
' numerator and denominator boxes, the second is a decimal and the third is a percent. Setup fills
' the boxes from a FractionGroup, and the key handlers filter what can be typed. When the dialog
' closes with OK, IsValidEdit runs and can keep it open. AcquireEditedValues then builds a new
' FractionGroup in the same order that Setup reads it.
Namespace Fractions
Public Class ComparingFractionalValuesEditor

    Public Sub New()
        InitializeComponent()
        'The default font at design time in VS2017 is appearing as 9.75. This should be 9 pt.
        Dim defaultMessageFont As Font = SystemFonts.MessageBoxFont
        ' Set after InitializeComponent so it replaces the designer font, keeping the system
        ' message-box font's name and style.
        Font = New Font(defaultMessageFont.Name, 9, defaultMessageFont.Style)
    End Sub

    ''' <summary>
    ''' On every activation the whole-number box gets focus with its text selected, so typing
    ''' replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        txtWhl.Focus()
        txtWhl.SelectionStart = 0
        txtWhl.SelectionLength = txtWhl.Text.Length
    End Sub

    ''' <summary>
    ''' Reads Fractions(0) to Fractions(2), so the group needs at least three entries; a zero whole
    ''' number shows as an empty box rather than "0".
    ''' </summary>
    Sub Setup(fractionValueGroup As FractionGroup)
        Dim value As FractionGroup = fractionValueGroup
        If value.Fractions(0).CardinalNumber = 0 Then
            txtWhl.Text = String.Empty
        Else
            txtWhl.Text = value.Fractions(0).CardinalNumber
        End If
        txtNum.Text = value.Fractions(0).Numerator
        txtDen.Text = value.Fractions(0).Denominator

        ' The decimal is shown with three places and the percent with one, both in the current
        ' culture's number format.
        txtDecimal.Text = value.Fractions(1).ToDecimal.ToString("N3", Globalization.CultureInfo.CurrentCulture)
        txtPercent.Text = value.Fractions(2).ToPercent.ToString("N1", Globalization.CultureInfo.CurrentCulture)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object,
                             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                             Handles txtWhl.KeyPress, txtNum.KeyPress, txtDen.KeyPress
        ' Select Case True runs the first Case whose expression is True; digits and control keys
        ' such as Backspace pass, and any other key is swallowed by setting Handled.
        Dim IsNumber As Boolean = True
        Select Case IsNumber
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox_KeyPress2(ByVal sender As Object,
                             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                             Handles txtPercent.KeyPress, txtDecimal.KeyPress
        Dim IsNumber As Boolean = True
        Select Case IsNumber
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            ' Same filter as the whole-number and fraction boxes, but also lets through whatever
            ' MyMath.Utilities.IsDecimalSeparator accepts.
            Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Checks numerator, denominator, decimal and percent in that order and stops at the first
    ''' failure; the whole-number box is not checked.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If txtNum.Text = "" Or Val(txtNum.Text) = 0 Then
            InvalidMessage(txtNum)
            Return False
        End If
        If txtDen.Text = "" Or Val(txtDen.Text) = 0 Then
            InvalidMessage(txtDen)
            Return False
        End If
        If txtDecimal.Text = "" Or txtDecimal.Text = "0" Then
            InvalidMessage(txtDecimal)
            Return False
        End If
        Dim value As Decimal
        ' Text such as "0.0" gets past the check above but fails here because its parsed value is
        ' not above zero.
        If Not Decimal.TryParse(txtDecimal.Text.Trim(), value) OrElse value <= 0 Then
            InvalidMessage(txtDecimal)
            Return False
        End If
        If txtPercent.Text = "" Or txtPercent.Text = "0" Then
            InvalidMessage(txtPercent)
            Return False
        End If
        If Not Decimal.TryParse(txtPercent.Text.Trim(), value) OrElse value <= 0 Then
            InvalidMessage(txtPercent)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Selects up to the first 20 characters before focusing, so the bad entry can be retyped
    ''' directly.
    ''' </summary>
    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As FractionGroup
        Dim value As New FractionGroup
        ' An empty whole-number box becomes 0 before the CInt conversions below.
        If txtWhl.Text = String.Empty Then txtWhl.Text = 0
        If txtDen.Text = String.Empty Then txtDen.Text = 0
        Dim fraction1 = New Fraction(CInt(txtNum.Text), CInt(txtDen.Text), CInt(txtWhl.Text))
        value.Fractions.Add(fraction1)
        'do not truncate the decimals. We want everything in thousandths.
        Dim decimalNotation As Decimal
        If Decimal.TryParse(txtDecimal.Text.Trim(), decimalNotation) Then
            ' Splits off the integer part, e.g. 2.375 gives cardinal 2 and remainder 0.375, which
            ' is converted with tolerance 0.001.
            Dim cardinalNum As Integer = Math.Truncate(decimalNotation)
            Dim decv = Decimal.Subtract(decimalNotation, cardinalNum)
            Dim num2, den2 As Int64
            If decv <> 0 Then
                MyMath.Utilities.Decimal_to_Fraction(decv, num2, den2, 0.001D)
            Else
                ' A value with no remainder, such as 3, is stored as Fraction(1, 1, 3).
                num2 = 1
                den2 = 1
            End If
            fraction1 = New Fraction(num2, den2, cardinalNum)
            value.Fractions.Add(fraction1)
        Else
            ' Unparseable text falls back to Fraction(1, 1, 0).
            fraction1 = New Fraction(1, 1, 0)
            value.Fractions.Add(fraction1)
        End If

        ' do not truncate the decimals.
        Dim percentage As Decimal
        If Decimal.TryParse(txtPercent.Text.Trim(), percentage) Then
            ' The percent is divided by 100 before the same split, e.g. 150 gives 1.5, cardinal 1
            ' and remainder 0.5.
            Dim myDecimalValue As Decimal = percentage * 0.01
            Dim cardinalNum As Integer = Math.Truncate(myDecimalValue)
            Dim decv As Decimal = Decimal.Subtract(myDecimalValue, cardinalNum)
            Dim num2, den2 As Int64
            If decv <> 0 Then
                MyMath.Utilities.Decimal_to_Fraction(decv, num2, den2, 0.001D)
            Else
                num2 = 1
                den2 = 1
            End If
            fraction1 = New Fraction(num2, den2, cardinalNum)
            value.Fractions.Add(fraction1)
        Else
            fraction1 = New Fraction(1, 1, 0)
            value.Fractions.Add(fraction1)
        End If
        Return value
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; cancelling FormClosing keeps the dialog open for
        ' correction.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim IsValidEdit As Boolean = Me.IsValidEdit()
            If IsValidEdit = False Then e.Cancel = True
        End If
    End Sub

End Class
End Namespace
