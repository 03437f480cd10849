''' <summary>
''' Borderless window with manual start position, so the caller places it; a timer keeps the bar
''' cycling until Finish is called.
''' </summary>
Public Class FormProgress

    ''' <summary>
    ''' Count of files opened.
    ''' </summary>
    Private m_filesOpened As Integer

    ''' <summary>
    ''' Gets or Sets text to display
    ''' </summary>
    Private _labelText As String = String.Empty
    Public Property LabelText() As String
        Get
            ' The constructor writes the label directly, so this returns empty until the property
            ' is set.
            Return _labelText
        End Get
        Set(ByVal value As String)
            ' Save the property value. 
            _labelText = value

            ' Update the displayed text. 
            LabelInfo.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Class initializer
    ''' </summary>
    ''' <param name="text">Text to display</param>
    Public Sub New(ByVal text As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim DefaultFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(DefaultFont.Name, 9.0!, DefaultFont.Style)

        'Add any initialization after the InitializeComponent() call.
        Me.LabelInfo.Font = New System.Drawing.Font(DefaultFont.Name, 12.0!, DefaultFont.Style)
        Me.LabelInfo.Text = text
        Me.LabelFilesOpened.Font = New System.Drawing.Font(DefaultFont.Name, 12.0!, DefaultFont.Style)
    End Sub

    ''' <summary>
    ''' Initializer
    ''' </summary>
    Private Sub FormProgress_Load(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Advances the progress bar
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The bar loops rather than tracking real work; with a Maximum of 100 one cycle takes 20
        ' ticks.
        If RadProgressBar1.Value1 >= RadProgressBar1.Maximum Then
            RadProgressBar1.Value1 = 0
        End If

        RadProgressBar1.Value1 += 5
        RadProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' Increments count of files opened.
    ''' </summary>
    Public Sub IncrementFilesOpened()
        ' The count is never reset and stays hidden until ShowFilesOpened is called.
        m_filesOpened += 1
        LabelFilesOpened.Text = "Files opened: " & m_filesOpened
    End Sub

    ''' <summary>
    ''' Shows count of files opened.
    ''' </summary>
    Public Sub ShowFilesOpened()
        LabelFilesOpened.Visible = True
    End Sub

    ''' <summary>
    ''' Finish the progress bar
    ''' </summary>
    Public Sub Finish()

        ' Disable progress timer
        Timer1.Enabled = False

        'Set progress to 100%
        RadProgressBar1.Value1 = RadProgressBar1.Maximum

        ' The timer is stopped first so no later tick can wrap the full bar back to zero.
        RadProgressBar1.Refresh()

        Utilities.PauseForEvents(1000)
    End Sub

End Class
