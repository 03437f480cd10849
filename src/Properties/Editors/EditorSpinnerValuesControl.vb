' Lets a drop-down editor edit a pipe-separated list of values through ten checkboxes. The caller
' sets Values and then calls Setup, which checks each box whose Text matches an entry. Every later
' toggle rebuilds Values from the checked boxes. The OK button closes the drop-down through
' EditorService, which must be assigned before that click.
Imports System.Windows.Forms.Design


Namespace Properties.Editors
Public Class EditorSpinnerValuesControl

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim msgFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Font = New Font(msgFont.Name, 9, msgFont.Style)
    End Sub

    ''' <summary>
    ''' True while Setup sets the boxes in code, so CheckedChanged does not rewrite Values partway
    ''' through loading.
    ''' </summary>
    Private m_blnBlockEvents As Boolean
    Private _editorService As IWindowsFormsEditorService

    Friend Property EditorService() As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal Value As IWindowsFormsEditorService)
            _editorService = Value
        End Set
    End Property

    Private _values As String = String.Empty
    Friend Property Values() As String
        Get
            Return _values
        End Get
        Set(ByVal strValue As String)
            _values = strValue
        End Set
    End Property

    Friend Sub Setup()
        Dim oCheckBoxes() As CheckBox = {chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk10}

        ' For example, "a|c" yields two entries, while an empty Values yields one empty entry that
        ' only matches a box whose Text is empty.
        Dim strValue() As String = Values.Split("|"c)
        m_blnBlockEvents = True

        For i As Integer = 0 To oCheckBoxes.Length - 1
            oCheckBoxes(i).Checked = False
        Next i


        Dim strCurrentValue As String = String.Empty
        For i As Integer = 0 To strValue.Length - 1
            strCurrentValue = strValue(i)
            For j As Integer = 0 To oCheckBoxes.Length - 1
                If oCheckBoxes(j).Text = strCurrentValue Then
                    oCheckBoxes(j).Checked = True
                    ' Only the first box with matching Text is checked, so boxes sharing that text
                    ' stay unchecked.
                    Exit For
                End If

            Next
        Next

        m_blnBlockEvents = False
    End Sub
    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles chk1.CheckedChanged,
                                                                    chk2.CheckedChanged,
                                                                    chk3.CheckedChanged,
                                                                    chk4.CheckedChanged,
                                                                    chk5.CheckedChanged,
                                                                    chk6.CheckedChanged,
                                                                    chk7.CheckedChanged,
                                                                    chk8.CheckedChanged,
                                                                    chk9.CheckedChanged,
                                                                    chk10.CheckedChanged

        If m_blnBlockEvents Then Exit Sub

        Dim oCheckBoxes() As CheckBox = {chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk10}

        Dim intNextIndex As Integer = 0
        _values = String.Empty

        ' Entries are collected in box order, not click order, so checking chk3 and then chk1
        ' still puts chk1's text first.
        For intNextIndex = 0 To oCheckBoxes.Length - 1
            If oCheckBoxes(intNextIndex).Checked Then
                _values = _values & oCheckBoxes(intNextIndex).Text & "|"
            End If
        Next intNextIndex

        If _values <> String.Empty Then
            _values = _values.Substring(0, _values.Length - 1) ' Remove last separator
        Else
            ' When no box is checked, Values falls back to the string "3" instead of staying
            ' empty.
            _values = CStr(3)
        End If

    End Sub


    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
