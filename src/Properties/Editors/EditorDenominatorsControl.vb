' Lets the user pick denominators from 35 checkboxes and exchanges the choice as a pipe-separated
' string. The caller sets EditorService and Denominators, then calls Setup, which builds the
' checkbox array and checks each box whose text matches a token. OK, by click or Enter, rebuilds
' Denominators from the checked boxes in array order and closes the drop-down through
' EditorService. Setup must run before any button handler, since every handler uses the array it
' fills.
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Namespace Properties.Editors
Public Class EditorDenominatorsControl

    Private arrChkBoxes As CheckBox()
    Friend Property EditorService As IWindowsFormsEditorService
    Friend Property Denominators As String = String.Empty


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim mesgBoxFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message-box font face and style but fixes the size at 9 points.
        Me.Font = New Font(mesgBoxFont.Name, 9, mesgBoxFont.Style)
    End Sub

    Friend Sub Setup()

        'Sets items to User's settings
        arrChkBoxes = {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10,
                       CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15, CheckBox16, CheckBox17, CheckBox18, CheckBox19, CheckBox20,
                       CheckBox21, CheckBox22, CheckBox23, CheckBox24, CheckBox25, CheckBox26, CheckBox27, CheckBox28, CheckBox29, CheckBox30,
                       CheckBox31, CheckBox32, CheckBox33, CheckBox34, CheckBox35}

        Dim arr As String()
        Dim symbol As Char = "|"c
        ' An empty Denominators splits into one empty token, which checks no box unless a box has
        ' empty text.
        arr = Denominators.Split(symbol)

        ' Unchecking everything first ensures that boxes not named in the string end up unchecked.
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next

        Dim currStr As String = String.Empty

        For i As Integer = 0 To arr.Length - 1
            currStr = arr(i)
            For j As Integer = 0 To arrChkBoxes.Length - 1
                ' The match is on exact box text; tokens that match no box are ignored, and the
                ' first match ends the inner search.
                If arrChkBoxes(j).Text = currStr Then
                    arrChkBoxes(j).Checked = True
                    Exit For
                End If
            Next
        Next

    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Example: with boxes "2", "4" and "8", and "2" and "8" checked, the loop builds "2|8|" and
    ''' the trailing pipe is trimmed to give "2|8".
    ''' </summary>
    Private Sub Close()
        Dim spacer As Integer = 0
        Denominators = String.Empty

        For spacer = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(spacer).Checked Then
                Denominators = Denominators & arrChkBoxes(spacer).Text & "|"
            End If
        Next
        If Denominators <> String.Empty Then
            Denominators = Denominators.Substring(0, Denominators.Length - 1)
        Else
            ' When nothing is checked, the result is "2" instead of an empty string.
            Denominators = CStr(2)
        End If
        EditorService.CloseDropDown()
    End Sub

    Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub

    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub

    Private Sub ButtonSelectAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonSelectAll.KeyUp
        ' KeyUp raises KeyEventArgs, so this cast holds for that event.
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub

    Private Sub ButtonClearAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonClearAll.KeyUp
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub

End Class
End Namespace
