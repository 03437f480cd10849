' A drop-down editor panel that shows a pipe-delimited string of labels as 21 check boxes and
' rebuilds the string when it closes. The host sets Values and EditorService, then calls Setup
' before the panel is used. Setup fills the check box array that every button handler and Close
' rely on, so it must run first. Close writes the checked labels back into Values, joined by "|",
' and closes the drop-down through EditorService.
Option Strict On
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorQuickFactsControl
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

    ''' <summary>
    ''' Position i holds CheckBox i, so the range buttons can address boxes 1 to 10 and 11 to 20 by
    ''' index.
    ''' </summary>
    Private arrChkBoxes() As CheckBox
    Friend Property EditorService As IWindowsFormsEditorService

    ''' <summary>
    ''' Holds the pipe-delimited label list: it is read by Setup and rewritten by Close, where "0"
    ''' means nothing was checked.
    ''' </summary>
    Friend Property Values As String = String.Empty

#End Region

#Region "Events"
    Public Sub New()
        InitializeComponent()
        Dim font As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font face and style but fixes the size at 9 points.
        Me.Font = New Font(font.Name, 9, font.Style)
    End Sub

    Friend Sub Setup()
        arrChkBoxes = {CheckBox0, CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5,
                                        CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10,
                                        CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15,
                                        CheckBox16, CheckBox17, CheckBox18, CheckBox19, CheckBox20}
        ' For example, "A|C" yields {"A","C"}; tokens with no matching label are ignored, and a
        ' repeated token just checks the same box again.
        Dim strArr = Values.Split(New Char() {"|"c})

        'Reset the check boxes
        For i As Integer = 0 To arrChkBoxes.Length - 1 Step 1
            arrChkBoxes(i).Checked = False
        Next

        Dim chkVal As String = String.Empty
        'Write check boxes according to properties

        For i As Integer = 0 To strArr.Length - 1 Step 1
            chkVal = strArr(i)

            ' Matching is an exact, case-sensitive text comparison and stops at the first box with
            ' that label.
            For c As Integer = 0 To arrChkBoxes.Length - 1 Step 1
                If arrChkBoxes(c).Text = chkVal Then
                    arrChkBoxes(c).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then Close()
    End Sub

    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1 Step 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub

    Private Sub ButtonSelectKeyUp_Click(sender As Object, e As KeyEventArgs) Handles ButtonSelectAll.KeyUp
        If e.KeyCode = Keys.Enter Then
            For i As Integer = 0 To arrChkBoxes.Length - 1 Step 1
                arrChkBoxes(i).Checked = True
            Next
        End If
    End Sub

    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1 Step 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub

    Private Sub ButtonClear_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonClear.KeyUp
        If e.KeyCode = Keys.Enter Then
            For i As Integer = 0 To arrChkBoxes.Length - 1 Step 1
                arrChkBoxes(i).Checked = False
            Next
        End If
    End Sub
    ''' <summary>
    ''' Index 0 is left out, and other boxes are not cleared, so this only adds boxes 1 to 10 to the
    ''' current selection.
    ''' </summary>
    Private Sub Button1to10_Click(sender As Object, e As EventArgs) Handles Button1to10.Click
        For i As Integer = 1 To 10 Step 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub

    Private Sub Button1to10_KeyUp(sender As Object, e As KeyEventArgs) Handles Button1to10.KeyUp
        If e.KeyCode = Keys.Enter Then
            For i As Integer = 1 To 10 Step 1
                arrChkBoxes(i).Checked = True
            Next
        End If
    End Sub

    Private Sub Button11to20_Click(sender As Object, e As EventArgs) Handles Button11to20.Click
        For i As Integer = 11 To 20 Step 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub

    Private Sub Button11to20_KeyUp(sender As Object, e As KeyEventArgs) Handles Button11to20.KeyUp
        If e.KeyCode = Keys.Enter Then
            For i As Integer = 11 To 20 Step 1
                arrChkBoxes(i).Checked = True
            Next
        End If
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Labels are joined in array order rather than input order; for example, boxes 2 and 5 checked
    ''' with labels "B" and "E" give "B|E".
    ''' </summary>
    Private Sub Close()
        'Build a string to be returned as property
        Dim i As Integer = 0
        Values = String.Empty

        For i = 0 To arrChkBoxes.Length - 1 Step 1
            If arrChkBoxes(i).Checked Then
                Values &= arrChkBoxes(i).Text & "|"
            End If
        Next

        If Values <> String.Empty Then
            ' Drops the separator left after the last label.
            Values = Values.Substring(0, Values.Length - 1)
        Else
            ' With nothing checked, the result is the text "0" rather than an empty string.
            Values = CStr(0)
        End If

        EditorService.CloseDropDown()
    End Sub

#End Region

End Class
End Namespace
