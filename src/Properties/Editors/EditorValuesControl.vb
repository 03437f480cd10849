' Lets a user pick values with eight check boxes and keeps the choice as a pipe-separated string
' in Values. The caller sets Values and then calls Setup to check the matching boxes. After that,
' each check change rebuilds Values from the Text of the checked boxes. The OK button closes the
' drop-down through EditorService, which must be set first.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorValuesControl
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim font = SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(font.Name, 9.0F, font.Style)
    End Sub

    Private m_blnBlockEvents As Boolean
    Private _editorService As IWindowsFormsEditorService

    Friend Property EditorService() As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal value As IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    Private _values As String = String.Empty

    Friend Property Values() As String
        Get
            Return _values
        End Get
        Set(ByVal value As String)
            _values = value
        End Set
    End Property

    Friend Sub Setup()
        Dim chks() As CheckBox = {chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8}
        Dim Values() As String = Me._values.Split("|"c)
        Dim i As Integer = 0
        Dim index As Integer = 0
        ' Setting Checked raises CheckedChanged, so this flag stops Values from being rebuilt from
        ' a half-restored set of boxes.
        m_blnBlockEvents = True
        For i = 0 To Values.Length - 1
            ' Each token must be an integer from 3 to 10: "3" checks chk1 and "10" checks chk8.
            index = Integer.Parse(Values(i), Globalization.CultureInfo.InvariantCulture) - 3
            chks(index).Checked = True
        Next
        m_blnBlockEvents = False
    End Sub

    Private Sub CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged, chk5.CheckedChanged, chk6.CheckedChanged, chk7.CheckedChanged, chk8.CheckedChanged
        If m_blnBlockEvents = False Then
            Dim chks() As CheckBox = {chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8}
            Dim i As Integer = 0
            _values = String.Empty
            For i = 0 To chks.Length - 1
                If chks(i).Checked = True Then
                    _values &= chks(i).Text & "|"
                End If
            Next
            If _values <> String.Empty Then
                ' Drops the trailing separator, so "a|b|" becomes "a|b".
                _values = _values.Substring(0, _values.Length - 1)
            Else
                ' If no box is checked, Values falls back to "3".
                _values = CStr(3)
            End If
        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
