' A dialog for changing one line's length: the text box accepts only digits and control keys, and
' closing with OK checks that the text is an integer from 25 to 1300, keeping the dialog open if
' it is not.
Option Strict On

Namespace Geometry
Public Class MeasuringLinesEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim  myFont As Font = SystemFonts.MessageBoxFont
        ' Same face and style as the message box font, fixed at 9 points.
        Font = New Font(myFont.Name, 9.0F, myFont.Style)

    End Sub

#Region "Events"
    ''' <summary>
    ''' Selecting all the text on activation lets the user type over the current length straight
    ''' away.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Select Case on a True constant runs the first Case whose test is True: digits and
        ' control keys such as Backspace pass, and every other key is swallowed.
        Const OnlyNumerals As Boolean = True
        Select Case OnlyNumerals
            Case Char.IsNumber(e.KeyChar) : e.Handled = False
            Case Char.IsControl(e.KeyChar) : e.Handled = False
            Case Else : e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The 25 and 1300 limits match the MinLength and MaxLength validator range; on failure the
    ''' text is selected again for retyping.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim Temp As Integer

        If Not (Integer.TryParse(TextBox1.Text, Temp)) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, System.Windows.Forms.Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Dim NewLineLength As Integer = CInt(TextBox1.Text)

        Select Case NewLineLength
            Case Is > 1300
                MsgBox("Value cannot be greater than 1300.", MsgBoxStyle.Exclamation, System.Windows.Forms.Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False
            Case Is < 25
                MsgBox("Value cannot be less than 25.", MsgBoxStyle.Exclamation, System.Windows.Forms.Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False
        End Select

        Return True

    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is checked; Cancel closes without validation.
        If DialogResult <> DialogResult.OK Then Return
        If Not IsValidEdit() Then e.Cancel = True

    End Sub
#End Region
End Class
End Namespace
