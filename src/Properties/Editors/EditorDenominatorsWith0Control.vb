' Lets the user pick a set of denominators by ticking checkboxes, and returns the choice as a
' pipe-separated string. The caller sets Denominators and EditorService, then calls Setup, which
' ticks the boxes whose text matches an entry. The OK button, by click or Enter, calls Close.
' Close rebuilds Denominators from the ticked boxes in their fixed array order and closes the
' drop-down.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorDenominatorsWith0Control
    ''' <summary>
    ''' Setup fills this with the thirty checkboxes in a fixed order, so Setup must run before Close
    ''' or any button handler.
    ''' </summary>
    Private arrChkBoxes As CheckBox()
    Friend Property EditorService As IWindowsFormsEditorService
    Friend Property Denominators As String = String.Empty
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9.
        Font = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
    End Sub

    Friend Sub Setup()
        arrChkBoxes = {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10, CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15, CheckBox16, CheckBox17, CheckBox18, CheckBox19, CheckBox20, CheckBox21, CheckBox22, CheckBox23, CheckBox24, CheckBox25, CheckBox26, CheckBox27, CheckBox28, CheckBox29, CheckBox30}
        Dim arr As String() = Denominators.Split("|"c)
        For y As Integer = 0 To arrChkBoxes.Length - 1
            ' Untick every box first, so no state from an earlier use carries over.
            arrChkBoxes(y).Checked = False
        Next
        Dim denominator As String = String.Empty
        ' Each entry ticks the first box whose text matches it exactly, and entries with no match
        ' are ignored; for example, "3|7" ticks the boxes labelled "3" and "7".
        For x As Integer = 0 To arr.Length - 1
            denominator = arr(x)
            For y As Integer = 0 To arrChkBoxes.Length - 1
                If arrChkBoxes(y).Text = denominator Then
                    arrChkBoxes(y).Checked = True
                    Exit For
                End If
            Next
        Next

    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Call Close()
    End Sub

    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter
                Call Close()
        End Select
    End Sub

    Private Sub Close()
        Dim x As Integer = 0
        Denominators = String.Empty
        For x = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(x).Checked = True Then
                Denominators += arrChkBoxes(x).Text & "|"
            End If
        Next
        ' Drop the trailing pipe, so "3|5|" becomes "3|5"; if no box is ticked, the result falls
        ' back to "2".
        If Denominators <> String.Empty Then
            Denominators = Denominators.Substring(0, Denominators.Length - 1)
        Else
            Denominators = CStr(2)
        End If
        EditorService.CloseDropDown()
    End Sub

    Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
        For x As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(x).Checked = False
        Next
    End Sub

    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
        For x As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(x).Checked = True
        Next
    End Sub
    Private Sub ButtonSelectAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonSelectAll.KeyUp
        ' These key handlers act only on Enter.
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
        For x As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(x).Checked = True
        Next
    End Sub
    Private Sub ButtonClearAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonClearAll.KeyUp
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
        For x As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(x).Checked = False
        Next
    End Sub

End Class
End Namespace
