' Dialog for editing the default color, width, visibility and dash style of answer lines, with a
' sample line drawn in PictureBox1 as a preview. Load copies the stored defaults into the controls
' and the fields, clears m_isLoading, then creates a bitmap-backed Graphics and draws the first
' preview. Each control's change handler updates its field and redraws, but does nothing while
' m_isLoading is True. Closing with OK writes the control values back to the settings, and
' FormClosed disposes the Graphics and the bitmap.
Option Explicit On
Option Infer Off

Public Class FormAnswerLines

    ''' <summary>
    ''' Starts True so that change events raised while Load assigns control values exit early,
    ''' before m_graphics exists for DrawPreviewLine to use.
    ''' </summary>
    Private m_isLoading As Boolean = True

    Private m_lineIsVisible As Boolean          'true is visible, false is invisible
    Private m_lineColor As Drawing.Color        'color of the answer lines
    Private m_lineWidth As Single          'width of the answer lines
    Private m_lineDashStyle As Drawing2D.DashStyle  'dash style of the answer lines
    ''' <summary>
    ''' Draws onto the bitmap held in PictureBox1.Image; it is created once in Load and disposed in
    ''' FormClosed.
    ''' </summary>
    Private m_graphics As Graphics

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = New Font(SystemFonts.MessageBoxFont.Name, 9, SystemFonts.MessageBoxFont.Style)
        Me.LabelInfo.Font = New Font(SystemFonts.MessageBoxFont.Name, 9.75, SystemFonts.MessageBoxFont.Style)

    End Sub

    Private Sub FormAnswerLines_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, Application.StartupPath + FormWorkspace.HelpFile, "ProvideLinesAnswers.htm")
    End Sub

    Private Sub FormAnswerLines_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ' Cancelling stops the default help-button mode, so the help topic opens at once.
        e.Cancel = True
        Help.ShowHelp(Me, Application.StartupPath + FormWorkspace.HelpFile, "ProvideLinesAnswers.htm")
    End Sub

    Private Sub FormAnswerLines_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' -------- Color Picker --------
        ColorPickerButton1.SelectedColor = FormWorkspace.AppSettings.DefaultAnswerLineColor
        m_lineColor = FormWorkspace.AppSettings.DefaultAnswerLineColor

        ' -------- Line width --------
        NumericUpDownLineWidth.Value = FormWorkspace.AppSettings.DefaultAnswerLineWidth
        m_lineWidth = FormWorkspace.AppSettings.DefaultAnswerLineWidth

        ' -------- Line visibility --------
        CheckBoxVisible.Checked = FormWorkspace.AppSettings.DefaultAnswerLineVisibility
        m_lineIsVisible = FormWorkspace.AppSettings.DefaultAnswerLineVisibility

        ' -------- Line style --------
        Select Case FormWorkspace.AppSettings.DefaultAnswerLineDashStyle
            Case Drawing2D.DashStyle.Solid
                ComboBoxStyle.Text = "Solid"
                m_lineDashStyle = Drawing2D.DashStyle.Solid
            Case Drawing2D.DashStyle.Dash
                ComboBoxStyle.Text = "Dash"
                m_lineDashStyle = Drawing2D.DashStyle.Dash
            Case Drawing2D.DashStyle.Dot
                ComboBoxStyle.Text = "Dot"
                m_lineDashStyle = Drawing2D.DashStyle.Dot
        End Select

        'done loading
        m_isLoading = False

        ' The Graphics must exist before the first draw, because DrawPreviewLine calls Clear on it
        ' without checking.
        CreatePictureBoxGraphics()
        DrawPreviewLine()
    End Sub


    Private Sub FormAnswerLines_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Settings change only when the dialog closes with OK; any other result discards the
        ' edits.
        If DialogResult = DialogResult.OK Then
            ' -------- Color Picker --------
            FormWorkspace.AppSettings.DefaultAnswerLineColor = ColorPickerButton1.SelectedColor

            ' -------- Line width --------
            FormWorkspace.AppSettings.DefaultAnswerLineWidth = NumericUpDownLineWidth.Value

            ' -------- Line visibility --------
            FormWorkspace.AppSettings.DefaultAnswerLineVisibility = CheckBoxVisible.Checked

            ' -------- Line style --------
            FormWorkspace.AppSettings.DefaultAnswerLineDashStyle = m_lineDashStyle
        End If
    End Sub

    Private Sub FormAnswerLines_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The Graphics is released before its bitmap, and the image is detached from the picture
        ' box before it is disposed, so the box never holds a disposed image.
        If m_graphics IsNot Nothing Then
            m_graphics.Dispose()
            m_graphics = Nothing
        End If
        Dim img As Image = PictureBox1.Image
        PictureBox1.Image = Nothing
        If img IsNot Nothing Then
            img.Dispose()
        End If
    End Sub

    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxStyle.SelectedIndexChanged
        If m_isLoading Then Exit Sub
        ' Matches the visible item text, which must be exactly "Solid", "Dash" or "Dot" for the
        ' style to change.
        Select Case ComboBoxStyle.SelectedItem.ToString
            Case "Solid"
                m_lineDashStyle = Drawing2D.DashStyle.Solid
            Case "Dash"
                m_lineDashStyle = Drawing2D.DashStyle.Dash
            Case "Dot"
                m_lineDashStyle = Drawing2D.DashStyle.Dot
        End Select
        DrawPreviewLine()
    End Sub

    Private Sub ColorPickerButton1_SelectedColorChanged(sender As Object, e As EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        If m_isLoading Then Exit Sub
        m_lineColor = Me.ColorPickerButton1.SelectedColor
        DrawPreviewLine()
    End Sub

    Private Sub NumericUpDownLineWidth_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownLineWidth.ValueChanged
        If m_isLoading Then Exit Sub
        ' The Decimal from the spinner is converted implicitly to Single for the pen width.
        m_lineWidth = NumericUpDownLineWidth.Value
        DrawPreviewLine()
    End Sub

    Private Sub CheckBoxVisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVisible.CheckedChanged
        ' No field is updated here; DrawPreviewLine reads CheckBoxVisible.Checked directly.
        If m_isLoading Then Exit Sub
        DrawPreviewLine()
    End Sub

    Private Sub CreatePictureBoxGraphics()
        Dim mySize As Size
        mySize.Width = PictureBox1.Width
        mySize.Height = PictureBox1.Height

        ' A zero width or height makes the Bitmap constructor throw ArgumentException, which is
        ' caught and leaves PictureBox1.Image as it was.
        Try
            PictureBox1.Image = New Bitmap(mySize.Width, mySize.Height)
        Catch ex As ArgumentException
        End Try
        m_graphics = Graphics.FromImage(PictureBox1.Image)
    End Sub

    ''' <summary>
    ''' Clears the bitmap to white, draws one horizontal line through the vertical middle with a
    ''' 20-pixel margin at each end using the current fields, then refreshes the box.
    ''' </summary>
    Private Sub DrawPreviewLine()
        ' Erase graphics. 
        m_graphics.Clear(Color.White)

        '***CHOOSE VISIBILITY
        If CheckBoxVisible.Checked Then

            Dim pen As Pen = Nothing

            Dim dashPattern() As Single
            ' Pattern entries are multiples of the pen width, so at width 2 this gives 6-pixel
            ' dashes with 4-pixel gaps.
            dashPattern = {3, 2, 3, 2}

            Dim dotPattern() As Single
            dotPattern = {1, 2, 1, 2}

            Try

                ' calculate start point and calculate end point
                Dim startX As Integer = PictureBox1.Left + 20

                ' For example, with Left 10 and Width 200, the line runs from x 30 to x 190.
                Dim endX As Integer = PictureBox1.Left + PictureBox1.Width - 20
                ' Integer division truncates, so a Height of 41 gives Top + 20.
                Dim startY As Integer = PictureBox1.Top + PictureBox1.Height \ 2
                Dim endY As Integer = PictureBox1.Top + PictureBox1.Height \ 2

                pen = New Pen(m_lineColor, m_lineWidth)

                '***CHOOSE DASH STYLE
                Select Case m_lineDashStyle
                    Case Drawing2D.DashStyle.Solid
                        pen.DashStyle = Drawing2D.DashStyle.Solid
                    Case Drawing2D.DashStyle.Dash
                        ' Assigning DashPattern switches the pen to a custom dash style, so
                        ' DashStyle is not set separately here.
                        pen.DashPattern = dashPattern
                    Case Drawing2D.DashStyle.Dot
                        pen.DashPattern = dotPattern
                End Select

                'draw in canvas
                m_graphics.DrawLine(pen, startX, startY, endX, endY)
                'repaint canvas
                PictureBox1.Refresh()

            Finally
                ' Runs even if drawing throws, so the pen is always released.
                If Not (pen Is Nothing) Then
                    pen.Dispose()
                End If
            End Try
        Else
            'repaint the erased canvas
            PictureBox1.Refresh()
        End If 'visibility
    End Sub
End Class
