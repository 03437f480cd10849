' A dialog for editing numbering settings (system, style and direction) and the font and color
' used for numbers. The caller fills Numbering, FontNumbering and ColorNumbering before showing
' it; Load copies them into the controls while m_blockEvents silences the change handlers. Changes
' to the font, style and size combos go through GetFontStyles and ShowSample, which rebuild
' LabelSampleText as a live preview. When the dialog closes with OK, the font and color are read
' back from that preview label and the enums from the radio buttons.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Public Class FormNumbering

#Region "Properties"

    ''' <summary>
    ''' Created in the constructor and changed in place on OK, so a caller may read it after the
    ''' dialog closes or replace it beforehand.
    ''' </summary>
    Public Property Numbering As NumberingProperties
    ''' <summary>
    ''' Must be set before the form loads, because Load reads its Name, Style and Size without a
    ''' null check.
    ''' </summary>
    Public Property FontNumbering As Font
    Public Property ColorNumbering As Color

#End Region

#Region "Private objectives"

    ''' <summary>
    ''' True only while Load fills the controls, so that setting their values in code does not run
    ''' the selection and Leave handlers.
    ''' </summary>
    Private m_blockEvents As Boolean
    ''' <summary>
    ''' The last font ShowSample created itself, kept so that it can be disposed when the next one
    ''' replaces it; Nothing when the fallback font is showing.
    ''' </summary>
    Private m_sampleFont As Font

#End Region

#Region "Initialization"

    Public Sub New()

        Numbering = New NumberingProperties
        InitializeComponent() ' This call is required by the Windows Form Designer.

        ' Use this dialog font rather than the font from designer
        Dim dialogFont As Font = SystemFonts.MessageBoxFont
        ' A new Font is built from the message box font's name, size and style rather than
        ' assigning the system font object itself.
        Me.Font = New Font(dialogFont.Name, dialogFont.Size, dialogFont.Style)

        ' Runs after InitializeComponent so that every designer control exists when the tab order
        ' is assigned.
        Dim t As New TabOrderManager(Me)
        t.SetTabOrder(TabOrderManager.TabScheme.DownFirst)

    End Sub

    Private Sub FormNumbering_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "DocumentNumbering.htm")
    End Sub
    Private Sub FormNumbering_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ' Cancelling stops the form from entering the default context-help mode and shows the help
        ' topic instead.
        e.Cancel = True
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "DocumentNumbering.htm")
    End Sub

    Private Sub FormNumbering_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_blockEvents = True

        ' Populate Font control
        ComboBoxExFont.LoadFonts()
        ComboBoxExFont.DropDownWidth = 368

        ' Populate Sizes control
        GetFontSizes()

        ' The order matters. The family name is set first, then the style list is built for that
        ' family, and only then is the style text chosen. A stored Bold Or Italic style gives the
        ' string "Bold, Italic", which matches the combined entry GetFontStyles adds.
        ComboBoxExFont.Text = FontNumbering.Name
        ' Called directly because the font combo's SelectedIndexChanged handler is blocked during
        ' Load.
        GetFontStyles(FontNumbering.Name)
        ComboBoxExStyles.Text = FontNumbering.Style.ToString
        ' The Single size becomes the combo text, for example 12 becomes "12".
        ComboBoxExSizes.Text = FontNumbering.Size

        ColorPickerButton1.SelectedColor = ColorNumbering
        LabelSampleText.ForeColor = ColorNumbering

        ' Called directly because the blocked handlers will not build the first preview.
        ShowSample()

        ' A value not listed in any case leaves every radio button in the group unchecked.
        Select Case Numbering.NumberingSystem
            Case Enumerations.NumberingSystemEnumeration.None
                RadioButtonSystemNone.Checked = True
            Case Enumerations.NumberingSystemEnumeration.Document
                RadioButtonSystemDocument.Checked = True
            Case Enumerations.NumberingSystemEnumeration.ExerciseSet
                RadioButtonSystemExerciseSet.Checked = True
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly
                RadioButtonSystemExerciseSetLetterOnly.Checked = True
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetNoLetter
                RadioButtonSystemExerciseSetNoLetter.Checked = True
        End Select

        Select Case Numbering.NumberingStyle
            Case Enumerations.NumberingStyle.Period
                RadioButtonStylePeriod.Checked = True
            Case Enumerations.NumberingStyle.Parenthesis
                RadioButtonStyleParenthesis.Checked = True
            Case Enumerations.NumberingStyle.Circle
                RadioButtonStyleCircle.Checked = True
            Case Enumerations.NumberingStyle.None
                RadioButtonStyleNone.Checked = True
        End Select

        Select Case Numbering.Direction
            Case Enumerations.NumberingDirectionEnumeration.ByColumn
                RadioButtonByColumn.Checked = True
            Case Enumerations.NumberingDirectionEnumeration.ByRow
                RadioButtonByRow.Checked = True
        End Select

        m_blockEvents = False
    End Sub

    Private Sub FormNumbering_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult = DialogResult.OK Then
            ' An invalid or out-of-range size cancels the close, so the dialog stays open.
            If FontSizeOk() = False Then
                e.Cancel = True
            End If

            ' Whatever ShowSample last applied is returned. This may be the sans-serif fallback if
            ' the chosen name and style could not be built into a font.
            FontNumbering = LabelSampleText.Font
            ColorNumbering = LabelSampleText.ForeColor

            ' Select Case True takes the first checked radio button. If none is checked, the
            ' property keeps its previous value.
            Select Case True
                Case RadioButtonSystemNone.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.None
                Case RadioButtonSystemDocument.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.Document
                Case RadioButtonSystemExerciseSet.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.ExerciseSet
                Case RadioButtonSystemExerciseSetLetterOnly.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly
                Case RadioButtonSystemExerciseSetNoLetter.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.ExerciseSetNoLetter
            End Select
            Select Case True
                Case RadioButtonStylePeriod.Checked
                    Numbering.NumberingStyle = Enumerations.NumberingStyle.Period
                Case RadioButtonStyleParenthesis.Checked
                    Numbering.NumberingStyle = Enumerations.NumberingStyle.Parenthesis
                Case RadioButtonStyleCircle.Checked
                    Numbering.NumberingStyle = Enumerations.NumberingStyle.Circle
                Case RadioButtonStyleNone.Checked
                    Numbering.NumberingStyle = Enumerations.NumberingStyle.None
            End Select
            Select Case True
                Case RadioButtonByColumn.Checked
                    Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByColumn
                Case RadioButtonByRow.Checked
                    Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByRow
            End Select
        End If
    End Sub

