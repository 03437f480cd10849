' A drop-down editor shows eight checkboxes and converts between them and a pipe-delimited
' Denominators string. The host sets EditorService and Denominators, then calls Setup to check the
' matching boxes. The OK button, by click or Enter, rebuilds the string from the checked boxes and
' closes the drop-down. Setup must run before Close, which reads the array Setup builds.
Namespace Properties.Editors
Public Class EditorDenominatorsHundredthsControl

    Dim arrChkBoxes As CheckBox()

    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService

    Friend Property Denominators() As String = String.Empty

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim systemfont As System.Drawing.Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(systemfont.Name, CSng(9.0#), systemfont.Style)
    End Sub

    Friend Sub Setup()
        ' This order sets the order in which Close writes checked values back.
        arrChkBoxes = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8}

        Dim delimiters As Char() = {"|"c}
        Dim denoms As [String]() = Denominators.Split(delimiters)
        Dim denom As [String]

        'Clears off any initial checks (important!)
        For x As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(x).Checked = False
        Next

        denom = String.Empty
        ' Each part checks at most the first box with exactly that text, and parts with no match
        ' are ignored, so "2|5" checks the boxes whose text is "2" and "5".
        For y As Integer = 0 To denoms.Length - 1
            denom = denoms(y)

            For z As Integer = 0 To arrChkBoxes.Length - 1
                If arrChkBoxes(z).Text = denom Then
                    arrChkBoxes(z).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.Close()
        End If
    End Sub

    Private Sub Close()
        Dim n As Integer = 0
        Denominators = String.Empty

        For n = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(n).Checked = True Then
                Denominators += arrChkBoxes(n).Text & "|"
            End If
        Next

        If Denominators <> String.Empty Then
            ' Drops the trailing pipe, so "2|4|" becomes "2|4".
            Denominators = Denominators.Substring(0, Denominators.Length - 1)
        Else
            ' With no box checked, the value becomes "2" instead of empty.
            Denominators = CStr(2)
        End If

        Me.EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
