' A drop-down editor control that edits an exponent list, held as a pipe-separated string, through
' four checkboxes. Setup must run after Exponents is set, to tick the boxes that string names.
' Each later checkbox change rebuilds the string from the ticked boxes' Text, in box order. OK
' closes the drop-down through EditorService, which must be assigned first.
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Windows.Forms.Design
Namespace Properties.Editors
Public Class EditorExponentsControl

    Private m_blnBlockEvents As Boolean
    Private _editorService As IWindowsFormsEditorService
    Private _exponents As String

    #Region " VB Properties and Methods "

    Public Sub New()
        InitializeComponent()
        Dim Caption As Font = SystemFonts.MessageBoxFont
        Font = New Font(Caption.Name, 9, Caption.Style)
    End Sub

    Friend Property EditorService() As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(value As IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    Public Property Exponents As String
        Get
            Return _exponents
        End Get
        Set(value As String)
            _exponents = value
        End Set
    End Property

    #End Region

    #Region " VB Future Property and Methods "

    Friend Sub Setup()

        Dim arrChk As CheckBox() = {chk1, chk2, chk3, chk4}
        ' Each entry must parse as an integer from 1 to 4, picking a box by position; for example,
        ' "1|3" ticks chk1 and chk3.
        Dim arrExponents As String() = _exponents.Split("|"c)
        Dim intI As Integer = 0
        Dim intNum As Integer = 0

        ' Setting Checked raises CheckedChanged, so the flag keeps the handler from rewriting
        ' _exponents while it is loaded.
        m_blnBlockEvents = True

        For intI = 0 To 3
            arrChk(intI).Checked = False
        Next intI

        For intI = 0 To arrExponents.Length - 1
            intNum = Integer.Parse(arrExponents(intI), CultureInfo.InvariantCulture)
            arrChk(intNum - 1).Checked = True
        Next intI

        m_blnBlockEvents = False

    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub

    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged
        If m_blnBlockEvents Then Exit Sub
        Dim arrChk As CheckBox() = {chk1, chk2, chk3, chk4}
        Dim intI As Integer = 0
        _exponents = String.Empty
        For intI = 0 To arrChk.Length - 1
            If arrChk(intI).Checked Then _exponents = _exponents & arrChk(intI).Text & "|"
        Next intI
        ' Drops the trailing pipe, so "1|3|" becomes "1|3".
        If _exponents <> String.Empty Then
            _exponents = _exponents.Substring(0, _exponents.Length - 1)
        Else
            ' With no box ticked, the value falls back to "2".
            _exponents = CStr(2)
        End If
    End Sub

    #End Region

End Class
End Namespace
