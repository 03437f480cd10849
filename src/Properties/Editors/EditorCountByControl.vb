Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorCountByControl


    Private arrChkBoxes() As CheckBox

    Private _editorService As IWindowsFormsEditorService
    Friend Property EditorService As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(value As IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property


    Private _countByValues As String = String.Empty
    Friend Property CountByValues As String
        Get
            Return _countByValues
        End Get
        Set(value As String)
            _countByValues = value
        End Set
    End Property


    ' Setup in a Setup() procedure because unless the designer has finished initializing everything is "nothing"
    ' Therefore cannot add CheckBoxes to array until after designer is finished, i.e. when Show() is called

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim prevFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message box typeface and style but fixes the size at 9 points.
        Me.Font = New Font(prevFont.Name, 9, prevFont.Style)

    End Sub


    Friend Sub Setup()

        ' Ten slots, indexes 0 to 9, one per box.
        ReDim arrChkBoxes(9)

        arrChkBoxes(0) = CheckBox1
        arrChkBoxes(1) = CheckBox2
        arrChkBoxes(2) = CheckBox3
        arrChkBoxes(3) = CheckBox4
        arrChkBoxes(4) = CheckBox5
        arrChkBoxes(5) = CheckBox6
        arrChkBoxes(6) = CheckBox7
        arrChkBoxes(7) = CheckBox8
        arrChkBoxes(8) = CheckBox9
        arrChkBoxes(9) = CheckBox10

        ' Populate array containing current CountBy values (split from CountByValues)
        Dim arrCountByValues() As String
        Dim delimiter As Char = "|"c
        ' An empty string splits into one empty item, which matches no box, so all stay unchecked.
        arrCountByValues = CountByValues.Split(delimiter)
        Dim value As String

        ' Uncheck all checkboxes before checking matches
        Dim cnt As Integer
        ' Clears earlier ticks so reopening shows only the saved values.
        For cnt = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(cnt).Checked = False
        Next

        ' Loop over array of CountBy values, looking for values that match checkboxes text
        ' If match found, check it.
        value = String.Empty
        For index As Integer = 0 To arrCountByValues.Length - 1
            value = arrCountByValues(index)
            For i As Integer = 0 To arrChkBoxes.Length - 1
                ' Matching is exact on the caption text, so a value with spaces or with no
                ' matching box is dropped silently and lost at the next Close.
                If arrChkBoxes(i).Text = value Then
                    arrChkBoxes(i).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub


    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Close()
    End Sub

    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        ' Enter on OK saves the same way as a click.
        If e.KeyCode = Keys.Enter Then Close()
    End Sub

    '--------------------------------------------------------------------------------------------------------
    ' Must build CountByValues string to ensure CountByProperty is bound to correct values after changes made
    Private Sub Close()
        Dim i As Integer = 0

        ' Build CountByValues containing data from controls
        ' Format:  1|2|3|4|5
        ' All values separated by pipe "|" character
        CountByValues = String.Empty
        ' Values are written in array order, 1 up to 100, whatever order they were ticked in.
        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked = True Then
                CountByValues &= (arrChkBoxes(i).Text & "|")
            End If
        Next

        ' Parse out trailing pipe "|" character
        ' If no values are selected default to 2
        If CountByValues <> String.Empty Then
            ' Drops the trailing pipe; ticking 2 and 5 builds "2|5|", saved as "2|5".
            CountByValues = CountByValues.Substring(0, CountByValues.Length - 1)
        Else
            ' Nothing ticked saves "2", so the property never ends up empty.
            CountByValues = 2
        End If

        ' EditorService must be set, and Setup must have run, before this closes the drop-down.
        EditorService.CloseDropDown()
    End Sub

    Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub

    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub

    Private Sub ButtonSelectAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonSelectAll.KeyUp
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub

    Private Sub ButtonClearAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonClearAll.KeyUp
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub

End Class
End Namespace
