' Shows a QuestionsPerRowEnumeration value as a list-box choice inside a drop-down run by an
' IWindowsFormsEditorService. The caller sets Columns and EditorService, then calls Setup to
' highlight the matching row. Each later selection writes its value back into Columns, and a click
' or Enter closes the drop-down so the caller can read the result. List positions 0 to 10 stand
' for Auto and then One through Ten, so both mappings below depend on that order.
Imports ZallaLor.MathResourceStudio7.Enumerations
Namespace Properties.Editors
Public Class EditorColumnsControl
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    ''' <summary>
    ''' Holds the current choice: Setup reads it, and every change of list selection rewrites it.
    ''' </summary>
    Public Property Columns As QuestionsPerRowEnumeration

    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    ''' <summary>
    ''' Takes the family and style of the system message-box font but fixes the size at 9.75 points.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        Dim DefaultFontInstance As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font =
            New Font(DefaultFontInstance.Name _
                     , 9.75!, DefaultFontInstance.Style)
    End Sub
    ''' <summary>
    ''' Makes the control exactly tall enough for every row with no scrolling; for example, 11 rows
    ''' of 16 pixels give a height of 176.
    ''' </summary>
    Private Sub EditorColumnsControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Height = Me.ListBox1.ItemHeight * Me.ListBox1.Items.Count()
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex raises SelectedIndexChanged, which stores the same value back into
    ''' Columns. A value with no matching Case leaves the selection as it was.
    ''' </summary>
    Public Sub Setup()
        Select Case Me.Columns
            Case QuestionsPerRowEnumeration.Auto
                Me.ListBox1.SelectedIndex = 0
            Case QuestionsPerRowEnumeration.One
                Me.ListBox1.SelectedIndex = 1
            Case QuestionsPerRowEnumeration.Two
                Me.ListBox1.SelectedIndex = 2
            Case QuestionsPerRowEnumeration.Three
                Me.ListBox1.SelectedIndex = 3
            Case QuestionsPerRowEnumeration.Four
                Me.ListBox1.SelectedIndex = 4
            Case QuestionsPerRowEnumeration.Five
                Me.ListBox1.SelectedIndex = 5
            Case QuestionsPerRowEnumeration.Six
                Me.ListBox1.SelectedIndex = 6
            Case QuestionsPerRowEnumeration.Seven
                Me.ListBox1.SelectedIndex = 7
            Case QuestionsPerRowEnumeration.Eight
                Me.ListBox1.SelectedIndex = 8
            Case QuestionsPerRowEnumeration.Nine
                Me.ListBox1.SelectedIndex = 9
            Case QuestionsPerRowEnumeration.Ten
                Me.ListBox1.SelectedIndex = 10
        End Select
    End Sub

    ''' <summary>
    ''' EditorService must be set before the user presses Enter or clicks, since both handlers call
    ''' CloseDropDown on it.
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
    ''' Reverses Setup. An index of -1, or any index outside 0 to 10, leaves Columns unchanged.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Select Case Me.ListBox1.SelectedIndex
            Case 0
                Me.Columns = QuestionsPerRowEnumeration.Auto
            Case 1
                Me.Columns = QuestionsPerRowEnumeration.One
            Case 2
                Me.Columns = QuestionsPerRowEnumeration.Two
            Case 3
                Me.Columns = QuestionsPerRowEnumeration.Three
            Case 4
                Me.Columns = QuestionsPerRowEnumeration.Four
            Case 5
                Me.Columns = QuestionsPerRowEnumeration.Five
            Case 6
                Me.Columns = QuestionsPerRowEnumeration.Six
            Case 7
                Me.Columns = QuestionsPerRowEnumeration.Seven
            Case 8
                Me.Columns = QuestionsPerRowEnumeration.Eight
            Case 9
                Me.Columns = QuestionsPerRowEnumeration.Nine
            Case 10
                Me.Columns = QuestionsPerRowEnumeration.Ten
        End Select
    End Sub
End Class
End Namespace
