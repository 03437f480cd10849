' A drop-down editor panel that shows a "|"-separated fractions string as six check boxes and
' rebuilds the string from them. Setup must be called after Fractions is set; it ticks the boxes
' whose text matches a segment while the change handler is suppressed. Each later tick or untick
' rewrites Fractions from the ticked boxes in box order. OK closes the drop-down through
' EditorService, which must be assigned first.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorFractionsControl
    Private m_blnBlockEvents As Boolean

    Sub New()

        'This call is required by the designer
        InitializeComponent() 'MUST call before accessing the form components!!!

        ' Add any initialization after the InitializeComponent() call.
        Dim defaultFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Me.Font = New Font(defaultFont.Name, 9.0!, defaultFont.Style)

    End Sub

    Private _editorService As IWindowsFormsEditorService

    Friend Property EditorService As IWindowsFormsEditorService
        Set(value As IWindowsFormsEditorService)
            _editorService = value
        End Set
        Get
            Return _editorService
        End Get
    End Property

    Dim _fractions As String = String.Empty

    Friend Property Fractions As String
        Get
            Return _fractions
        End Get
        Set(value As String)
            _fractions = value
        End Set
    End Property

    Friend Sub Setup()
        Dim radios = New CheckBox() {chk1, chk2, chk3, chk4, chk5, chk6}
        Dim values As String()
        Dim splitTerm As Char = "|"c
        values = _fractions.Split(splitTerm)
        Dim thisFraction As String = String.Empty

        ' Without this flag, each Checked change would rebuild _fractions mid-load and drop
        ' segments not yet applied.
        m_blnBlockEvents = True

        For x As Integer = 0 To values.Length - 1
            thisFraction = values(x)
            For r As Integer = 0 To radios.Length - 1
                ' Matching is exact text; unmatched segments are ignored, and Setup never unchecks
                ' boxes.
                If radios(r).Text = thisFraction Then
                    radios(r).Checked = True
                    Exit For
                End If
            Next
        Next

        m_blnBlockEvents = False

    End Sub

    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles chk6.CheckedChanged, chk5.CheckedChanged, chk4.CheckedChanged, chk3.CheckedChanged, chk2.CheckedChanged, chk1.CheckedChanged
        If m_blnBlockEvents = False Then
            Dim radios = New CheckBox() {chk1, chk2, chk3, chk4, chk5, chk6}
            Dim i As Integer = 0
            _fractions = String.Empty

            For i = 0 To radios.Length - 1
                If radios(i).Checked = True Then
                    _fractions &= radios(i).Text & "|"
                End If
            Next

            If _fractions <> String.Empty Then
                ' Ticked texts A and C give "A|C|", trimmed here to "A|C".
                _fractions = _fractions.Substring(0, _fractions.Length - 1)
            Else
                ' With nothing ticked the string becomes "4", not empty.
                _fractions = CStr(4)
            End If

        End If
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
