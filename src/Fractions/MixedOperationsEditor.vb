' A dialog that edits two mixed fractions, each shown as whole, numerator and denominator text
' boxes. Setup fills the boxes from two Fraction objects, and AcquireFraction1 and
' AcquireFraction2 build new Fraction objects from the boxes. Keystrokes are filtered to digits
' and control keys. When the form closes with an OK result, validation keeps it open while any
' numerator or denominator is blank or zero.
Namespace Fractions
Public Class MixedOperationsEditor
    Sub New()
        ' This call is required by the designer
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = New Font(SystemFonts.MessageBoxFont.Name, 9, SystemFonts.MessageBoxFont.Style)
    End Sub
    ''' <summary>
    ''' Runs on every activation, focusing and selecting the first whole-number box so typing
    ''' replaces its text.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        ' Highlight the default entry.
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' A whole part of zero is shown as an empty box rather than "0", so 0 3/4 loads as blank, 3,
    ''' 4.
    ''' </summary>
    Public Sub Setup(fraction1 As Fraction, fraction2 As Fraction)

        If fraction1 Is Nothing Then
            Throw New ArgumentNullException(NameOf(fraction1))
        End If
        If fraction2 Is Nothing Then
            Throw New ArgumentNullException(NameOf(fraction2))
        End If
        If fraction1.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = fraction1.CardinalNumber
        End If
        txtNum1.Text = fraction1.Numerator
        txtDen1.Text = fraction1.Denominator

        If (fraction2.CardinalNumber = 0) Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = fraction2.CardinalNumber
        End If
        txtNum2.Text = fraction2.Numerator
        txtDen2.Text = fraction2.Denominator
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl2.KeyPress, txtNum2.KeyPress, txtNum1.KeyPress, txtWhl1.KeyPress, txtDen1.KeyPress, txtDen2.KeyPress
        ' Allow numbers. Other character get rejected.
        Dim FirstTime As Boolean = True
        ' FirstTime is always True, so the first Case whose test is True wins: digits and control
        ' keys such as Backspace pass, and anything else is dropped by setting Handled.
        Select Case FirstTime
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Checks run in the order numerator 1, denominator 1, numerator 2, denominator 2 and stop at
    ''' the first blank or zero value, so only one message appears. The whole-number boxes are not
    ''' checked.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If (txtNum1.Text = "" Or Val(txtNum1.Text) = 0) Then
            InvalidMessage(txtNum1)
            Return False
        End If
        If (txtDen1.Text = "" Or Val(txtDen1.Text) = 0) Then
            InvalidMessage(txtDen1)
            Return False
        End If
        If (txtNum2.Text = "" Or Val(txtNum2.Text) = 0) Then
            InvalidMessage(txtNum2)
            Return False
        End If
        If (txtDen2.Text = "" Or Val(txtDen2.Text) = 0) Then
            InvalidMessage(txtDen2)
            Return False
        End If
        Return True
    End Function
    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        ' Selects up to 20 characters from the start so the user can retype the value.
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub
    Public Function AcquireFraction1() As Fraction
        Dim TheFraction As Fraction = Nothing
        ' Blank boxes are written back as 0 before conversion, so the form's boxes visibly change.
        ' The Fraction is built from numerator, denominator and whole, in that order.
        If txtNum1.Text.Trim = String.Empty Then
            txtNum1.Text = 0
        End If
        If txtDen1.Text.Trim = String.Empty Then
            txtDen1.Text = 0
        End If
        If txtWhl1.Text.Trim = String.Empty Then
            txtWhl1.Text = 0
        End If
        TheFraction = New Fraction(CInt(txtNum1.Text.Trim), CInt(txtDen1.Text.Trim), CInt(txtWhl1.Text.Trim))
        Return TheFraction
    End Function
    Public Function AcquireFraction2() As Fraction
        Dim TheFraction As Fraction = Nothing
        If txtNum2.Text.Trim = String.Empty Then
            txtNum2.Text = 0
        End If
        If txtDen2.Text.Trim = String.Empty Then
            txtDen2.Text = 0
        End If
        If txtWhl2.Text.Trim = String.Empty Then
            txtWhl2.Text = 0
        End If
        TheFraction = New Fraction(CInt(txtNum2.Text.Trim), CInt(txtDen2.Text.Trim), CInt(txtWhl2.Text.Trim))
        Return TheFraction
    End Function
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK result is validated, so other results close without checks.
        If (Me.DialogResult = System.Windows.Forms.DialogResult.OK) Then
            If Not Me.IsValidEdit Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
