' A dialog for editing word-problem answer settings whose decimal-place range is checked only when
' it closes with OK. The closing handler calls IsValidDecimals and cancels the close when the
' minimum exceeds the maximum, keeping the dialog open for correction.
Namespace CustomWordProblems
Public Class WordProblemsAnswerEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim theSystemFont As Font = SystemFonts.MessageBoxFont
        ' Fonts take the system message-box font's name and style at a fixed size, and both
        ' decimal inputs start at zero so the initial range is valid.
        Me.Font = New Font(theSystemFont.Name, 9, theSystemFont.Style)
        Me.SuperTooltip1.DefaultFont = New Font(theSystemFont.Name, 9, theSystemFont.Style)
        Me.IntegerInputMinDecimals.Font = New Font(theSystemFont.Name, 9.75, theSystemFont.Style)
        Me.IntegerInputMaxDecimals.Font = New Font(theSystemFont.Name, 9.75, theSystemFont.Style)
        Me.IntegerInputMinDecimals.Text = "0"
        Me.IntegerInputMaxDecimals.Text = "0"
    End Sub

    Private Sub WordProblemsNumberEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Closes with any other result are never blocked here.
    ''' </summary>
    Private Sub WordProblemsNumberEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            'do some validation
            Dim isValid As Boolean = IsValidDecimals()
            If isValid = False Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Because allowNegative is True, each comparison just tests its condition: digits, control
        ' keys, the decimal separator and minus pass, and all other keys are swallowed.
        Dim allowNegative As Boolean = True
        'allow negatives or numbers only.
        If Char.IsNumber(e.KeyChar) = allowNegative Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = allowNegative Then
            e.Handled = False
        ElseIf MyMath.Utilities.IsDecimalSeparator(e.KeyChar) = allowNegative Then
            e.Handled = False
        ElseIf (e.KeyChar = "-") = allowNegative Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidDecimals() As Boolean
        Dim minDecimals As Integer = Me.IntegerInputMinDecimals.Value
        Dim maxDecimals As Integer = Me.IntegerInputMaxDecimals.Value
        ' Equal bounds pass (min 2, max 2), while min 3, max 2 warns and returns False.
        If minDecimals > maxDecimals Then
            Utilities.ShowWarningMessage("The minimum number of decimal places cannot be greater than the maximum number of decimal places.")
            Return False
        Else
            Return True
        End If
    End Function


End Class
End Namespace
