' Offers a drop-down list choice between Auto, One and Two for a QuestionsPerRowLimit2Enumeration
' value. Setup selects the row for the current Columns, and selection changes copy the row back
' into Columns. A mouse click or the Enter key ends the edit through the editor service, which
' must be assigned first.
Imports ZallaLor.MathResourceStudio7.Enumerations
Namespace Properties.Editors
Public Class EditorColumnsLimit2Control
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Property Columns As QuestionsPerRowLimit2Enumeration

    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    Public Sub New()
        Me.InitializeComponent()
        Dim DefaultFontInstance As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font =
            New Font(DefaultFontInstance.Name _
                     , 9.75!, DefaultFontInstance.Style)
    End Sub
    ''' <summary>
    ''' Sizes the control to fit its three rows exactly; for example, at 16 pixels per row the
    ''' height becomes 48.
    ''' </summary>
    Private Sub EditorColumnsControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Height = Me.ListBox1.ItemHeight * Me.ListBox1.Items.Count()
    End Sub

    ''' <summary>
    ''' Row 0 is Auto, row 1 is One and row 2 is Two. Any other Columns value selects nothing new.
    ''' </summary>
    Public Sub Setup()
        Select Case Me.Columns
            Case QuestionsPerRowLimit2Enumeration.Auto
                Me.ListBox1.SelectedIndex = 0
            Case QuestionsPerRowLimit2Enumeration.One
                Me.ListBox1.SelectedIndex = 1
            Case QuestionsPerRowLimit2Enumeration.Two
                Me.ListBox1.SelectedIndex = 2
        End Select
    End Sub

    Private Sub ListBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ListBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.EditorService.CloseDropDown()
        End If
    End Sub

    Private Sub ListBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseClick
        Me.EditorService.CloseDropDown()
    End Sub

    ''' <summary>
    ''' Runs when Setup changes the index as well as when the user does. Indexes outside 0 to 2
    ''' leave Columns untouched.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Select Case Me.ListBox1.SelectedIndex
            Case 0
                Me.Columns = QuestionsPerRowLimit2Enumeration.Auto
            Case 1
                Me.Columns = QuestionsPerRowLimit2Enumeration.One
            Case 2
                Me.Columns = QuestionsPerRowLimit2Enumeration.Two
        End Select
    End Sub
End Class
End Namespace
