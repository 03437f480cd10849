' Drop-down editor that edits a pipe-delimited list of measurement units through eight checkboxes.
' Units and EditorService must be set and Setup called before display; Setup ticks the boxes whose
' text matches a token of Units. Clicking the OK button or pressing Enter on it runs Close, which
' rebuilds Units from the ticked boxes and closes the drop-down.
Namespace Properties.Editors
Public Class EditorMeasurementUnitsControl
    Inherits System.Windows.Forms.UserControl
    Private arrChkBoxes() As CheckBox
    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    Friend Property Units As String = String.Empty
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim mbFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(mbFont.Name, 9, mbFont.Style)

    End Sub
    '
    Friend Sub Setup()
        ReDim arrChkBoxes(7)
        arrChkBoxes(0) = Me.CheckBox1
        arrChkBoxes(1) = Me.CheckBox2
        arrChkBoxes(2) = Me.CheckBox3
        arrChkBoxes(3) = Me.CheckBox4
        arrChkBoxes(4) = Me.CheckBox5
        arrChkBoxes(5) = Me.CheckBox6
        arrChkBoxes(6) = Me.CheckBox7
        arrChkBoxes(7) = Me.CheckBox8
        ' Tokens must match a box's text exactly; a token that matches no box is ignored.
        Dim unitCheck() As String = Units.Split("|"c)
        For i As Integer = 0 To arrChkBoxes.Length - 1
            With arrChkBoxes(i)
                .Checked = False
            End With
        Next
        Dim ck As String = String.Empty
        For i As Integer = 0 To unitCheck.Length - 1
            ck = unitCheck(i)
            For j As Integer = 0 To arrChkBoxes.Length - 1
                ' Exit For stops at the first box with that text, so only one box is ticked per
                ' token.
                If arrChkBoxes(j).Text = ck Then arrChkBoxes(j).Checked = True : Exit For
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.Close()
        End If
    End Sub
    Private Sub Close()
        Dim idx As Integer = 0
        '
        ' Convert elements to pipe demlimited string:
        Units = String.Empty
        While idx <= arrChkBoxes.Length - 1
            If arrChkBoxes(idx).Checked = True Then
                ' Ticking the boxes labelled mm and cm gives mm|cm| here, which is trimmed below
                ' to mm|cm.
                Units = Units & arrChkBoxes(idx).Text & "|"
            End If
            idx += 1
        End While

        If Units <> String.Empty Then
            Units = Units.Substring(0, Units.Length - 1)
        Else
            ' With no box ticked the value falls back to mm, so Units is never left empty.
            Units = "mm"
        End If
        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
