''' <summary>
''' A dialog for two numbers of an exercise. When it activates, the first box gets focus with its
''' text selected, and keys are filtered to digits and control keys. Closing with OK is refused
''' until every box in TextBoxArray parses as a Decimal, and the first box that fails is reported,
''' selected and focused.
''' </summary>
Public Class BasicAdditionRegroupingEditor
    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        With System.Drawing.SystemFonts.MessageBoxFont
            Me.Font = New System.Drawing.Font(.Name, 9, .Style)
        End With

        ' IsValidEdit walks this list in order, so TextBox1 is checked and reported before
        ' TextBox2.
        Me.TextBoxArray = New List(Of TextBox) From {Me.TextBox1, Me.TextBox2}

    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

#Region "Validation"
    Friend TextBoxArray As List(Of TextBox)

    ''' <summary>
    ''' Digits and control keys such as Backspace pass through, and every other key is swallowed, so
    ''' a minus sign or decimal point cannot be typed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress

        Const VALID_KEYCHARS As Boolean = True

        Select Case Char.IsNumber(e.KeyChar)
            Case VALID_KEYCHARS
                e.Handled = False
            Case Else
                Select Case Char.IsControl(e.KeyChar)
                    Case VALID_KEYCHARS
                        e.Handled = False
                    Case Else
                        e.Handled = True
                End Select
        End Select

    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim d As Decimal

        For i = 0 To TextBoxArray.Count - 1
            If Decimal.TryParse(TextBoxArray(i).Text, d) = False Then
                MsgBox("Not a valid number.", vbExclamation + vbOKOnly, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only an OK close is checked, and an empty box fails the parse too; setting Cancel keeps the
    ''' dialog open on the bad box.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

End Class
