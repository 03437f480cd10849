Option Explicit On
Option Strict On

Imports System.ComponentModel

Namespace Fractions

Public Class MixedToImproperEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim fontOld As Font = SystemFonts.MessageBoxFont
        ' This replaces the designer font with the system message box font family at 9 points,
        ' keeping its style.
        Me.Font = New Font(fontOld.Name, 9.0!, fontOld.Style)

    End Sub

    ''' <summary>
    ''' Activated runs each time the form regains focus, so the whole-number text is reselected
    ''' every time.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        'Initial focus on the first text box.
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    Public Sub Setup(fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException(NameOf(fraction))
        ' A zero cardinal shows as an empty box, and AcquireEditedValues turns an empty box back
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
    ''' Select Case on a Boolean compares each Case with validNumeric, which is True, so Case
    ''' validNumeric matches when the test is True. Digits and control keys such as Backspace pass
    ''' through. Every other key is swallowed.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDen1.KeyPress, txtNum1.KeyPress, txtWhl1.KeyPress
        Dim validNumeric As Boolean = True

        'Allow only whole numbers to be entered into ANY of the text boxes on this form.
        Select Case Char.IsNumber(e.KeyChar)
            Case validNumeric
                e.Handled = False
                Exit Sub
            Case Else
                'do nothing
        End Select

        Select Case Char.IsControl(e.KeyChar)
            Case validNumeric
                e.Handled = False
                Exit Sub
            Case Else
                'do nothing
        End Select

        'If it is anything else then negate it's action.
        e.Handled = True
    End Sub

    Private Function IsValidEdit() As Boolean

        Dim value As Integer

        'Check for valid whole number. An empty box is allowed...
        If txtWhl1.Text <> "" AndAlso Not Integer.TryParse(txtWhl1.Text, value) Then
            InvalidMessage(txtWhl1)
            Return False
        End If

        'Check for valid numerator. If invalid, display error message...
        If Not Integer.TryParse(txtNum1.Text, value) OrElse value <= 0 Then
            InvalidMessage(txtNum1)
            Return False
        End If

        'Check for valid denominator. If invalid, display error message...
        If Not Integer.TryParse(txtDen1.Text, value) OrElse value <= 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If

        Return True
    End Function

    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        ' The selection length of 20 exceeds MaxLength 2, which selects the whole entry.
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Call only after the dialog closed with OK. An empty whole-number box is written back as "0"
    ''' before conversion.
    ''' </summary>
    Public Function AcquireEditedValues() As Fraction
        'Ensure a known value for zero.
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)

        'Create a new improper fraction 
        Dim fraction As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))

        Return fraction
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' OK is cancelled while the numerator or denominator is not a number greater than zero, or
        ' the whole number is not a number, so the dialog stays open. Cancel and the close box skip
        ' validation.
        If ((Me.DialogResult = DialogResult.OK) AndAlso (Not IsValidEdit())) Then e.Cancel = True
    End Sub

End Class
End Namespace
