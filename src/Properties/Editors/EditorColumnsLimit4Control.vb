' Lets the user choose Auto or One through Four for a QuestionsPerRowLimit4Enumeration value from
' a list shown as an editor drop-down. The caller fills Columns and EditorService and calls Setup
' before showing it. From then on each selection change keeps Columns in step with the highlighted
' row. Enter or a click closes the drop-down through the editor service.
Imports ZallaLor.MathResourceStudio7.Enumerations
Namespace Properties.Editors
Public Class EditorColumnsLimit4Control
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Property Columns As QuestionsPerRowLimit4Enumeration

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
    ''' Height is item height times item count, so five rows of 16 pixels give 80 with no scroll
    ''' bar.
    ''' </summary>
    Private Sub EditorColumnsControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Height = Me.ListBox1.ItemHeight * Me.ListBox1.Items.Count()
    End Sub

    ''' <summary>
    ''' Maps Auto to row 0 and One through Four to rows 1 to 4. The resulting SelectedIndexChanged
    ''' stores the same value back.
    ''' </summary>
    Public Sub Setup()
        Select Case Me.Columns
            Case QuestionsPerRowLimit4Enumeration.Auto
                Me.ListBox1.SelectedIndex = 0
            Case QuestionsPerRowLimit4Enumeration.One
                Me.ListBox1.SelectedIndex = 1
            Case QuestionsPerRowLimit4Enumeration.Two
                Me.ListBox1.SelectedIndex = 2
            Case QuestionsPerRowLimit4Enumeration.Three
                Me.ListBox1.SelectedIndex = 3
            Case QuestionsPerRowLimit4Enumeration.Four
                Me.ListBox1.SelectedIndex = 4
        End Select
    End Sub

    ''' <summary>
    ''' Closing relies on EditorService, so it has to be assigned before this handler or the click
    ''' handler can run.
    ''' </summary>
    Private Sub ListBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ListBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.EditorService.CloseDropDown()
        End If
    End Sub

    Private Sub ListBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseClick
        Me.EditorService.CloseDropDown()
    End Sub

    ''' <summary>
    ''' Mirrors Setup row for row. A cleared selection (-1) keeps the previous Columns value.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Select Case Me.ListBox1.SelectedIndex
            Case 0
                Me.Columns = QuestionsPerRowLimit4Enumeration.Auto
            Case 1
                Me.Columns = QuestionsPerRowLimit4Enumeration.One
            Case 2
                Me.Columns = QuestionsPerRowLimit4Enumeration.Two
            Case 3
                Me.Columns = QuestionsPerRowLimit4Enumeration.Three
            Case 4
                Me.Columns = QuestionsPerRowLimit4Enumeration.Four
        End Select
    End Sub
End Class
End Namespace
