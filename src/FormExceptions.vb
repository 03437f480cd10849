''' <summary>
''' Shows an unexpected error: the program and version as caption, the title above, and the report
''' (messages and stack traces) in a read-only box the user can copy from.
''' </summary>
Public Class FormExceptions
    Inherits Form

    ''' <summary>
    ''' The constructor builds and lays out the three controls in code, and the properties below
    ''' read and write their text.
    ''' </summary>
    Private ReadOnly m_title As New Label
    Private ReadOnly m_report As New TextBox
    Private ReadOnly m_ok As New Button

    Public Property ErrorApp As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    Public Property ErrorTitle As String
        Get
            Return m_title.Text
        End Get
        Set(value As String)
            m_title.Text = value
        End Set
    End Property

    Public Property ErrorReport As String
        Get
            Return m_report.Text
        End Get
        Set(value As String)
            m_report.Text = value
        End Set
    End Property

    Public Sub New()
        Me.ClientSize = New Size(520, 360)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False

        m_title.Dock = DockStyle.Top
        m_title.Height = 32
        m_title.Padding = New Padding(8, 8, 8, 0)

        m_report.Dock = DockStyle.Fill
        m_report.Multiline = True
        m_report.ReadOnly = True
        m_report.ScrollBars = ScrollBars.Both
        ' With wrapping off and both scroll bars shown, each stack-trace line stays whole, so the
        ' report copies out as it was written.
        m_report.WordWrap = False

        m_ok.Text = "OK"
        m_ok.DialogResult = DialogResult.OK
        m_ok.Dock = DockStyle.Bottom

        ' Windows Forms docks controls from the last added to the first. The button takes the
        ' bottom and the label the top before the report fills the space left.
        Me.Controls.Add(m_report)
        Me.Controls.Add(m_title)
        Me.Controls.Add(m_ok)
        ' Enter closes the dialog with OK.
        Me.AcceptButton = m_ok
    End Sub

End Class