#End Region

#Region "Private methods"

    Private Sub ColorPickerButton1_SelectedColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        LabelSampleText.ForeColor = ColorPickerButton1.SelectedColor
    End Sub

    Private Sub GetFontStyles(ByVal fontName As String)

        Dim firstStyle As String
        Dim setFirstStyle As Boolean

        Dim fontFamily As FontFamily = Nothing
        Try
            ' a little chicanery here to remember the style
            firstStyle = ComboBoxExStyles.Text
            ' Throws ArgumentException for a family that is not installed. With no Catch, the
            ' exception reaches the caller, while Finally still disposes any family that was
            ' created.
            fontFamily = New FontFamily(fontName)
            ComboBoxExStyles.Items.Clear()
            If fontFamily.IsStyleAvailable(FontStyle.Regular) = True Then
                ComboBoxExStyles.Items.Add(FontStyle.Regular.ToString)
            End If
            If fontFamily.IsStyleAvailable(FontStyle.Italic) = True Then
                ComboBoxExStyles.Items.Add(FontStyle.Italic.ToString)
            End If
            If fontFamily.IsStyleAvailable(FontStyle.Bold) = True Then
                ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString)
            End If
            ' The combined entry is offered only when Bold and Italic are each available on their
            ' own. Its text matches the "Bold, Italic" case in GetFontStyleFromString.
            If fontFamily.IsStyleAvailable(FontStyle.Italic) = True And fontFamily.IsStyleAvailable(FontStyle.Bold) = True Then
                ComboBoxExStyles.Items.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}", FontStyle.Bold, FontStyle.Italic))
            End If

            Dim index As Integer
            For index = 0 To ComboBoxExStyles.Items.Count - 1
                If ComboBoxExStyles.Items.Item(index).ToString = firstStyle Then
                    ComboBoxExStyles.Text = firstStyle
                    setFirstStyle = True
                    Exit For
                End If
            Next

            ' If the old style is gone, for example Italic on a family without it, the first
            ' available style is selected instead. The preview is refreshed through the style
            ' combo's SelectedIndexChanged handler, not here.
            If setFirstStyle = False Then
                If ComboBoxExStyles.Items.Count > 0 Then
                    ComboBoxExStyles.SelectedIndex = 0
                End If
            End If
        Finally
            If Not fontFamily Is Nothing Then
                fontFamily.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Called once from Load, because a second call would add duplicate entries. Every size listed
    ''' lies inside the 4 to 144 range that FontSizeOk enforces.
    ''' </summary>
    Private Sub GetFontSizes()
        ComboBoxExSizes.Items.Add(8)
        ComboBoxExSizes.Items.Add(9)
        ComboBoxExSizes.Items.Add(10)
        ComboBoxExSizes.Items.Add(11)
        ComboBoxExSizes.Items.Add(12)
        ComboBoxExSizes.Items.Add(13)
        ComboBoxExSizes.Items.Add(14)
        ComboBoxExSizes.Items.Add(15)
        ComboBoxExSizes.Items.Add(16)
        ComboBoxExSizes.Items.Add(18)
        ComboBoxExSizes.Items.Add(20)
        ComboBoxExSizes.Items.Add(22)
        ComboBoxExSizes.Items.Add(24)
        ComboBoxExSizes.Items.Add(26)
        ComboBoxExSizes.Items.Add(28)
        ComboBoxExSizes.Items.Add(36)
        ComboBoxExSizes.Items.Add(48)
        ComboBoxExSizes.Items.Add(72)
    End Sub

    Private Sub ShowSample()
        ' With an invalid size the previous preview font stays on the label.
        If FontSizeOk() = False Then
            Exit Sub
        End If

        Dim fontStyle As FontStyle = GetFontStyleFromString(ComboBoxExStyles.Text)
        Dim fontSize As Single = CSng(ComboBoxExSizes.Text)
        Dim fontName As String = ComboBoxExFont.Text
        Dim fontOfChoice As Font = Nothing
        Dim previousFont As Font = m_sampleFont
        Try
            ' The Font constructor throws ArgumentException when the name or style cannot be used.
            ' The fallback is then shown, and m_sampleFont is cleared so that the fallback is not
            ' disposed on the next call.
            fontOfChoice = New Font(fontName, fontSize, fontStyle)
            m_sampleFont = fontOfChoice
        Catch ex As System.ArgumentException
            fontOfChoice = FontUtilities.GetFullStyleSansSerifFont(fontSize)
            m_sampleFont = Nothing
        End Try
        LabelSampleText.Font = fontOfChoice
        ' The font being replaced is disposed only if this method created it and it is not the
        ' caller's FontNumbering object.
        If previousFont IsNot Nothing AndAlso previousFont IsNot FontNumbering Then
            previousFont.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The strings match FontStyle.ToString output and the combined item text. Any other text,
    ''' including an empty one, maps to Regular.
    ''' </summary>
    Private Shared Function GetFontStyleFromString(ByVal styleName As String) As FontStyle
        Select Case styleName
            Case "Regular"
                Return FontStyle.Regular
            Case "Bold"
                Return FontStyle.Bold
            Case "Italic"
                Return FontStyle.Italic
            Case "Bold, Italic"
                Return FontStyle.Bold Or FontStyle.Italic
            Case Else
                Return FontStyle.Regular
        End Select
    End Function

    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExFont.SelectedIndexChanged
        If m_blockEvents = True Then
            Exit Sub
        End If
        ' Only the style list is rebuilt here; the sample updates when that rebuild changes the
        ' style selection.
        GetFontStyles(ComboBoxExFont.Text)
    End Sub

    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExStyles.SelectedIndexChanged
        If m_blockEvents = True Then
            Exit Sub
        End If
        ShowSample()
    End Sub

    Private Sub ComboBoxSizes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxExSizes.KeyPress
        Select Case True
            ' Only digits and control keys such as Backspace get through, so a decimal point
            ' cannot be typed. Char.IsNumber also accepts other Unicode numerals, which IsNumeric
            ' may later reject.
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Typing a size does not change SelectedIndex, so a typed value reaches the preview when focus
    ''' leaves the combo.
    ''' </summary>
    Private Sub ComboBoxSizes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.Leave
        If m_blockEvents = True Then
            Exit Sub
        End If
        ShowSample()
    End Sub

    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.SelectedIndexChanged
        If m_blockEvents = True Then
            Exit Sub
        End If
        ShowSample()
    End Sub

    Private Function FontSizeOk() As Boolean
        ' A non-numeric or empty size returns False without a message. A numeric value outside 4
        ' to 144, such as 3 or 200, shows a warning and moves focus back to the size combo.
        If IsNumeric(ComboBoxExSizes.Text) Then
            Dim fs As Single = CSng(ComboBoxExSizes.Text)
            If fs < 4 Or fs > 144 Then
                Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                ComboBoxExSizes.Focus()
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

#End Region

End Class
