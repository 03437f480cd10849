' Presents twelve check boxes in a property-grid drop-down for picking units. The caller sets
' Units as a pipe-separated list and sets EditorService, then calls Setup to tick the boxes whose
' text matches. OK, by click or by Enter, rebuilds Units from the ticked boxes and closes the
' drop-down. Setup must run before any button handler, since it fills arrChkBoxes.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorMoneyUnitsControl
    Private arrChkBoxes() As CheckBox
    Friend Property EditorService As IWindowsFormsEditorService
    Friend Property Units As String = String.Empty
    Public Sub New()
        InitializeComponent()

        Dim dialogFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font's name and style but fixes the size at 9 points.
        Font = New Font(dialogFont.Name, 9, dialogFont.Style)
    End Sub
    Friend Sub Setup()
        ReDim arrChkBoxes(11)
        arrChkBoxes(0) = CheckBox1
        arrChkBoxes(1) = CheckBox2
        arrChkBoxes(2) = CheckBox3
        arrChkBoxes(3) = CheckBox4
        arrChkBoxes(4) = CheckBox5
        arrChkBoxes(5) = CheckBox6
        arrChkBoxes(6) = CheckBox7
        arrChkBoxes(7) = CheckBox8
        arrChkBoxes(8) = CheckBox9
        arrChkBoxes(9) = CheckBox10
        arrChkBoxes(10) = CheckBox11
        arrChkBoxes(11) = CheckBox12

        ' An empty Units splits into one empty entry, which only ticks a box whose text is empty.
        Dim arrUnits() As String = Units.Split("|"c)
        Dim strUnit As String
        Dim intC1 As Integer
        For intC1 = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(intC1).Checked = False
        Next
        strUnit = String.Empty
        For intC1 = 0 To arrUnits.Length - 1
            strUnit = arrUnits(intC1)
            For intC2 As Integer = 0 To arrChkBoxes.Length - 1
                ' Matching is exact and case-sensitive, so names that match no box text are
                ' silently dropped.
                If arrChkBoxes(intC2).Text = strUnit Then
                    arrChkBoxes(intC2).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Close()
    End Sub
    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Close()
        End If
    End Sub
    Private Sub Close()
        Dim intC1 As Integer = 0
        Units = String.Empty
        ' Output follows box order, not input order: ticked boxes "a" and "c" give "a|c|", and the
        ' next step trims this to "a|c".
        For intC1 = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(intC1).Checked Then
                Units = Units & arrChkBoxes(intC1).Text & "|"
            End If
        Next
        If Units <> String.Empty Then
            Units = Units.Substring(0, Units.Length - 1)
        Else
            Units = 3
        End If
        EditorService.CloseDropDown()
    End Sub

    Private Sub ButtonSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSelectAll.Click
        For intC1 As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(intC1).Checked = True
        Next
    End Sub

    Private Sub ButtonClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClear.Click
        For intC1 As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(intC1).Checked = False
        Next
    End Sub

    Private Sub ButtonSelectAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonSelectAll.KeyUp
        ' The handler takes EventArgs, so the cast recovers the KeyEventArgs that KeyUp supplies.
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Return
        For intC1 As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(intC1).Checked = True
        Next
    End Sub

    Private Sub ButtonClear_KeyUp(sender As Object, e As EventArgs) Handles ButtonClear.KeyUp
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Return
        For intC1 As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(intC1).Checked = False
        Next
    End Sub
End Class
End Namespace
