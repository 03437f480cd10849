' A drop-down editor panel that lets the user pick percent values with 25 checkboxes and returns
' them as one pipe-separated string. The caller sets Percents and EditorService, then calls Setup,
' which builds the checkbox array and checks each box whose text matches a value in Percents. The
' OK button, by click or Enter, runs Close, which rebuilds Percents from the checked boxes and
' closes the drop-down. The select-all and clear buttons set every box at once.
Namespace Properties.Editors
Public Class EditorPercentControl

    Friend arrChkBoxes() As CheckBox
    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService


    Friend Property Percents As String = String.Empty

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim fw As Font = SystemFonts.MessageBoxFont
        ' Keeps the message box font's family and style but fixes the size at 9 points.
        Me.Font = New Font(fw.Name, 9.0!, fw.Style)
    End Sub


    Friend Sub Setup()
        ' Setup must run before any button handler, since every handler loops over this array.
        arrChkBoxes = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8, _
                                      CheckBox9, CheckBox10, CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15, _
                                      CheckBox16, CheckBox17, CheckBox18, CheckBox19, CheckBox20, CheckBox21, CheckBox22, _
                                      CheckBox23, CheckBox24, CheckBox25}

        Dim strNumbers() As String
        Dim chDelimiter As Char
        Dim v As Integer


        chDelimiter = "|"c
        ' For example, "10|25" splits into the values "10" and "25".
        strNumbers = Percents.Split(chDelimiter)

        ' Unchecks every box first, so only values present in Percents end up checked.
        For v = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(v).Checked = False
        Next

        Dim strNumber As String = String.Empty
        Dim x As Integer

        Dim z As Integer
        For x = 0 To strNumbers.Length - 1
            strNumber = strNumbers(x)
            For z = 0 To arrChkBoxes.Length - 1
                ' Matching is exact text comparison, so a value with no matching box is ignored.
                If arrChkBoxes(z).Text = strNumber Then
                    arrChkBoxes(z).Checked = True
                    Exit For
                End If
            Next
        Next

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.Close()
        End If
    End Sub

    Private Sub Close()
        Dim x As Integer = 0
        Percents = String.Empty

        For x = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(x).Checked = True Then
                ' The output order follows the array order, not the order of the incoming Percents
                ' string.
                Percents &= arrChkBoxes(x).Text & "|"
            End If
        Next

        If Percents <> String.Empty Then
            ' Drops the trailing pipe, so "10|25|" becomes "10|25".
            Percents = Percents.Substring(0, Percents.Length - 1)
        Else
            ' With no box checked, the result falls back to "10".
            Percents = CStr(10)
        End If


        ' EditorService must already be set by the caller.
        Me.EditorService.CloseDropDown()

    End Sub

    Private Sub ButtonSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSelectAll.Click
        Dim x As Integer
        For x = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(x).Checked = True
        Next
    End Sub
    Private Sub ButtonSelectKeyUp_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonSelectAll.KeyUp
        Dim x As Integer
        If e.KeyCode = Keys.Enter Then

            For x = 0 To arrChkBoxes.Length - 1
                arrChkBoxes(x).Checked = True
            Next
        End If
    End Sub

    Private Sub ButtonClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClear.Click
        Dim x As Integer
        For x = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(x).Checked = False
        Next
    End Sub

    Private Sub ButtonClear_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonClear.KeyUp
        Dim x As Integer
        If e.KeyCode = Keys.Enter Then
            For x = 0 To arrChkBoxes.Length - 1
                arrChkBoxes(x).Checked = False
            Next
        End If
    End Sub
End Class
End Namespace
