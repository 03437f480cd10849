''' <summary>
''' Sets up a form whose numeric text boxes accept only digit and control keys and fall back to 1
''' when left empty or "0".
''' </summary>
Public Class FormTesting

    Sub New()
        InitializeComponent()
        Dim F = SystemFonts.MessageBoxFont()
        ' Keeps the system message-box font's name and style but fixes the size at 9 points.
        Me.Font = New Font(F.Name, 9, F.Style)
    End Sub
    Private Sub FormTesting_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Starts the delay list on its first entry.
        ComboBoxSetDelay.SelectedIndex = 0
    End Sub
    Private Sub TextBoxDesignElements_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxDesignElements.KeyDown
    End Sub
    Private Sub TextBoxDesignElements_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxGenerateAll.KeyPress, TextBoxDocuments.KeyPress, TextBoxSections.KeyPress, TextBoxDesignElements.KeyPress, TextBoxExerciseSets.KeyPress
        ' Digits and control keys such as Backspace get through; any other character is marked
        ' handled, so it never reaches the box.
        Select Case Char.IsNumber(e.KeyChar)
            Case Is = True
                e.Handled = False
            Case Else
                If Char.IsControl(e.KeyChar) = True Then
                    e.Handled = False
                Else
                    e.Handled = True
                End If
        End Select
    End Sub
    Private Sub TextBoxDesignElements_LostFocus(sender As Object, e As EventArgs) Handles TextBoxGenerateAll.LostFocus, TextBoxDocuments.LostFocus, TextBoxSections.LostFocus, TextBoxDesignElements.LostFocus, TextBoxExerciseSets.LostFocus
        Dim T As TextBox = CType(sender, TextBox)
        ' An empty box or a plain "0" becomes "1" when focus leaves.
        If T.Text = String.Empty Or T.Text = CStr(0) Then T.Text = 1
    End Sub
End Class
