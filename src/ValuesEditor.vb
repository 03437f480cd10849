''' <summary>
''' The exercise editor of the activities whose values are whole numbers typed in up to three
''' boxes (TextBox1 to TextBox3). Each editor below names its boxes; the caller fills and reads them.
''' </summary>
Public Class ValuesEditor

    ''' <summary>
    ''' Boxes in screen order, so an index here matches the caption index in ShowBoxes and the
    ''' position tested on key press and on closing.
    ''' </summary>
    Private _textBoxes As TextBox()
    ''' <summary>
    ''' Count of leading boxes that take whole numbers; until ShowBoxes runs it is 0, so no key is
    ''' filtered and nothing is parsed on OK.
    ''' </summary>
    Private _numericCount As Integer

    Public Sub New()
        InitializeComponent()
        Dim s As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the face and style of the system message box font but fixes the size at 9 points.
        Me.Font = New Drawing.Font(s.Name, 9, s.Style)
        ' Filled after InitializeComponent, which creates the boxes; before that call the fields
        ' are Nothing.
        _textBoxes = {TextBox1, TextBox2, TextBox3}
    End Sub

    ''' <summary>
    ''' Shows one box per caption and hides the rest; the first numericCount boxes take whole
    ''' numbers only, any later box takes text.
    ''' </summary>
    Protected Sub ShowBoxes(numericCount As Integer, ParamArray captions As String())
        Dim labels As Label() = {Label1, Label2, Label3}
        _numericCount = numericCount
        For i As Integer = 0 To 2
            labels(i).Visible = i < captions.Length
            _textBoxes(i).Visible = i < captions.Length
            If i < captions.Length Then labels(i).Text = captions(i)
            ' Boxes from numericCount on become left-aligned text boxes of up to 200 characters;
            ' numeric boxes keep the designer's alignment and length.
            If i >= numericCount Then
                _textBoxes(i).TextAlign = HorizontalAlignment.Left
                _textBoxes(i).MaxLength = 200
            End If
        Next
        ' Each missing caption removes one 48-pixel row: two captions move the buttons up and
        ' shrink the group box and form by 48, one caption by 96. Heights drop from their current
        ' values, so each call shrinks them again.
        Dim shift As Integer = 48 * (3 - captions.Length)
        GroupBox1.Height -= shift
        ButtonOk.Top -= shift
        ButtonCancel.Top -= shift
        ClientSize = New Size(ClientSize.Width, ClientSize.Height - shift)
    End Sub

    Private Sub ValuesEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Activated fires each time the dialog regains focus, so coming back to it selects the
        ' first box's text again.
        TextBox1.Focus()
        TextBox1.SelectAll()
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress
        If Array.IndexOf(_textBoxes, sender) >= _numericCount Then Return
        ' Setting Handled drops the key: only digits, control keys such as Backspace and '-' get
        ' through, with no check of where '-' goes, so "5-" can be typed; the closing check parses
        ' the text.
        e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = "-"c)
    End Sub

    Private Sub ValuesEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult <> DialogResult.OK Then Return
        Dim value As Integer
        For i As Integer = 0 To _numericCount - 1
            ' Hidden boxes are skipped; an empty box, a lone "-" or a value beyond Integer's range
            ' fails TryParse.
            If _textBoxes(i).Visible AndAlso Not Integer.TryParse(_textBoxes(i).Text, value) Then
                MsgBox("Not a valid number.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Application.ProductName)
                _textBoxes(i).Focus()
                _textBoxes(i).SelectAll()
                ' Cancelling the close keeps the dialog open on the first bad box, selected for
                ' retyping; later boxes are checked on the next OK.
                e.Cancel = True
                Return
            End If
        Next
    End Sub

End Class

Public Class AssociativePropertyEditor
    Inherits ValuesEditor
    Public Sub New()
        ShowBoxes(3, "Value 1:", "Value 2:", "Value 3:")
    End Sub
End Class

Public Class CommutativePropertyEditor
    Inherits ValuesEditor
    Public Sub New()
        ShowBoxes(2, "Value 1:", "Value 2:")
    End Sub
End Class

Public Class DistributivePropertyEditor
    Inherits ValuesEditor
    Public Sub New()
        ShowBoxes(3, "Value 1:", "Value 2:", "Value 3:")
    End Sub
End Class

Public Class BeforeAfterBetweenEditor
    Inherits ValuesEditor
    Public Sub New()
        ShowBoxes(1, "First value:")
    End Sub
End Class

Public Class TellingTimeEditor
    Inherits ValuesEditor
    Public Sub New()
        ShowBoxes(3, "Hour:", "Minutes:", "Seconds:")
    End Sub
End Class

Namespace Numeration

    Public Class CountingPatternsEditor
        Inherits ValuesEditor
        Public Sub New()
            ' Only the first two boxes are numeric; Instructions takes free text of up to 200
            ' characters.
            ShowBoxes(2, "Count from:", "Count by:", "Instructions:")
        End Sub
    End Class

    Public Class GreatestCommonFactorEditor
        Inherits ValuesEditor
        Public Sub New()
            ShowBoxes(2, "Value 1:", "Value 2:")
        End Sub
    End Class

    Public Class LowestCommonMultipleEditor
        Inherits ValuesEditor
        Public Sub New()
            ShowBoxes(2, "Value 1:", "Value 2:")
        End Sub
    End Class

End Namespace
