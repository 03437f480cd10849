' A drop-down editor panel that maps a pipe-separated list of numbers onto seven check boxes and
' rebuilds that list as the boxes are toggled. The host must assign EditorService and Numbers,
' then call Setup, which checks the matching boxes while change events are suppressed. Each later
' toggle rewrites Numbers from the Text of the checked boxes, and the OK button closes the
' drop-down.
Imports System.Windows.Forms.Design
Imports System.Globalization

Namespace Properties.Editors
Public Class EditorNumbersControl

#Region "Fields"

    ''' <summary>
    ''' Set while Setup runs so that checking boxes from code does not rewrite Numbers.
    ''' </summary>
    Private m_blnBlockEvents As Boolean
    Private _editorService As IWindowsFormsEditorService
    Private _numbers As String = System.String.Empty

#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        'This is SystemFonts.MessageBoxFont at size 9
        Dim sysFont = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(sysFont.Name, 9, sysFont.Style)
    End Sub

#End Region

#Region "Public Properties"

    Friend Property EditorService As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(value As IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    Friend Property Numbers() As String
        Get
            Return _numbers
        End Get
        Set(value As String)
            _numbers = value
        End Set
    End Property

#End Region

#Region "Setup"

    Friend Sub Setup()
        Dim ctls As CheckBox() = {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7}
        Dim Numbers = Me._numbers.Split("|"c)
        Dim i = 0
        Dim J = 0
        m_blnBlockEvents = True
        For i = 0 To Numbers.Length - 1
            ' Values 6 to 12 map to CheckBox1 to CheckBox7, so "8|10" checks CheckBox3 and
            ' CheckBox5. Values outside that range are ignored, and a non-numeric part makes
            ' Integer.Parse throw.
            J = Integer.Parse(Numbers(i), CultureInfo.InvariantCulture) - 6
            If J >= 0 AndAlso J < ctls.Length Then
                ' Boxes are only checked here and never cleared, so boxes not in the list keep
                ' their current state.
                ctls(J).Checked = True
            End If
        Next
        m_blnBlockEvents = False
    End Sub

#End Region

#Region "Events"

    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles _
        CheckBox7.CheckedChanged, CheckBox6.CheckedChanged, CheckBox5.CheckedChanged, _
        CheckBox4.CheckedChanged, CheckBox3.CheckedChanged, CheckBox2.CheckedChanged, _
        CheckBox1.CheckedChanged

        If m_blnBlockEvents = True Then
            Return
        End If

        Dim ctls As CheckBox() = {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7}
        Dim i = 0
        _numbers = System.String.Empty
        For i = 0 To ctls.Length - 1
            If ctls(i).Checked Then
                _numbers = _numbers & ctls(i).Text & "|"
            End If
        Next

        ' Removes the trailing separator. When no box is checked, the value becomes "2".
        If _numbers <> System.String.Empty Then
            _numbers = _numbers.Substring(0, _numbers.Length - 1)
        Else
            _numbers = CStr(2)
        End If

    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' EditorService must already be set, or this call fails.
        EditorService.CloseDropDown()
    End Sub

#End Region


End Class
End Namespace
