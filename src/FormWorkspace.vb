Imports System.Drawing.Printing

''' <summary>
''' The main window. It holds the objects that every document and element reads through the
''' default instance (FormWorkspace.X), so they are made in field initialisers, before any document
''' exists; documents are made only once the window has loaded.
''' </summary>
Public Class FormWorkspace

    Public ReadOnly Property AppSettings As New MyApplicationSettings
    Public ReadOnly Property MyRandom As New Random
    Friend ReadOnly Property SetReferences As New SetReferences
    Public Property CurrentPrinterSettings As New PrinterSettings
    Public ReadOnly Property MyClipart As New List(Of DesignElements.ClipartItem)
    Public ReadOnly Property HelpFile As String = "\Help.chm"
    Public Property CtrlIsDown As Boolean
    Public Property ZoomIsOn As Boolean

    ' Theme colours read by the program's own controls and dialogs.
    Public ReadOnly Property MetroColors As New MetroColorTable
    Public ReadOnly Property MetroBaseColorLightest As Color = Color.FromArgb(221, 235, 247)
    Public ReadOnly Property MetroBaseColorLight1 As Color = Color.FromArgb(189, 215, 238)
    Public ReadOnly Property MyThemeColorGray1 As Color = Color.FromArgb(171, 171, 171)
    Public ReadOnly Property MyThemeColorDisabled As Color = Color.FromArgb(240, 240, 240)
    Public ReadOnly Property MyThemeColorHighlight1 As Color = Color.FromArgb(43, 87, 154)

    Private m_progress As FormProgress

    Public Sub New()
        ' Settings are read before any element is made, since element constructors read them.
        AppSettings.ReadProperties()
        MyMath.Utilities.GetMathSymbols()
        InitializeComponent()
        KeyPreview = True
    End Sub

    Private Sub FormWorkspace_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not CloseAllDocuments() Then
            e.Cancel = True
            Exit Sub
        End If
        AppSettings.WriteProperties()
    End Sub

#Region "Edition"

    ''' <summary>
    ''' Whether the activity of that class belongs to the current edition. The edition is read from
    ''' the global flags in the order FormSplash reads them; with none set it is Basic Facts.
    ''' </summary>
    Public Function GetSetReferenceIsActive(className As String) As Boolean
        Dim reference = SetReferences.Items.FirstOrDefault(Function(s) s.ClassName = className)
        Return reference IsNot Nothing AndAlso GetElementIsActive(reference)
    End Function

    Friend Function GetElementIsActive(reference As SetReference) As Boolean
        If reference Is Nothing Then Return False
        Select Case True
            Case MyGlobalVariables.BasicFacts
                Return reference.BasicFactsSet
            Case MyGlobalVariables.Professional, MyGlobalVariables.Site, MyGlobalVariables.Enterprise
                Return True
            Case MyGlobalVariables.Basic
                Return reference.BasicSet
            Case MyGlobalVariables.Starter
                Return reference.StarterSet
            Case Else
                Return reference.BasicFactsSet
        End Select
    End Function

#End Region

#Region "Shared UI services"

    ''' <summary>
    ''' Turns the window off during a long job; True and False may each arrive more than once.
    ''' </summary>
    Public Sub LockApplication(locked As Boolean)
        UseWaitCursor = locked
        MenuStripMain.Enabled = Not locked
        ToolStripMain.Enabled = Not locked
        TabControlDocuments.Enabled = Not locked
    End Sub

    Public Sub ProgressStart(text As String)
        ProgressClose()
        m_progress = New FormProgress(text)
        m_progress.Location = New Point(Left + (Width - m_progress.Width) \ 2, Top + (Height - m_progress.Height) \ 2)
        m_progress.Show(Me)
        m_progress.Refresh()
    End Sub

    Public Sub ProgressClose()
        If m_progress Is Nothing Then Exit Sub
        m_progress.Close()
        m_progress.Dispose()
        m_progress = Nothing
    End Sub

    ''' <summary>
    ''' Shows a notice with a "don't show again" box and returns its choice.
    ''' </summary>
    Public Function ShowInfoPop(message As String, title As String, showCheck As Boolean) As Boolean
        Using pop As New FormInfoPop
            pop.Text = title
            pop.LabelX1.Text = message
            pop.CheckBoxNoShow.Visible = showCheck
            pop.ShowDialog(Me)
            Return pop.CheckBoxNoShow.Checked
        End Using
    End Function

    Private Sub FormWorkspace_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        CtrlIsDown = e.Control
    End Sub

    Private Sub FormWorkspace_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        CtrlIsDown = e.Control
        If Not CtrlIsDown AndAlso ZoomIsOn Then
            ZoomIsOn = False
            ActiveDocument?.TurnOnScroll()
        End If
        If ActiveDocument IsNot Nothing AndAlso Not e.Control Then ActiveDocument.HandleKeyUp(e)
    End Sub

#End Region

#Region "Preferences, help, updates, about, self-test"

    ''' <summary>
    ''' Shows the preferences; with showSpelling True the spelling dictionary setting is selected.
    ''' </summary>
    Public Function ShowPreferences(showSpelling As Boolean) As DialogResult
        Using preferences As New FormPreferences(AppSettings, showSpelling)
            ShowPreferences = preferences.ShowDialog(Me)
        End Using
        If ShowPreferences = DialogResult.OK Then SpellingUtilities.LoadSpellCheckDictionary()
    End Function

    Private Sub MenuItemPreferences_Click(sender As Object, e As System.EventArgs) Handles MenuItemPreferences.Click
        ShowPreferences(False)
    End Sub

    Private Sub MenuItemHelp_Click(sender As Object, e As System.EventArgs) Handles MenuItemHelp.Click
        Help.ShowHelp(Me, Application.StartupPath & HelpFile)
    End Sub

    Private Sub MenuItemCheckForUpdates_Click(sender As Object, e As System.EventArgs) Handles MenuItemCheckForUpdates.Click
        Using update As New FormUpdate
            update.ShowDialog(Me)
        End Using
    End Sub

    Private Sub MenuItemAbout_Click(sender As Object, e As System.EventArgs) Handles MenuItemAbout.Click
        Using about As New FormAbout
            about.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The self-test: adds documents, sections, design elements and every activity, then generates
    ''' and shuffles them the number of times the test dialog asks for.
    ''' </summary>
    Private Sub MenuItemSelfTest_Click(sender As Object, e As System.EventArgs) Handles MenuItemSelfTest.Click
        Using test As New FormTesting
            If test.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim delay = CInt(Val(test.ComboBoxSetDelay.Text)) * 1000
            For d As Integer = 1 To If(test.CheckBoxDocuments.Checked, CInt(Val(test.TextBoxDocuments.Text)), 1)
                If test.CheckBoxDocuments.Checked OrElse ActiveDocument Is Nothing Then NewDocument()
                Dim view = ActiveDocument
                If test.CheckBoxSections.Checked Then
                    For s As Integer = 1 To CInt(Val(test.TextBoxSections.Text))
                        view.AddSection(Enumerations.SectionTypeEnumeration.OneColumn)
                    Next
                End If
                If test.CheckBoxDesignElements.Checked Then
                    For n As Integer = 1 To CInt(Val(test.TextBoxDesignElements.Text))
                        For Each name As String In {"Horizontal Line", "Text Block", "Title", "Vertical Space", "Epigraph", "Picture", "Title Group", "Number Line", "Fraction Line"}
                            view.AddDesignElement(name)
                        Next
                    Next
                End If
                If test.CheckBoxExerciseSets.Checked Then
                    For n As Integer = 1 To CInt(Val(test.TextBoxExerciseSets.Text))
                        For Each reference In SetReferences.Items
                            view.AddExerciseSetElementForTesting(reference.ListName, True, test.CheckBoxNoAnswerBanks.Checked, test.CheckBoxAnswerBanks.Checked)
                            Utilities.PauseForEvents(delay)
                        Next
                    Next
                End If
                If test.CheckBoxGenerateAll.Checked Then
                    For n As Integer = 1 To CInt(Val(test.TextBoxGenerateAll.Text))
                        view.GenerateSets()
                        Utilities.PauseForEvents(delay)
                    Next
                End If
                If test.CheckBoxShuffleAll.Checked Then
                    For n As Integer = 1 To CInt(Val(test.TextBoxShuffleAll.Text))
                        view.ShuffleSets()
                        Utilities.PauseForEvents(delay)
                    Next
                End If
            Next
            If test.CheckBoxError.Checked Then
                Try
                    Throw New InvalidOperationException("Error generated by the self-test.")
                Catch ex As InvalidOperationException
                    Exceptions.Handle(ex)
                End Try
            End If
        End Using
    End Sub

#End Region

End Class

''' <summary>
''' The theme colour table that dialogs read their canvas and base colours from.
''' </summary>
Public Class MetroColorTable
    Public Property CanvasColorShadeLighter As Color = Color.FromArgb(250, 250, 250)
    Public Property MetroPartColors As New MetroPartColorTable
End Class

Public Class MetroPartColorTable
    Public Property BaseColor As Color = Color.FromArgb(43, 87, 154)
    Public Property CanvasColor As Color = Color.White
End Class
