' Turns text into RTF, restyles RTF with a new font or color, and splits RTF into display lines
' with pixel heights for layout. All of the work runs in hidden RichTextBox controls held at
' module level, so every call reuses the same boxes and the height fields that their
' ContentsResized handlers write. RichTextBoxSetup configures wrapping, scroll bars and the
' measuring StringFormat, and must run before the other methods. CreateRichTextLines fits the
' layout box to the requested width and shrinks it if the widest line, measured by
' GetCalculatedLineWidth, is too wide. It then takes line ranges from GetTextLinesStartAndEnd and
' builds one RichTextLineItem per range, with its height from GetLineHeight.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections

Module RichTextUtilities

#Region " Member Variables and Properties "

    ''' <summary>
    ''' Layout box used by TextToRtf and CreateRichTextLines; its ContentsResized handler stores the
    ''' content height in m_myRichTextBoxHeight.
    ''' </summary>
    Private WithEvents m_myRichTextBox As RichTextBox = New RichTextBox
    ''' <summary>
    ''' Measuring box for GetLineHeight; its ContentsResized handler writes m_lineHeight.
    ''' </summary>
    Private WithEvents m_rtbLineHeight As RichTextBox = New RichTextBox
    ''' <summary>
    ''' Working box shared by UpdateFont and UpdateColor; each call clears it first.
    ''' </summary>
    Private m_updateRichTextBox As RichTextBox = New RichTextBox
    Private m_myTextBox As New TextBox
    Private m_myRichTextBoxHeight As Integer
    ''' <summary>
    ''' Graphics taken from a hidden TextBox; GetCumulativeCharacterWidth uses it for every
    ''' MeasureString call.
    ''' </summary>
    Private m_myGraphics As Graphics = m_myTextBox.CreateGraphics
    Private m_myStringFormat As New StringFormat
    ''' <summary>
    ''' Set to 0 by GetLineHeight, then overwritten by the ContentsResized handler of
    ''' m_rtbLineHeight when that event fires.
    ''' </summary>
    Private m_lineHeight As Integer

#End Region

