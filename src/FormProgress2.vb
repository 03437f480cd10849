''' <summary>
''' Shows a looping progress bar while files are opened. A timer adds 20 to the bar on each tick and
''' wraps it back to zero. Callers count files with IncrementFilesOpened, reveal the count with
''' ShowFilesOpened, and call Finish to stop the timer and fill the bar.
''' </summary>
Public Class FormProgress2
    Private m_filesOpened As Integer
    Private _labelText As String = String.Empty
    Public Property LabelText() As String
        Get
            Return _labelText
        End Get
        Set(ByVal value As String)
            _labelText = value
            LabelInfo.Text = value
        End Set
    End Property

    Public Sub New(ByVal text As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim font As Font = SystemFonts.MessageBoxFont
        ' Fonts come from the system message-box font: 9 point for the form and 12 point for the
        ' two labels.
        Me.Font = New Font(font.Name, 9, font.Style)
        LabelInfo.Font = New Font(font.Name, 12, font.Style)
        LabelInfo.Text = text
        LabelFilesOpened.Font = New Font(font.Name, 12, font.Style)
    End Sub

    Private Sub FormProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The bar wraps to 0 once it reaches Maximum and then gets 20 added, so with a Maximum of
        ' 100 the values cycle 20, 40, 60, 80, 100, then 20 again.
        If RadProgressBar1.Value1 >= RadProgressBar1.Maximum Then
            RadProgressBar1.Value1 = 0
        End If
        RadProgressBar1.Value1 += 20
        RadProgressBar1.Refresh()
    End Sub

    Public Sub IncrementFilesOpened()
        m_filesOpened += 1
        LabelFilesOpened.Text = "Files opened: " & m_filesOpened
    End Sub
    Public Sub ShowFilesOpened()
        LabelFilesOpened.Visible = True
    End Sub

    Public Sub Finish()
        Timer1.Enabled = False
        RadProgressBar1.Value1 = RadProgressBar1.Maximum
        RadProgressBar1.Refresh()
        Utilities.PauseForEvents(1000)
    End Sub

    Private Sub MyRadButtonCancel_Click(sender As Object, e As EventArgs) Handles MyRadButtonCancel.Click
        Me.Close()
    End Sub
End Class
