' Provides a dialog that takes a low and a high decimal bound and produces a random number between
' them. Key filtering limits the two bound boxes to digits, control keys, decimal separators and
' minus signs. CheckRange parses and compares the bounds, warns and refocuses the faulty box on
' failure, and returns an empty string in that case. The Check button shows a successful result in
' the third box, and closing with OK is cancelled while the bounds are invalid.
Namespace CustomWordProblems
Public Class WordProblemsNumberEditor

    Private m_arrayTextBox As TextBox()


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' Set the application default font.
        Dim font As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(font.Name, 9.0F, font.Style)
        SuperTooltip1.DefaultFont = New System.Drawing.Font(font.Name, 9.0F, font.Style)

        ' The order matters because CheckRange uses index 0 for the low box and index 1 for the
        ' high box.
        m_arrayTextBox = {TextBoxLowRange, TextBoxHighRange, TextBoxCheckRange}

        Dim intCount As Integer = m_arrayTextBox.Length - 1
        For intIndex As Integer = 0 To intCount
            ' The entry boxes get 9.75 pt, slightly larger than the 9 pt form font.
            m_arrayTextBox(intIndex).Font = New System.Drawing.Font(font.Name, 9.75F, font.Style)
        Next

        TextBoxLowRange.Text = "0"
        TextBoxHighRange.Text = "0"
    End Sub

    Private Sub WordProblemsNumberEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TextBoxLowRange.Focus()
        TextBoxLowRange.SelectionStart = 0
        ' Selecting from the start means the user's first keystroke replaces the default "0" set
        ' in the constructor.
        TextBoxLowRange.SelectionLength = 9
    End Sub

    Private Sub WordProblemsNumberEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim strMessage As String = CheckRange()
            If strMessage = String.Empty Then
                ' Cancelling keeps the dialog open so the user can correct the bounds after the
                ' warning.
                e.Cancel = True
            End If
        End If
    End Sub

    'Restricts the cursor to only numeric input from a user.
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxLowRange.KeyPress, TextBoxHighRange.KeyPress

        Const canProceed As Boolean = True

        ' canProceed is True, so each test passes exactly when the character matches. A misplaced
        ' minus, such as "5-", still gets through here and is then rejected by TryParse in
        ' CheckRange.
        If canProceed = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf canProceed = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf canProceed = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf canProceed = ("-" = e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Sub ButtonCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCheck.Click
        Dim strMessage As String = CheckRange()
        ' An empty result means a warning was already shown, so the result box keeps its previous
        ' value.
        If strMessage Is Nothing OrElse strMessage = String.Empty Then
            Exit Sub
        End If
        TextBoxCheckRange.Text = strMessage
    End Sub

    Private Function CheckRange() As String
        Dim strLowRange As String = TextBoxLowRange.Text
        Dim strHighRange As String = TextBoxHighRange.Text

        Dim dcmLowRange As Decimal
        If Not Decimal.TryParse(strLowRange, dcmLowRange) Then
            Dim warning As String = "The low range value is not a valid number."
            Utilities.ShowWarningMessage(warning)
            m_arrayTextBox(0).SelectionStart = 0
            m_arrayTextBox(0).SelectionLength = 9
            m_arrayTextBox(0).Focus()
            Return String.Empty
        End If

        Dim dcmHighRange As Decimal
        If Not Decimal.TryParse(strHighRange, dcmHighRange) Then
            Dim warning As String = "The high range value is not a valid number."
            Utilities.ShowWarningMessage(warning)
            m_arrayTextBox(1).SelectionStart = 0
            m_arrayTextBox(1).SelectionLength = 9
            m_arrayTextBox(1).Focus()
            Return String.Empty
        End If

        ' Equal bounds are accepted, but low 5 with high 3 gives a warning.
        If dcmLowRange > dcmHighRange Then
            Dim warning As String = "The low range value cannot be greater than the high range value."
            Utilities.ShowWarningMessage(warning)
            Return String.Empty
        End If

        ' The precision for the random value is taken from the two bounds.
        Dim intNumberOfDecimalPlaces As Integer = WordProblemsUtilities.GetGreatestNumberOfDecimalPlaces(dcmLowRange, dcmHighRange)
        Dim dcmRandomNumber As Decimal = WordProblemsUtilities.GetRandomDecimal(dcmLowRange, dcmHighRange, intNumberOfDecimalPlaces)
        ' CStr formats with the current culture's decimal separator.
        Dim strMessage As String = CStr(dcmRandomNumber)
        Return strMessage
    End Function

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

End Class
End Namespace
