' Drop-down list that a property editor uses to choose a QuestionsPerRowLimit5Enumeration value.
' The caller sets Columns and EditorService, then calls Setup to select the matching row. Changing
' the selection writes the choice back to Columns. A click or the Enter key closes the drop-down
' through EditorService, after which the caller can read Columns.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorColumnsLimit5Control

    Public Sub New()

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Update font.
        Dim messageBoxFont As Font = Drawing.SystemFonts.MessageBoxFont
        ' Uses the system message-box font family and style at 9.75 points.
        Me.Font = New Font(messageBoxFont.Name, 9.75!, messageBoxFont.Style)
    End Sub
    Public Property Columns() As Enumerations.QuestionsPerRowLimit5Enumeration
        Get
            Return _Columns
        End Get
        Set(value As Enumerations.QuestionsPerRowLimit5Enumeration)
            _Columns = value
        End Set
    End Property
    Private _Columns As Enumerations.QuestionsPerRowLimit5Enumeration
    ''' <summary>
    ''' Must be set before the list is clicked or Enter is pressed, since both handlers close the
    ''' drop-down through it.
    ''' </summary>
    Friend Property EditorService() As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(value As IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property
    Private _editorService As IWindowsFormsEditorService
    Private Sub EditorColumnsControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Makes the control exactly tall enough for all items; for example, 6 items of height 16
        ' give 96.
        Me.Height = Me.ListBox1.ItemHeight * Me.ListBox1.Items.Count
    End Sub
    ''' <summary>
    ''' Maps each enumeration value to its list row, Auto at 0 and One to Five at 1 to 5; an
    ''' unmatched value leaves the selection unchanged.
    ''' </summary>
    Public Sub Setup()
        Select Case Me.Columns
            Case Enumerations.QuestionsPerRowLimit5Enumeration.Auto
                Me.ListBox1.SelectedIndex = 0
            Case Enumerations.QuestionsPerRowLimit5Enumeration.One
                Me.ListBox1.SelectedIndex = 1
            Case Enumerations.QuestionsPerRowLimit5Enumeration.Two
                Me.ListBox1.SelectedIndex = 2
            Case Enumerations.QuestionsPerRowLimit5Enumeration.Three
                Me.ListBox1.SelectedIndex = 3
            Case Enumerations.QuestionsPerRowLimit5Enumeration.Four
                Me.ListBox1.SelectedIndex = 4
            Case Enumerations.QuestionsPerRowLimit5Enumeration.Five
                Me.ListBox1.SelectedIndex = 5
        End Select
    End Sub
    Private Sub ListBox1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.EditorService.CloseDropDown()
        End If
    End Sub
    Private Sub ListBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseClick
        Me.EditorService.CloseDropDown()
    End Sub
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' The reverse of Setup: row 0 maps to Auto, and rows 1 to 5 map to One to Five. Any other
        ' index, such as -1 when nothing is selected, leaves Columns as it was.
        Select Case ListBox1.SelectedIndex
            Case 0
                Me.Columns = Enumerations.QuestionsPerRowLimit5Enumeration.Auto
            Case 1
                Me.Columns = Enumerations.QuestionsPerRowLimit5Enumeration.One
            Case 2
                Me.Columns = Enumerations.QuestionsPerRowLimit5Enumeration.Two
            Case 3
                Me.Columns = Enumerations.QuestionsPerRowLimit5Enumeration.Three
            Case 4
                Me.Columns = Enumerations.QuestionsPerRowLimit5Enumeration.Four
            Case 5
                Me.Columns = Enumerations.QuestionsPerRowLimit5Enumeration.Five
        End Select
    End Sub
End Class
End Namespace
