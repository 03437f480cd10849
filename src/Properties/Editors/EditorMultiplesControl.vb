' Drop-down editor that lets the user pick multiples with six check boxes, kept in sync with the
' pipe-separated Numbers string. The host sets Numbers and EditorService, then calls Setup to tick
' the matching boxes. Each later tick change rebuilds Numbers from the checked boxes' captions,
' and OK closes the drop-down through EditorService.
Namespace Properties.Editors
Partial Public Class EditorMultiplesControl

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim fntOldFont As Font = SystemFonts.MessageBoxFont

        ' Keeps the system message box font's family and style but fixes its size at 9 points.
        Me.Font = New Font(fntOldFont.Name, 9, fntOldFont.Style)
    End Sub

    ''' <summary>
    ''' True while Setup ticks boxes, so CheckedChanged does not rebuild Numbers while it is being
    ''' loaded.
    ''' </summary>
    Private m_blnBlockEvents As Boolean

    Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    Friend Property Numbers As String = String.Empty

    Friend Sub Setup()
        Dim arr_cbs() As CheckBox = {Me.CheckBox1, Me.CheckBox2, Me.CheckBox3, Me.CheckBox4, Me.CheckBox5, Me.CheckBox6}
        Dim arrValues() As String
        Dim sValue As String = String.Empty
        Dim intPosition As Integer

        arrValues = _numbers.Split("|"c)
        m_blnBlockEvents = True
        For i As Integer = 0 To arrValues.Length - 1
            sValue = arrValues(i)
            ' The first character of each token is skipped and the rest is a one-based box number,
            ' so "X1|X3" ticks CheckBox1 and CheckBox3.
            intPosition = CInt(sValue.Substring(1)) - 1 'subtract one to get the index within the array
            arr_cbs(intPosition).Checked = True
        Next i
        m_blnBlockEvents = False
    End Sub
    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        If Not m_blnBlockEvents Then
            Dim objCheckBox As CheckBox
            Dim arrCheckboxes As CheckBox()
            Dim intCount As Integer = 0
            Dim i As Integer

            arrCheckboxes = {Me.CheckBox1, Me.CheckBox2, Me.CheckBox3, Me.CheckBox4, Me.CheckBox5, Me.CheckBox6}
            _numbers = String.Empty
            For i = 0 To arrCheckboxes.Length - 1
                objCheckBox = arrCheckboxes(i)
                If objCheckBox.Checked Then
                    ' Each checked caption gets a trailing pipe, and the last pipe is trimmed
                    ' below, so checked captions X2 and X5 give "X2|X5".
                    _numbers &= objCheckBox.Text & "|"
                End If
            Next
            If _numbers <> String.Empty Then
                _numbers = _numbers.Substring(0, _numbers.Length - 1)
            Else
                _numbers = "X1" 'in case no value is selected, default to 1 as a multiple
            End If
        End If
    End Sub
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' Numbers already holds the latest selection, so closing the drop-down is all that is
        ' needed.
        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
