' A drop-down editor control for choosing letters with eight check boxes, exchanging the choice as
' a pipe-separated string. The caller sets Letters and EditorService and then calls Setup, which
' checks the boxes whose text matches a token. Clicking OK, or pressing Return on it, rebuilds
' Letters from the checked boxes and closes the drop-down.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorVariableLettersControl

    ''' <summary>
    ''' This is filled only in Setup, and Close reads it, so Setup must run before OK is used.
    ''' </summary>
    Private arrChkBoxes() As CheckBox

#Region "Properties"
    Friend Property EditorService As IWindowsFormsEditorService
    Friend Property Letters As String = String.Empty
#End Region

    Sub New()
        MyBase.New()
        InitializeComponent()

        Dim fnt As Font = System.Drawing.SystemFonts.MessageBoxFont
        Font = New Drawing.Font(fnt.Name, 9.0F, fnt.Style)
    End Sub


    Friend Sub Setup()
        arrChkBoxes = {CheckBox1,
                       CheckBox2,
                       CheckBox3,
                       CheckBox4,
                       CheckBox5,
                       CheckBox6,
                       CheckBox7,
                       CheckBox8}

        Dim arrLetters() As String = Letters.Split("|"c)
        For i = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
        Dim strLetter As String = String.Empty
        For i = 0 To arrLetters.Length - 1
            strLetter = arrLetters(i)
            For ib = 0 To arrChkBoxes.Length - 1
                ' Matching is exact text equality, and tokens with no matching box are ignored, so
                ' "a|b|q" checks only the boxes labelled a and b.
                If arrChkBoxes(ib).Text = strLetter Then
                    arrChkBoxes(ib).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Return Then
            Close()
        End If
    End Sub

    Private Sub Close()
        Dim i As Integer = 0
        Letters = String.Empty
        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked Then Letters &= arrChkBoxes(i).Text & "|"
        Next
        If Letters <> String.Empty Then
            ' Drops the trailing pipe, so "a|b|" becomes "a|b".
            Letters = Letters.Substring(0, Letters.Length - 1)
        Else
            ' When no box is checked, Letters becomes "y" rather than empty.
            Letters = "y"
        End If


        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