#Region " Public Methods "

    Public Sub RichTextBoxSetup()
        m_rtbLineHeight.WordWrap = False
        m_rtbLineHeight.ScrollBars = RichTextBoxScrollBars.None
        m_myRichTextBox.ShowSelectionMargin = False
        m_myRichTextBox.WordWrap = True
        m_myRichTextBox.ScrollBars = RichTextBoxScrollBars.None
        m_myRichTextBox.ShowSelectionMargin = False
        m_updateRichTextBox.WordWrap = False
        m_updateRichTextBox.ScrollBars = RichTextBoxScrollBars.None
        m_updateRichTextBox.ShowSelectionMargin = False
        m_updateRichTextBox.Width = 2000
        m_myGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        ' The typographic format drops the padding that the default format adds around measured
        ' strings, so summed character widths stay close to the rendered widths.
        m_myStringFormat = StringFormat.GenericTypographic
        m_myStringFormat.FormatFlags = StringFormatFlags.NoClip
        m_myStringFormat.Alignment = StringAlignment.Near
        m_myStringFormat.LineAlignment = StringAlignment.Near
    End Sub

    ''' <summary>
    ''' Applies the font and color to the whole layout box before reading Rtf, so the returned RTF
    ''' carries them for all of the text; the box keeps this text until CreateRichTextLines clears
    ''' it.
    ''' </summary>
    Public Function TextToRtf(myText As String, myFont As Font, myColor As Color) As String
        Dim rtf As String
        m_myRichTextBox.Font = myFont
        m_myRichTextBox.ForeColor = myColor
        m_myRichTextBox.Text = myText
        rtf = m_myRichTextBox.Rtf
        Return rtf
    End Function

    ''' <summary>
    ''' If the RTF cannot be loaded, falls back to the plain text; then every character gets the
    ''' same font name, size and style.
    ''' </summary>
    Public Function UpdateFont(rtf As String, text As String, newFont As Font) As String
        Try
            Dim length As Integer
            m_updateRichTextBox.Clear()

            Try
                m_updateRichTextBox.Rtf = rtf
            Catch ex As ArgumentException
                m_updateRichTextBox.Text = text
            Catch ex As Win32Exception
                m_updateRichTextBox.Text = text
            End Try

            ' The Font(name, size, style) constructor reads the size in points, whatever unit
            ' newFont uses.
            m_updateRichTextBox.Font = New Font(newFont.Name, newFont.Size, newFont.Style)
            ' The last character index; for empty text this is -1, so the loop below does not run.
            length = m_updateRichTextBox.TextLength - 1

            For i = 0 To length
                ' The font is set one character at a time, so the cost grows with the text length;
                ' "ab" gives two passes, i = 0 and 1.
                m_updateRichTextBox.Select(i, 1)
                m_updateRichTextBox.SelectionFont = m_updateRichTextBox.Font
            Next

            Return m_updateRichTextBox.Rtf
        Finally
        End Try
    End Function

    Public Function UpdateColor(rtf As String, text As String, newColor As Color) As String
        Try
            Dim length As Integer
            m_updateRichTextBox.Clear()
            ' ForeColor is set before loading so that the plain-text fallback also shows newColor;
            ' the loop below then overrides any colors stored in the RTF.
            m_updateRichTextBox.ForeColor = newColor

            Try
                m_updateRichTextBox.Rtf = rtf
            Catch ex As ArgumentException
                m_updateRichTextBox.Text = text
            Catch ex As Win32Exception
                m_updateRichTextBox.Text = text
            End Try

            length = m_updateRichTextBox.TextLength - 1

            For i = 0 To length
                m_updateRichTextBox.Select(i, 1)
                m_updateRichTextBox.SelectionColor = newColor
            Next

            Return m_updateRichTextBox.Rtf
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns one item per wrapped display line plus extraLines blank items; the collection Height
    ''' is the sum of item heights, less the spacing of the last item.
    ''' </summary>
    Public Function CreateRichTextLines(rtf As String, text As String, width As Integer, isAnswerKey As Boolean, lineSpacing As Integer,
                                        textColor As Color, hasUnderline As Boolean, underlineColor As Color, extraLines As Integer,
                                        hasFractions As Boolean) As RichTextLineCollection
        Dim rtlc As New RichTextLineCollection
        Dim totalHeight As Integer
        Dim rtli As RichTextLineItem = Nothing
        Dim textStart As Integer
        Dim textEnd As Integer
        Dim textLengthDifference As Integer
        Dim initialDeterminedRichTextBoxWidth As Decimal
        Dim determinedRichTextBoxWidth As Integer
        Dim rtsas As New TCollection(Of TextLineStartAndLength)
        Dim isCrLine As Boolean = True
        Dim calculatedLineWidth As Single

        m_myRichTextBox.CreateControl() ' Mono places characters only in a box that has a handle.
        m_myRichTextBox.Clear()
        ' Height 0 makes the box grow when the RTF loads, so ContentsResized can report the full
        ' content height into m_myRichTextBoxHeight.
        m_myRichTextBox.Height = 0
        ' Widths under 120 are used as given; wider ones keep 96%, so 500 becomes 480, and 130
        ' becomes 124.8, which rounds to 125.
        Select Case width
            Case Is < 120
                determinedRichTextBoxWidth = width
            Case Else
                determinedRichTextBoxWidth = width * 0.96
        End Select
        m_myRichTextBox.Width = determinedRichTextBoxWidth

        Try
            ' Only ArgumentException falls back to plain text here, unlike the Update methods.
            m_myRichTextBox.Rtf = rtf
        Catch ex As ArgumentException
            m_myRichTextBox.Text = text
        End Try

        ' Twice the reported content height leaves room below the text so that every line has a
        ' position. If no ContentsResized event fired, GetTextLinesStartAndEnd sizes the box from
        ' the end of the text instead.
        m_myRichTextBox.Height = m_myRichTextBoxHeight * 2
        calculatedLineWidth = GetCalculatedLineWidth(m_myRichTextBox)

        ' ensure our rtb width is not too wide based on formatting choices
        If calculatedLineWidth > determinedRichTextBoxWidth Then
            ' first calculate a different rtb width to ensure our initial rtb is not too wide
            initialDeterminedRichTextBoxWidth = determinedRichTextBoxWidth / calculatedLineWidth
            ' Scales the box by the ratio of the allowed width to the measured width, less 0.025.
            ' Example: a box of 480 with a measured width of 600 gives 0.8 - 0.025 = 0.775, so the
            ' new width is 372.
            initialDeterminedRichTextBoxWidth -= 0.025

            determinedRichTextBoxWidth = Decimal.Multiply(m_myRichTextBox.Width, initialDeterminedRichTextBoxWidth)
            ' Clear discards the content, so the RTF is loaded again to rewrap it at the narrower
            ' width.
            m_myRichTextBox.Clear()
            m_myRichTextBox.Height = 0
            m_myRichTextBox.Width = determinedRichTextBoxWidth

            Try
                m_myRichTextBox.Rtf = rtf
            Catch ex As ArgumentException
                m_myRichTextBox.Text = text
            End Try

            m_myRichTextBox.Height = m_myRichTextBoxHeight * 2

        End If

        ' Also strips trailing line feeds from the box and leaves WordWrap off, so the selections
        ' below read unwrapped text across the wrapped ranges.
        rtsas = GetTextLinesStartAndEnd(m_myRichTextBox)

        ' identify text to protect
        If Regex.IsMatch(m_myRichTextBox.Text, "\{{.*?\}}") Then
            ' Protects only the first {{ and the next }} after it, both pairs included: in "a
            ' {{x}} b", textStart is 2 and textEnd is 7, so 5 characters are protected. The regex
            ' needs both pairs on one line, since "." does not match a line feed.
            textStart = m_myRichTextBox.Text.IndexOf("{{", StringComparison.Ordinal)
            textEnd = m_myRichTextBox.Text.IndexOf("}}", textStart, StringComparison.Ordinal) + 2
            textLengthDifference = textEnd - textStart
            m_myRichTextBox.SelectionStart = textStart
            m_myRichTextBox.SelectionLength = textLengthDifference
            m_myRichTextBox.SelectionProtected = True
        End If

        For Each rtsa In rtsas
            'then continue with getting lines of text based on RTB widths

            rtli = New RichTextLineItem

            ' set properties for the instance
            rtli.HasFractions = hasFractions
            rtli.HasUnderline = hasUnderline
            rtli.UnderlineColor = underlineColor
            rtli.LineSpacing = lineSpacing
            rtli.IsAnswerKey = isAnswerKey
            rtli.MyColor = textColor

            ' calculate dimensions
            m_myRichTextBox.SelectionStart = rtsa.SelectionStart
            m_myRichTextBox.SelectionLength = rtsa.SelectionLength
            ' Alignment, RTF and text all come from the selection of this range, so each item
            ' keeps its own paragraph formatting.
            rtli.Alignment = m_myRichTextBox.SelectionAlignment
            rtli.Rtf = m_myRichTextBox.SelectedRtf
            rtli.Text = m_myRichTextBox.SelectedText
            rtli.TextHeight = GetLineHeight(rtli.Rtf)
            rtli.Height = rtli.TextHeight + lineSpacing

            totalHeight += rtli.Height

            ' An empty range has no font to read, so the item keeps its default font.
            If m_myRichTextBox.SelectedText.Length > 0 Then
                rtli.MyDefaultFont = m_myRichTextBox.SelectionFont
            End If

            ' The first line counts as following a hard break. Each later line is a CR line only
            ' if the previous line's text ended with a line feed, not at a wrap point.
            rtli.IsCRLine = isCrLine

            If Not rtli.Text = String.Empty Then

                If rtli.Text.Substring(rtli.Text.Length - 1, 1) = Convert.ToChar(Keys.LineFeed) Then
                    isCrLine = True
                Else
                    isCrLine = False
                End If

            End If

            ' Items get the caller's full width, not the narrowed box width.
            rtli.Width = width
            rtlc.Add(rtli)

        Next

        If Not m_myRichTextBox.Text.Length = 0 Then
            ' After the loop the selection is the last range, so the box takes the last line's
            ' font; the emptied box's RTF below then gives blank lines that font's height.
            m_myRichTextBox.Font = m_myRichTextBox.SelectionFont
        End If

        m_myRichTextBox.Text = String.Empty

        ' Blank filler lines built from the empty box; zero or negative extraLines adds none.
        ' These items get neither HasFractions nor IsCRLine.
        For i = 0 To extraLines - 1
            rtli = New RichTextLineItem

            rtli.HasUnderline = hasUnderline
            rtli.UnderlineColor = underlineColor
            rtli.LineSpacing = lineSpacing
            rtli.IsAnswerKey = isAnswerKey
            rtli.MyColor = textColor
            rtli.Rtf = m_myRichTextBox.Rtf
            rtli.Text = m_myRichTextBox.Text
            rtli.Width = width
            rtli.TextHeight = GetLineHeight(rtli.Rtf)
            rtli.Height = rtli.TextHeight + lineSpacing
            rtli.Alignment = m_myRichTextBox.SelectionAlignment
            totalHeight += rtli.Height
            rtlc.Add(rtli)
        Next

        If Not rtli Is Nothing Then
            rtli.Height -= lineSpacing
            rtli.NoLineSpacing = True
            totalHeight -= lineSpacing
        End If

        rtlc.Height = totalHeight

        Return rtlc
    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Loads the RTF into the unwrapped measuring box and takes the content height from
    ''' ContentsResized, minus 1; with no event it uses the font height, so a 15-pixel font gives 16
    ''' - 1 = 15.
    ''' </summary>
    Private Function GetLineHeight(rtf As String) As Integer
        m_rtbLineHeight.CreateControl() ' Mono places characters only in a box that has a handle.
        m_rtbLineHeight.Clear()
        m_rtbLineHeight.Height = 0
        ' Reset so that a height left from an earlier call is not reused when no event fires.
        m_lineHeight = 0
        m_rtbLineHeight.Rtf = rtf
        If m_lineHeight = 0 Then m_lineHeight = m_rtbLineHeight.SelectionFont.Height + 1 ' Mono raises no ContentsResized
        Return m_lineHeight - 1 ' adjust to content
    End Function

    ''' <summary>
    ''' Picks the range with the most characters, not the most pixels, and measures only that one;
    ''' if every range is empty the result stays 0.
    ''' </summary>
    Private Function GetCalculatedLineWidth(myRichTextBox As RichTextBox) As Single
        Dim selectionStart As Integer
        Dim selectionLength As Integer
        Dim rtsas As New TCollection(Of TextLineStartAndLength)

        Dim longestLineSelectionStart As Integer
        Dim longestLineSelectionLength As Integer

        rtsas = GetTextLinesStartAndEnd(myRichTextBox)

        For Each rtsa In rtsas
            selectionStart = rtsa.SelectionStart
            selectionLength = rtsa.SelectionLength

            ' Strict comparison keeps the first of equally long ranges.
            If selectionLength > longestLineSelectionLength Then
                longestLineSelectionStart = selectionStart
                longestLineSelectionLength = selectionLength
            Else
                'do nothing
            End If

        Next

        If longestLineSelectionLength > 0 Then
            GetCalculatedLineWidth = GetCumulativeCharacterWidth(myRichTextBox, longestLineSelectionStart, longestLineSelectionLength)
        End If

    End Function

    ''' <summary>
    ''' Width is the alignment offset plus the indent plus the measured width of each character,
    ''' summed one character at a time.
    ''' </summary>
    Private Function GetCumulativeCharacterWidth(myRichTextBox As RichTextBox, selectionStart As Integer, selectionLength As Integer) As Single
        Dim currentCharacter As String = String.Empty
        Dim charWidth As Single
        Dim lineWidth As Single
        Dim position As System.Drawing.SizeF

        myRichTextBox.Select(selectionStart, selectionLength)

        ' check alignment
        If myRichTextBox.SelectionAlignment = HorizontalAlignment.Center OrElse myRichTextBox.SelectionAlignment = HorizontalAlignment.Right Then
            ' For centred or right-aligned text, the X of the line's first character counts the
            ' offset before the text as part of the line width.
            lineWidth += myRichTextBox.GetPositionFromCharIndex(selectionStart).X

        End If

        ' check indent
        If myRichTextBox.SelectionIndent > 0 Then
            ' SelectionIndent is in pixels, so it adds straight to the width.
            lineWidth += myRichTextBox.SelectionIndent
        End If

        For i = selectionStart To selectionStart + selectionLength - 1
            myRichTextBox.Select(i, 1)
            currentCharacter = myRichTextBox.SelectedText

            If currentCharacter.Length > 0 Then
                If currentCharacter.Trim() = String.Empty Then
                    ' interror caused by RTB dumping spaces between omml and math conentrol.
                    ' workaround is to calculate the error using spaces by measure letter f and subtract from position x

                    ' calculate space width
                    If Asc(currentCharacter) = 32 Then
                        ' A layout width of 0 puts no limit on the measured string, so the result
                        ' is the unwrapped width of "f", which stands in for each space.
                        position = m_myGraphics.MeasureString("f", myRichTextBox.SelectionFont, 0, m_myStringFormat)
                        charWidth = position.Width
                        lineWidth += charWidth
                    Else
                        ' Whitespace other than a plain space, such as a tab or line feed, adds
                        ' nothing to lineWidth.
                        charWidth = myRichTextBox.GetPositionFromCharIndex(i).X
                    End If

                Else
                    ' character is not a space
                    position = m_myGraphics.MeasureString(currentCharacter, myRichTextBox.SelectionFont, 0, m_myStringFormat)
                    ' Each character is measured alone with the selection's own font, so mixed
                    ' fonts on one line are each measured in their own font.
                    charWidth = position.Width
                    lineWidth += charWidth
                End If
            Else
                'do nothing
            End If

        Next

        Return lineWidth
    End Function

    ''' <summary>
    ''' Returns the start and length of each display line by probing the left edge of the wrapped
    ''' box from top to bottom; it also changes the box it is given.
    ''' </summary>
    Private Function GetTextLinesStartAndEnd(myRichTextBox As RichTextBox) As TCollection(Of TextLineStartAndLength)
        Dim lastLineIndex As Integer
        Dim pointPosition As Point
        Dim textLineStartPosition As Integer
        Dim textLineStart As Integer
        Dim pointLine As Integer
        Dim lineStartAndLength As TextLineStartAndLength
        Dim lineStartsAndLengths As New TCollection(Of TextLineStartAndLength)

        ' Mono adds an empty paragraph at each trip through Rtf, raises no ContentsResized (so the
        ' box is sized here from where its text ends) and reads no selection that starts on a
        ' wrapped line (so the lines are found wrapped and then read unwrapped).
        myRichTextBox.WordWrap = False
        ' Deletes the trailing line feeds: for "ab" followed by two line feeds, deletion starts at
        ' index 2 and leaves "ab".
        myRichTextBox.Select(myRichTextBox.Text.TrimEnd(ControlChars.Lf).Length, myRichTextBox.TextLength)
        myRichTextBox.SelectedText = String.Empty
        myRichTextBox.WordWrap = True
        ' Example: if the end of the text is at Y = 40, the height becomes (40 + 1) * 2 = 82.
        If myRichTextBox.ClientRectangle.Height <= 0 Then myRichTextBox.Height = (myRichTextBox.GetPositionFromCharIndex(myRichTextBox.TextLength).Y + 1) * 2

        ' Each 5-pixel step reads the character at the left edge. When its line differs from the
        ' last one seen, the range from the previous start up to that character is recorded. With
        ' lines starting at 0, 12 and 25, this gives (0, 12), then (12, 13), and the last range is
        ' added below.
        For i = 0 To myRichTextBox.ClientRectangle.Height - 1 Step 5
            pointPosition = New Point(0, i)
            textLineStartPosition = myRichTextBox.GetCharIndexFromPosition(pointPosition)
            pointLine = myRichTextBox.GetLineFromCharIndex(textLineStartPosition)

            If Not pointLine = lastLineIndex Then
                lastLineIndex = pointLine
                lineStartAndLength = New TextLineStartAndLength
                lineStartAndLength.SelectionStart = textLineStart
                lineStartAndLength.SelectionLength = textLineStartPosition - textLineStart
                textLineStart = textLineStartPosition
                lineStartsAndLengths.Add(lineStartAndLength)
            End If
        Next

        ' The closing range runs to the end of the text and is always added, so even empty text
        ' yields one range of (0, 0).
        lineStartAndLength = New TextLineStartAndLength
        lineStartAndLength.SelectionStart = textLineStart
        lineStartAndLength.SelectionLength = myRichTextBox.TextLength - textLineStart
        lineStartsAndLengths.Add(lineStartAndLength)
        myRichTextBox.WordWrap = False

        Return lineStartsAndLengths

    End Function

    Private Sub m_rtbLineHeight_ContentsResized(sender As Object, e As ContentsResizedEventArgs) Handles m_rtbLineHeight.ContentsResized
        ' Read by GetLineHeight right after it assigns Rtf.
        m_lineHeight = e.NewRectangle.Height
    End Sub

    Private Sub m_myRichTextBox_ContentsResized(sender As Object, e As ContentsResizedEventArgs) Handles m_myRichTextBox.ContentsResized
        ' Read by CreateRichTextLines to size the layout box to twice its content.
        m_myRichTextBoxHeight = e.NewRectangle.Height
    End Sub

#End Region

#Region " Public Classes "

    ''' <summary>
    ''' Holds the character range of one display line, as used with Select, SelectionStart and
    ''' SelectionLength on the layout box.
    ''' </summary>
    Public Class TextLineStartAndLength
        ''' <summary>
        ''' Gets or sets the SelectionStart for this instance.
        ''' </summary>
        Public Property SelectionStart() As Integer
            Get
                Return m_selectionStart
            End Get
            Set(ByVal value As Integer)
                m_selectionStart = value
            End Set
        End Property
        Private m_selectionStart As Integer

        ''' <summary>
        ''' Gets or sets the SelectionLength for this instance
        ''' </summary>
        Public Property SelectionLength() As Integer
            Get
                Return m_selectionLength
            End Get
            Set(ByVal value As Integer)
                m_selectionLength = value
            End Set
        End Property
        Private m_selectionLength As Integer
    End Class

#End Region

End Module
