' Dialog for entering two whole numbers, one in TextBox1 and one in TextBox2, which
' CountUpDownExercise.Edit fills from and reads back into the value set's CountFrom and CountBy.
' Typing is filtered key by key to digits, control keys and the minus sign. Closing with OK parses
' both boxes and keeps the form open until both pass.
Namespace Numeration
Public Class CountUpDownEditor

#Region " Variable Declarations "
#End Region

#Region " Construction and Disposal "
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' Adjust regarding user's font setting
        Dim myFont As Font = SystemFonts.MessageBoxFont()
        ' Keeps the family and style of the system message box font but fixes the size at 9
        ' points.
        Me.Font = New Font(myFont.Name, 9, myFont.Style)
    End Sub


#End Region

#Region " Event Implementations "

    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Selects all of TextBox1 each time the form activates, so typing replaces the shown
        ' value.
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Only an OK close is validated; any other close goes ahead without checks.
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim ok As Boolean = True
        ' Comparing with ok, which is True, is the same as testing each condition directly. A
        ' minus is accepted at any position, so text such as 5-3 can still reach IsValidEdit.
        If ok = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf ok = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf ok = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim aNum As Integer
        ' Trimming lets surrounding spaces pass, while an empty box fails TryParse. TextBox2 is
        ' only checked once TextBox1 parses, so just the first failing box gets the message and
        ' the caret.
        If Not Integer.TryParse(Me.TextBox1.Text.Trim, aNum) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If

        If Not Integer.TryParse(Me.TextBox2.Text.Trim, aNum) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 0
            Me.TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

#End Region

End Class
End Namespace
