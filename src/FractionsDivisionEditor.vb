' Provides a modal dialog for entering the two mixed numbers of a division exercise. Setup copies
' an existing FractionGroup into six text boxes, key filtering keeps typed input to digits, and
' closing with OK is blocked until every numerator and denominator is non-zero. After the dialog
' returns OK, the caller reads the values back with AcquireEditedValues, which builds a new
' FractionGroup holding the first fraction and then the second.
Imports ZallaLor.MathResourceStudio7.Fractions

Public Class FractionsDivisionEditor

#Region " CONSTRUCTOR "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim font As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message box font face and style but fixes the size at 9 points.
        Me.Font = New Font(font.Name, 9, font.Style)

    End Sub
#End Region 'CONSTRUCTOR

#Region " FORM "

    ''' <summary>
    ''' Each time the dialog is activated, the first whole-number box is focused with its text
    ''' selected, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = Me.txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' Expects at least two fractions in the group; a whole part of 0 is shown as a blank box
    ''' rather than the digit.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As FractionGroup)
        If fractionValueGroup.Fractions(0).CardinalNumber = 0 Then
            Me.txtWhl1.Text = String.Empty
        Else
            Me.txtWhl1.Text = fractionValueGroup.Fractions(0).CardinalNumber
        End If
        Me.txtNum1.Text = fractionValueGroup.Fractions(0).Numerator
        Me.txtDen1.Text = fractionValueGroup.Fractions(0).Denominator
        If fractionValueGroup.Fractions(1).CardinalNumber = 0 Then
            Me.txtWhl2.Text = String.Empty
        Else
            Me.txtWhl2.Text = fractionValueGroup.Fractions(1).CardinalNumber
        End If
        Me.txtNum2.Text = fractionValueGroup.Fractions(1).Numerator
        Me.txtDen2.Text = fractionValueGroup.Fractions(1).Denominator
    End Sub

    ''' <summary>
    ''' Shared by all six boxes; digits and control keys such as Backspace pass through, and every
    ''' other typed key is discarded, so a minus sign or decimal point cannot be typed.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl1.KeyPress, txtNum1.KeyPress, txtDen1.KeyPress, txtWhl2.KeyPress, txtNum2.KeyPress, txtDen2.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar) 'ALLOW BACKSPACE, ESC, ENTER, ETC
                e.Handled = False
            Case Else
                e.Handled = True 'Reject this key.
        End Select
    End Sub

    ''' <summary>
    ''' Checks the numerator and denominator boxes in order and reports only the first failing one.
    ''' Whole-number boxes are not checked, since a blank whole part means 0. Val turns "00" into 0,
    ''' so that entry is rejected like an empty box.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If txtNum1.Text = "" Or Val(txtNum1.Text) = 0 Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
            InvalidMessage(txtDen1)
            Return False
        ElseIf txtNum2.Text = "" Or Val(txtNum2.Text) = 0 Then
            InvalidMessage(txtNum2)
            Return False
        ElseIf txtDen2.Text = "" Or Val(txtDen2.Text) = 0 Then
            InvalidMessage(txtDen2)
            Return False
        Else
            Return True
        End If
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As System.Windows.Forms.TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As FractionGroup
        Dim exerciseEditedValues As New FractionGroup
        ' Blank whole parts are written back as 0 so the Integer conversions below succeed, which
        ' also changes what those boxes show.
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = 0
        End If
        If txtWhl2.Text = String.Empty Then
            txtWhl2.Text = 0
        End If
        Dim f1 As Fraction = New Fraction(CType(txtNum1.Text, Integer), CType(txtDen1.Text, Integer), CType(txtWhl1.Text, Integer))
        exerciseEditedValues.Fractions.Add(f1)
        Dim f2 As Fraction = New Fraction(CType(txtNum2.Text, Integer), CType(txtDen2.Text, Integer), CType(txtWhl2.Text, Integer))
        exerciseEditedValues.Fractions.Add(f2)
        Return exerciseEditedValues
    End Function

    ''' <summary>
    ''' Validation runs only when the dialog closes with OK; cancelling the close keeps the dialog
    ''' open with the failing box focused.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region 'FORM


End Class
