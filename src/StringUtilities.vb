' Provides text helpers for a layout and printing layer: stripping characters, measuring strings,
' filling tags in page labels, turning numbers into words, and splitting text into wrapped rows.
' Every measuring function uses one shared Graphics taken from a hidden TextBox, so a rendering
' hint set by one call stays in force for the next. The Insert routines replace a tag in each
' XLabel's Text and then call GetBufferedStringWidth to reset the label's Width; some also
' recompute Left from the label's alignment. GetTextLines wraps text in an off-screen RichTextBox
' and reads back where its rows break. NumberToWords feeds SmallNumToWord and GetFraction, which
' trim the trailing space it leaves.
Option Strict On
Option Explicit On

Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.Components
Imports System.Text.RegularExpressions

Module StringUtilities

#Region " Declarations "

    ''' <summary>
    ''' Used here only to supply MyGraphics below.
    ''' </summary>
    Private MyTextBox As New TextBox
    ''' <summary>
    ''' One Graphics shared by every measuring function in the module. TextRenderingHint and
    ''' SmoothingMode set by one call stay set for the next, so each measurer sets the values it
    ''' needs before measuring, except GetNonBufferedStringWidthAsDecimal, which measures with
    ''' whatever the last call left.
    ''' </summary>
    Private MyGraphics As Graphics = MyTextBox.CreateGraphics
    ''' <summary>
    ''' Set by GetTextLines (and by MyRichTextBox_ContentsResized where the box raises it) to size
    ''' its box.
    ''' </summary>
    Private m_myRichTextBoxHeight As Integer
    ' Mono's MeasureString adds no padding to a measured string (see GetNonBufferedStringWidth).
    Private ReadOnly m_measureUnpadded As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing


#End Region


    ''' <summary>
    ''' Removes only the ordinary space character; tabs, non-breaking spaces and line breaks pass
    ''' through. The result is built one character at a time, and a Nothing argument throws on
    ''' Length.
    ''' </summary>
    Public Function StripSpaces(ByVal myString As String) As String
        'Returns string with spaces removed

        Dim myWorkString As String
        Dim i As Integer

        myWorkString = String.Empty

        'Remove the spaces in the string
        For i = 0 To myString.Length - 1
            If myString.Substring(i, 1) <> " " Then
                myWorkString &= myString.Substring(i, 1)
            End If
        Next

        Return myWorkString

    End Function

    ''' <summary>
    ''' Drops every tab but keeps spaces, so "a&lt;tab&gt;b c" becomes "ab c".
    ''' </summary>
    Public Function StripTabs(ByVal myString As String) As String
        'Returns string with tabs removed

        Dim myWorkString As String
        Dim i As Integer

        myWorkString = String.Empty

        'Remove the tabs in the string
        For i = 0 To myString.Length - 1
            If myString.Substring(i, 1) <> ControlChars.Tab Then
                myWorkString &= myString.Substring(i, 1)
            End If
        Next

        Return myWorkString

    End Function

    ''' <summary>
    ''' CR and LF are each dropped on their own, so "a\r\nb" and "a\nb" both become "ab"; the text
    ''' on either side of a break is joined with no space.
    ''' </summary>
    Public Function StripLineReturnsFeeds(ByVal myString As String) As String
        'Returns string with line returns and line feeds removed

        Dim myWorkString As String
        Dim i As Integer

        myWorkString = String.Empty

        'Remove the line returns in the string
        For i = 0 To myString.Length - 1
            If myString.Substring(i, 1) <> ControlChars.Lf _
            AndAlso myString.Substring(i, 1) <> ControlChars.Cr Then
                myWorkString &= myString.Substring(i, 1)
            End If
        Next

        Return myWorkString

    End Function

    ''' <summary>
    ''' Despite the name, removes everything outside ASCII letters and digits, including spaces,
    ''' punctuation and accented letters: "x = 2é!" gives "x2".
    ''' </summary>
    Public Function StripControlCharacters(ByVal value As String) As String
        'Returns a copy of the value where every character that
        'isn't a letter or a digit is removed.

        Dim r As New Regex("[^a-zA-Z0-9]")
        Return r.Replace(value, "")

    End Function

    ''' <summary>
    ''' Measures with no width limit from the origin, so text wraps only at its own line breaks and
    ''' the height covers each such line. Returns 0 for a missing font, and also when MeasureString
    ''' raises ArgumentException, because objSizeF then stays at its zero default.
    ''' </summary>
    Public Function GetSingleLineStringHeight(ByVal strText As String, ByVal objFont As Font) As Integer
        'Use this function to calculate string height - NOT by calculating the font height
        Dim objSizeF As SizeF

        If objFont Is Nothing Then
            Return 0
        End If

        Dim objPointF As New PointF(0, 0)
        Dim objStringFormat As New StringFormat
        objStringFormat = StringFormat.GenericDefault
        objStringFormat.Alignment = StringAlignment.Near
        objStringFormat.LineAlignment = StringAlignment.Near
        ' Set here because MyGraphics is shared; otherwise the hint left by an earlier call would
        ' apply.
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Try
            objSizeF = MyGraphics.MeasureString(strText, objFont, objPointF, objStringFormat)
        Catch ex As ArgumentException

        End Try
        objStringFormat.Dispose()
        ' CInt rounds half to even, so a height of 18.5 becomes 18 and 19.5 becomes 20.
        Return CInt(objSizeF.Height)
    End Function

    ''' <summary>
    ''' Wraps text at intWidth pixels and returns the height of all wrapped lines, using the system
    ''' default hint and smoothing. A Nothing font or any argument error from MeasureString reaches
    ''' the caller, since there is no check or Catch here.
    ''' </summary>
    Public Function GetStringHeight(ByVal strText As String, ByVal objFont As Font, ByVal intWidth As Integer) As Integer
        'Use this function to calculate string height - NOT by calculating the font height
        Dim objSizeF As SizeF
        Dim objStringFormat As New StringFormat
        objStringFormat = StringFormat.GenericDefault
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
        MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.Default
        objSizeF = MyGraphics.MeasureString(strText, objFont, intWidth, objStringFormat)
        Dim intHeight As Integer = CInt(objSizeF.Height)
        objStringFormat.Dispose()
        Return intHeight
    End Function

    ''' <summary>
    ''' Width for on-screen layout, in whole pixels. A layout width of 0 removes the wrap limit, and
    ''' NoClip keeps the measure from being cut at the layout box. A missing font, or an
    ''' ArgumentException from MeasureString, gives 0.
    ''' </summary>
    Public Function GetNonBufferedStringWidth(ByVal strText As String, ByVal objFont As Font) As Integer
        'Calculates listing view width

        If objFont Is Nothing Then
            Return 0
        End If

        Dim objSizeF As SizeF
        Dim objStringFormat As New StringFormat
        objStringFormat = StringFormat.GenericDefault
        objStringFormat.FormatFlags = StringFormatFlags.NoClip
        objStringFormat.Alignment = StringAlignment.Near
        objStringFormat.LineAlignment = StringAlignment.Near

        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Try
            objSizeF = MyGraphics.MeasureString(strText, objFont, 0, objStringFormat)
        Catch ex As ArgumentException
        End Try
        objStringFormat.Dispose()
        ' GDI+ pads a GenericDefault measure by 1/6 em at each end, and the layouts count on it;
        ' Mono's measure has no padding, so it is added there.
        If m_measureUnpadded Then objSizeF.Width += objFont.SizeInPoints * MyGraphics.DpiX / 216

        ' Worked example of the Mono adjustment above: a 12 pt font at 96 dpi adds 12 * 96 / 216 ≈
        ' 5.33 px, a third of its 16 px em, before CInt rounds the total.
        Return CInt(objSizeF.Width)

    End Function

    ''' <summary>
    ''' Typographic width without rounding. GenericTypographic omits the end padding that
    ''' GenericDefault adds, so the result is narrower than GetNonBufferedStringWidth for the same
    ''' text, and no Mono adjustment is made. Neither TextRenderingHint nor SmoothingMode is set, so
    ''' the measure uses whatever the last measuring call on MyGraphics left.
    ''' </summary>
    Public Function GetNonBufferedStringWidthAsDecimal(ByVal strText As String, ByVal objFont As Font) As Decimal
        'Calculates listing view width

        If objFont Is Nothing Then
            Return 0
        End If

        Dim objSizeF As SizeF
        Dim objStringFormat As New StringFormat
        objStringFormat = StringFormat.GenericTypographic
        objStringFormat.FormatFlags = StringFormatFlags.NoClip
        objStringFormat.Alignment = StringAlignment.Near
        objStringFormat.LineAlignment = StringAlignment.Near

        Try
            objSizeF = MyGraphics.MeasureString(strText, objFont, 0, objStringFormat)
        Catch ex As ArgumentException
        End Try
        objStringFormat.Dispose()

        'Return width as decimal to retain precision
        Return CDec(objSizeF.Width)

    End Function

    ''' <summary>
    ''' Same typographic measure as the Decimal variant, returned as Single, but the anti-alias hint
    ''' is set first instead of being inherited from the last call.
    ''' </summary>
    Public Function GetNonBufferedStringWidthAsSingle(ByVal strText As String, ByVal objFont As Font) As Single
        'Calculates listing view width

        If objFont Is Nothing Then
            Return 0
        End If

        Dim objSizeF As SizeF
        Dim objStringFormat As New StringFormat
        objStringFormat = StringFormat.GenericTypographic
        objStringFormat.FormatFlags = StringFormatFlags.NoClip
        objStringFormat.Alignment = StringAlignment.Near
        objStringFormat.LineAlignment = StringAlignment.Near
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Try
            objSizeF = MyGraphics.MeasureString(strText, objFont, 0, objStringFormat)
        Catch ex As ArgumentException
        End Try
        objStringFormat.Dispose()

        Return objSizeF.Width

    End Function

    ''' <summary>
    ''' Print width: the padded GenericDefault measure plus 3.2 percent, rounded to a whole number
    ''' and returned as Decimal. Example: a measured 100 px gives 100 + 3.2 = 103.2, returned as
    ''' 103. The Insert routines below use it to resize a label after a tag is replaced.
    ''' </summary>
    Public Function GetBufferedStringWidth(ByVal strText As String, ByVal objFont As Font) As Decimal
        'Calculates printing width

        If objFont Is Nothing Then
            Return 0
        End If

        Dim objSizeF As SizeF
        ' Using disposes the format even though the Return is inside the block.
        Using objStringFormat As StringFormat = StringFormat.GenericDefault
            objStringFormat.FormatFlags = StringFormatFlags.NoClip
            objStringFormat.Alignment = StringAlignment.Near
            objStringFormat.LineAlignment = StringAlignment.Near
            MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Try
                objSizeF = MyGraphics.MeasureString(strText, objFont, 0, objStringFormat)
            Catch ex As ArgumentException
            End Try


            Dim singleStringBuffer As Single = 0!
            singleStringBuffer = CSng(objSizeF.Width * 0.032)
            Return CInt(objSizeF.Width + singleStringBuffer)
        End Using

    End Function

    ''' <summary>
    ''' For each label, finds the first tag of the form &lt;d...&gt; (d in either case, shortest
    ''' span to the next '&gt;') and puts today's date, plus an optional day offset, in its place.
    ''' The letter after '&lt;' becomes the .NET standard date format, so &lt;d&gt; gives the short
    ''' date and &lt;D&gt; the long date in the current culture. Worked example: "&lt;D + 10&gt;"
    ''' strips to "&lt;D+10&gt;", Substring(3, 6 - 4) is "10", and the label shows the long date ten
    ''' days ahead. Label widths are not recomputed.
    ''' </summary>
    Public Sub InsertDate(ByVal labels As XLabelCollection)

        'Look for any custom date format codes and replace them with formatted dates.

        Dim myTextFormatCode As String = String.Empty
        Dim myTextNumericCode As String = String.Empty
        Dim myNumeric As Integer
        Dim myDateToday As Date
        Dim myMatch As Match
        Dim strFormat As String = String.Empty
        Dim strConvertedDate As String = String.Empty

        For Each myLabel As XLabel In labels

            ' In .NET regex, \< and \> are literal angle brackets. Only the first tag in a label
            ' is read, though Replace below swaps every copy of that exact tag text.
            myMatch = Regex.Match(myLabel.Text, "\<d.*?\>", RegexOptions.IgnoreCase)

            If myMatch.Success Then
                'Look for date tags
                myTextFormatCode = myMatch.Value
                myTextNumericCode = StripSpaces(myTextFormatCode)
                myNumeric = 0
                ' Index 2 of the stripped tag must be '+' for an offset; '-' or anything else
                ' leaves the offset at 0. A non-numeric offset also gives 0, because TryParse sets
                ' its output to 0 on failure.
                If myTextNumericCode.Substring(2, 1) = "+" Then
                    Integer.TryParse(myTextNumericCode.Substring(3, myTextNumericCode.Length - 4), myNumeric)
                End If
                ' Now.Date drops the time of day, so the offset counts whole calendar days.
                myDateToday = Now.Date.AddDays(myNumeric)
                strFormat = myTextNumericCode.Substring(1, 1)
                strConvertedDate = myDateToday.ToString(strFormat, CultureInfo.CurrentCulture)
                ' The tag as written, spaces included, is replaced, because myTextFormatCode holds
                ' the unstripped match.
                myLabel.Text = myLabel.Text.Replace(myTextFormatCode, strConvertedDate)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Same parsing as the label overload, applied to one string, which comes back with its first
    ''' date tag resolved.
    ''' </summary>
    Public Function InsertDate(ByVal myText As String) As String

        'Look for any custom date format codes and replace them with formatted dates.

        Dim myTextFormatCode As String = String.Empty
        Dim myTextNumericCode As String = String.Empty
        Dim myNumeric As Integer
        Dim myDateToday As Date
        Dim myMatch As Match
        Dim strFormat As String = String.Empty
        Dim strConvertedDate As String = String.Empty

        myMatch = Regex.Match(myText, "\<d.*?\>", RegexOptions.IgnoreCase)

        If myMatch.Success Then
            'Look for date tags
            myTextFormatCode = myMatch.Value
            myTextNumericCode = StripSpaces(myTextFormatCode)
            myNumeric = 0
            If myTextNumericCode.Substring(2, 1) = "+" Then
                Integer.TryParse(myTextNumericCode.Substring(3, myTextNumericCode.Length - 4), myNumeric)
            End If
            myDateToday = Now.Date.AddDays(myNumeric)
            strFormat = myTextNumericCode.Substring(1, 1)
            strConvertedDate = myDateToday.ToString(strFormat, CultureInfo.CurrentCulture)
            myText = myText.Replace(myTextFormatCode, strConvertedDate)
        End If

        Return myText

    End Function

    ''' <summary>
    ''' Replaces every &lt;P&gt; or &lt;p&gt; in each label with the page number, then resizes the
    ''' label to its new text and places it inside the inner page. Each label is resized and moved
    ''' even if it held no tag. Example for a centered label: innerPageLeft 50, innerPageWidth 500
    ''' and Width 100 give Left = 50 + 400 \ 2 = 250. As with every Regex.Replace here, a '$' in the
    ''' replacement text is read as a substitution token.
    ''' </summary>
    Public Sub InsertPageNumber(ByVal pageNumber As Integer, ByVal labels As XLabelCollection, _
                                ByVal innerPageLeft As Integer, ByVal innerPageWidth As Integer)

        'Look for <p> and replace it with the page number.

        Dim myTag As String = "<P>"

        For Each myLabel As XLabel In labels

            'Replace tag with page number
            myLabel.Text = Regex.Replace(myLabel.Text, myTag, CStr(pageNumber), RegexOptions.IgnoreCase)

            'Now get the new label width
            myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))

            'Now get new label position
            Select Case myLabel.Alignment
                Case StringAlignment.Near
                    myLabel.Left = innerPageLeft
                Case StringAlignment.Center
                    myLabel.Left = innerPageLeft + (innerPageWidth - myLabel.Width) \ 2
                Case StringAlignment.Far
                    myLabel.Left = innerPageLeft + innerPageWidth - myLabel.Width
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Works like InsertPageNumber for the &lt;TP&gt; tag, except that only labels containing the
    ''' tag are resized and moved; all others keep their layout.
    ''' </summary>
    Public Sub InsertTotalPageCount(ByVal pageCount As Integer, ByVal labels As XLabelCollection, _
                                    ByVal innerPageLeft As Integer, ByVal innerPageWidth As Integer)

        'Look for <TP> and replace it with the page count.

        Dim myTag As String = "<TP>"
        Dim myTotalPages As String = CStr(pageCount)

        For Each myLabel As XLabel In labels

            If Regex.IsMatch(myLabel.Text, myTag, RegexOptions.IgnoreCase) Then

                'Replace tag with page number
                myLabel.Text = Regex.Replace(myLabel.Text, myTag, myTotalPages, RegexOptions.IgnoreCase)

                'Now get the new label width
                myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))

                'Now get new label position
                Select Case myLabel.Alignment
                    Case StringAlignment.Near
                        myLabel.Left = innerPageLeft
                    Case StringAlignment.Center
                        myLabel.Left = innerPageLeft + (innerPageWidth - myLabel.Width) \ 2
                    Case StringAlignment.Far
                        myLabel.Left = innerPageLeft + innerPageWidth - myLabel.Width
                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills the &lt;M&gt; tag (either case) with totalMarks and refreshes each label's Width; Left
    ''' is not changed.
    ''' </summary>
    Public Sub InsertMarks(ByVal totalMarks As String, ByVal labels As XLabelCollection)

        'Look for <m> and replace it with the total marks

        Dim myTag As String = "<M>"

        For Each myLabel As XLabel In labels
            myLabel.Text = Regex.Replace(myLabel.Text, myTag, totalMarks, RegexOptions.IgnoreCase)
            myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))
        Next

    End Sub

    ''' <summary>
    ''' Fills &lt;V&gt; or &lt;v&gt; with version and refreshes Width only, as InsertMarks does.
    ''' </summary>
    Public Sub InsertVersion(ByVal version As String, ByVal labels As XLabelCollection)

        'Look for <v> and replace it with the version

        Dim myTag As String = "<V>"

        For Each myLabel As XLabel In labels
            myLabel.Text = Regex.Replace(myLabel.Text, myTag, version, RegexOptions.IgnoreCase)
            myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))
        Next

    End Sub

    ''' <summary>
    ''' Case-sensitive: &lt;F&gt; becomes the full path and &lt;f&gt; the bare file name. &lt;F&gt;
    ''' is replaced first, so a "&lt;f&gt;" inside myFilePath would then be replaced by the second
    ''' pass. Width and Left are not touched.
    ''' </summary>
    Public Sub InsertFileName(ByVal myFilePath As String, ByVal myFileName As String, ByVal labels As XLabelCollection)

        'Look for <f> and <F> replace it with the file name

        Dim myTagComplete As String = "<F>"
        Dim myTagFileNameOnly As String = "<f>"

        For Each myLabel As XLabel In labels
            myLabel.Text = Regex.Replace(myLabel.Text, myTagComplete, myFilePath)
            myLabel.Text = Regex.Replace(myLabel.Text, myTagFileNameOnly, myFileName)
        Next

    End Sub

    ''' <summary>
    ''' String form of the label overload, with the same case-sensitive tags in the same order.
    ''' </summary>
    Public Function InsertFileName(ByVal myFilePath As String, ByVal myFileName As String, ByVal field As String) As String

        'Look for <f> and <F> replace it with the file name

        Dim myTagComplete As String = "<F>"
        Dim myTagFileNameOnly As String = "<f>"

        field = Regex.Replace(field, myTagComplete, myFilePath)
        field = Regex.Replace(field, myTagFileNameOnly, myFileName)

        Return field

    End Function

    ''' <summary>
    ''' Works on the first six labels only and does nothing when there are fewer than six. tag is a
    ''' regular expression, matched without regard to case. Each matching label gets value, a new
    ''' Width, and a Left taken from its alignment within the span from left to left + width.
    ''' </summary>
    Public Sub HeaderFooterInsertTagValue(ByVal tag As String, ByVal value As String, _
                                          ByVal labels As XLabelCollection, ByVal width As Integer, _
                                          ByVal left As Integer)

        'Each label has a width attribute

        If labels.Count < 6 Then
            Exit Sub
        End If

        Dim i As Integer
        Dim x As Integer

        For i = 0 To 5 Step 1
            If Regex.IsMatch(labels(i).Text, tag, RegexOptions.IgnoreCase) = True Then

                'Insert the new value
                labels(i).Text = Regex.Replace(labels(i).Text, tag, value, RegexOptions.IgnoreCase)

                'Refresh the width of the label
                labels(i).Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(labels(i).Text, labels(i).Font))

                'Alignment of labels changes with each change - labels need to be repositioned accordingly.
                Select Case labels(i).Alignment
                    Case StringAlignment.Near 'Left Justified
                        labels(i).Left = left
                    Case StringAlignment.Center 'Centered
                        ' Example: left 50 and width 500 give x = 300; a 101 px label gives 300 -
                        ' 50.5 = 249.5, which CInt rounds to even, 250.
                        x = CInt((left + width / 2)) 'Center of print area
                        labels(i).Left = CInt(x - labels(i).Width / 2)
                    Case StringAlignment.Far 'Right Justified
                        ' Right-aligned labels end 2 px short of the right edge, whereas
                        ' InsertPageNumber places them flush.
                        labels(i).Left = left + width - labels(i).Width - 2
                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' tag is a regex pattern matched without case; when it is absent, field comes back unchanged.
    ''' </summary>
    Public Function InsertTagValue(ByVal tag As String, ByVal value As String, ByVal field As String) As String

        If Regex.IsMatch(field, tag, RegexOptions.IgnoreCase) = True Then
            field = Regex.Replace(field, tag, value, RegexOptions.IgnoreCase)
        End If

        Return field

    End Function

    ''' <summary>
    ''' Uppercases only the first character, under the current culture, and leaves the rest as it
    ''' is; Nothing and the empty string come back unchanged.
    ''' </summary>
    Public Function CapFirstChar(ByVal text As String) As String

        If text Is Nothing Then
            Return text
        ElseIf text = String.Empty Then
            Return text
        Else
            Dim firstChar As String = String.Empty
            Dim rest As String = String.Empty
            firstChar = text.Substring(0, 1).ToUpper(CultureInfo.CurrentCulture)
            rest = text.Substring(1)
            Return firstChar & rest
        End If

    End Function

    ''' <summary>
    ''' Sentence-cases without lowering anything: the first character, and the first non-space
    ''' character after '.', '!' or '?', are uppercased. Example: "hi. ok? yes" gives "Hi. Ok? Yes".
    ''' Any non-space character clears the flag, so after ".\n" the newline uses it up and the
    ''' following letter keeps its case.
    ''' </summary>
    Public Function CapitalizeText(ByVal text As String) As String
        Dim myText As String = String.Empty
        Dim myString As String = String.Empty
        Dim myPreviousIsPunctuation As Boolean
        Dim i As Integer
        For i = 0 To text.Length - 1
            myText = text.Substring(i, 1)
            If i = 0 Then myText = myText.ToUpper
            If myPreviousIsPunctuation Then
                If myText <> " " Then
                    myText = myText.ToUpper
                    myPreviousIsPunctuation = False
                End If
            End If
            If myText = "." OrElse myText = "!" OrElse myText = "?" Then myPreviousIsPunctuation = True
            myString &= myText
        Next
        Return myString
    End Function

    ''' <summary>
    ''' Words for -9 through 9, digits otherwise. Zero gives an empty string, because
    ''' NumberToWords(0) is empty. Negative values in range come back as digits, because
    ''' NumberToWords falls through to CStr for them: -5 gives "-5".
    ''' </summary>
    Public Function SmallNumToWord(ByVal number As Integer) As String

        Select Case number
            Case Is < -9
            Case -9 To 9
                Return Trim(NumberToWords(number))
            Case Is > 9
        End Select

        'only accessed for integers outside the range of -9 to 9.
        Return CStr(number)

    End Function

    ''' <summary>
    ''' Only exactly 1 is singular; 0 and negative values get the plural.
    ''' </summary>
    Public Function TimePluralityHours(ByVal value As Integer) As String
        If value = 1 Then
            Return "hour"
        Else
            Return "hours"
        End If
    End Function

    ''' <summary>
    ''' Same rule as TimePluralityHours: only 1 is singular.
    ''' </summary>
    Public Function TimePluralityYears(ByVal value As Integer) As String
        If value = 1 Then
            Return "year"
        Else
            Return "years"
        End If
    End Function

    ''' <summary>
    ''' Recursive English words for 0 through 999,999, each group followed by a space, which callers
    ''' Trim. Zero is empty, so 40 or 300 gain no "zero". Example: 342 gives NumberToWords(3) &amp;
    ''' "hundred " &amp; NumberToWords(42) = "three hundred forty-two ". Negative values and values
    ''' of a million or more come back as digits.
    ''' </summary>
    Public Function NumberToWords(ByVal number As Integer) As String

        Select Case number
            Case 0
                Return String.Empty
            Case 1 To 19
                Dim numbers As String() = New String() {"one", "two", "three", "four", "five", "six", "seven", _
                    "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", _
                    "sixteen", "seventeen", "eighteen", "nineteen"}
                Return numbers(number - 1) & " "
            Case 20 To 99
                Dim tensPlace As String() = New String() {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
                ' Index into tensPlace: 42 / 10 = 4.2, Fix gives 4, and minus 2 gives index 2,
                ' "forty".
                Dim tensDigit As Integer = CInt(Fix(number / 10)) - 2
                Dim tmpString As String = CStr(number)
                Dim hyphen As String = String.Empty
                ' A non-zero units digit gets a hyphen ("forty-two "); a round ten gets a space
                ' and an empty units part ("forty ").
                If tmpString.Substring(1, 1) <> "0" Then
                    hyphen = "-"
                Else
                    hyphen = " "
                End If
                Return tensPlace(tensDigit) & hyphen & NumberToWords(number Mod 10)
            Case 100 To 999
                Return NumberToWords(number \ 100) & "hundred " & NumberToWords(number Mod 100)
            Case 1000 To 999999
                ' Example: 12345 gives "twelve " & "thousand " & NumberToWords(345), that is
                ' "twelve thousand three hundred forty-five ".
                Return NumberToWords(number \ 1000) & "thousand " & NumberToWords(number Mod 1000)
        End Select

        'could be modified for larger numbers (million, trillion), or other units
        Return CStr(number)

    End Function

    ''' <summary>
    ''' Words for a fraction with a denominator from 2 to 5. The suffix is made plural when
    ''' numerator is above 1, so (3, 4) gives "three-fourths" and (1, 2) gives "one-half". With
    ''' blnLeadUpperCase the result starts with a capital, as in "Three-fourths".
    ''' </summary>
    Public Function GetFraction(ByVal numerator As Integer, ByVal denominator As Integer, _
                                Optional ByVal blnLeadUpperCase As Boolean = False) As String
        Dim myFraction As String = String.Empty
        Dim myNumerator As String = String.Empty
        Select Case denominator
            Case 2
                myFraction = "-half"
            Case 3
                myFraction = "-third"
            Case 4
                myFraction = "-fourth"
            Case 5
                myFraction = "-fifth"
            Case Else
                'Nothing to do here
        End Select
        If numerator > 1 Then myFraction &= "s"
        'Get trimmed numerator name from function
        myNumerator = Trim(NumberToWords(numerator))
        If blnLeadUpperCase = True Then
            Return CapFirstChar(myNumerator) & myFraction
        Else
            Return myNumerator & myFraction
        End If
    End Function

    ''' <summary>
    ''' True as soon as a character is none of whitespace, separator, punctuation, number or digit.
    ''' Letters count, but so do symbols: "3 + 4" returns True, because '+' is a math symbol rather
    ''' than punctuation. Empty text gives False.
    ''' </summary>
    Public Function HasLetters(ByVal text As String) As Boolean

        Dim i As Integer
        Dim subString As String = String.Empty
        Dim myAnswer As Boolean

        For i = 0 To text.Length - 1
            subString = text.Substring(i, 1)
            If Not Char.IsWhiteSpace(subString, 0) AndAlso Not Char.IsSeparator(subString, 0) AndAlso Not Char.IsPunctuation(subString, 0) AndAlso _
            Not Char.IsNumber(subString, 0) AndAlso Not Char.IsDigit(subString, 0) Then
                myAnswer = True
                Exit For
            Else
                'Do nothing, continue checking
            End If
        Next

        Return myAnswer

    End Function

    ''' <summary>
    ''' Matches without case, so &lt;f&gt; counts as well as &lt;F&gt;, unlike in InsertFileName;
    ''' every label is searched.
    ''' </summary>
    Public Function HasFileTag(ByVal labels As XLabelCollection) As Boolean

        Dim myFileTag As String = "<F>"

        'Look for file name tag
        For Each myLabel As XLabel In labels
            Dim myMatch As Match = Regex.Match(myLabel.Text, myFileTag, RegexOptions.IgnoreCase)
            If myMatch.Success = True Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Single-string form: True when field holds &lt;F&gt; or &lt;f&gt;.
    ''' </summary>
    Public Function HasFileTag(ByVal field As String) As Boolean

        Dim myFileTag As String = "<F>"
        Dim myAnswer As Boolean

        'Look for file name tag
        Dim myMatch As Match = Regex.Match(field, myFileTag, RegexOptions.IgnoreCase)
        If myMatch.Success = True Then myAnswer = True

        Return myAnswer

    End Function

    ''' <summary>
    ''' True when any label holds &lt;v&gt; in either case.
    ''' </summary>
    Public Function HasVersionNumberTag(ByVal labels As XLabelCollection) As Boolean

        Dim myFileTag As String = "<v>"

        'Look for version number tag
        For Each myLabel As XLabel In labels
            Dim myMatch As Match = Regex.Match(myLabel.Text, myFileTag, RegexOptions.IgnoreCase)
            If myMatch.Success = True Then
                Return True
            End If
        Next

        Return False

    End Function

    Public Function HasVersionNumberTag(ByVal field As String) As Boolean

        Dim myFileTag As String = "<v>"
        Dim myAnswer As Boolean

        'Look for version number tag
        Dim myMatch As Match = Regex.Match(field, myFileTag, RegexOptions.IgnoreCase)
        If myMatch.Success = True Then myAnswer = True

        Return myAnswer

    End Function

    ''' <summary>
    ''' Looks only at the first six labels and returns False when there are fewer than six, the same
    ''' limit HeaderFooterInsertTagValue keeps.
    ''' </summary>
    Public Function HasSerialNumberTag(ByVal labels As XLabelCollection) As Boolean

        Dim SerialNumberTag As String = "<sn>"
        Dim i As Integer

        If labels.Count < 6 Then
            Return False
        End If

        'Look for tag
        For i = 0 To 5 Step 1
            Dim myMatch As Match = Regex.Match(labels(i).Text, SerialNumberTag, RegexOptions.IgnoreCase)
            If myMatch.Success = True Then
                Return True
            End If
        Next

        Return False

    End Function

    Public Function HasSerialNumberTag(ByVal field As String) As Boolean

        Dim SerialNumberTag As String = "<sn>"
        Dim myAnswer As Boolean

        'Look for tag
        Dim myMatch As Match = Regex.Match(field, SerialNumberTag, RegexOptions.IgnoreCase)
        If myMatch.Success = True Then myAnswer = True

        Return myAnswer

    End Function

    ''' <summary>
    ''' Splits text into the rows that a word-wrapping RichTextBox in myFont shows at 94 percent of
    ''' width, and returns them as strings in an ArrayList. Each row keeps the spaces and line
    ''' breaks that end it, so the rows joined in order give back the box's Text. The box is built,
    ''' sized and scanned here, then released in Finally even if a step throws.
    ''' </summary>
    Friend Function GetTextLines(ByVal text As String, ByVal width As Decimal, ByVal myFont As Font) As ArrayList

        Dim myRichTextBox As RichTextBox = Nothing
        Dim myPoint As Point
        Dim charIndex, previousRowIndex As Integer
        Dim lineText As String
        Dim lineStart As Integer
        Dim lineArray As New ArrayList
        Dim y As Integer

        Try

            'Instantiate a new blank RichTextBox with a width slightly less than specified label width
            myRichTextBox = New RichTextBox
            ' Mono wraps the text only in a box whose handle is made.
            myRichTextBox.CreateControl()
            AddHandler myRichTextBox.ContentsResized, AddressOf MyRichTextBox_ContentsResized
            myRichTextBox.ScrollBars = RichTextBoxScrollBars.None
            myRichTextBox.ShowSelectionMargin = False 'Set this to true to check calculations
            myRichTextBox.WordWrap = True
            myRichTextBox.Width = 10
            myRichTextBox.Font = CType(myFont.Clone, Font)
            myRichTextBox.Text = text
            ' Reassigning Rtf passes the content through RTF before the box gets its final width.
            myRichTextBox.Rtf = myRichTextBox.Rtf
            ' Example: a width of 200 gives a wrapping width of CInt(188.0) = 188 px.
            myRichTextBox.Width = CInt(Convert.ToDouble(width) * 0.94)
            ' The content's height, which Mono never reports through ContentsResized: down to the
            ' foot of the last character's line. Rows below that height are never scanned.
            m_myRichTextBoxHeight = myRichTextBox.GetPositionFromCharIndex(myRichTextBox.TextLength - 1).Y + myRichTextBox.Font.Height
            ' The box is as tall as its content, so the scan below reaches each row and no empty
            ' area past the end.
            myRichTextBox.Height = m_myRichTextBoxHeight
            lineText = String.Empty

            'Walk through a loop getting each line of text and saving it to an arraylist
            For y = 0 To myRichTextBox.ClientRectangle.Height
                myPoint = New Point(0, y)
                'Find the character index of the first character that appears at that point.
                charIndex = myRichTextBox.GetCharIndexFromPosition(myPoint)
                'Find the row that the char at that index is in.
                Dim rowIndex As Integer = myRichTextBox.GetLineFromCharIndex(charIndex)
                If rowIndex <> previousRowIndex Then
                    previousRowIndex = rowIndex
                    ' lineStart is the start index of the line being collected. The line runs to
                    ' just before the new row's first character, so trailing spaces and line
                    ' breaks stay with the line they end. It is cut from Text: Mono's Select
                    ' selects nothing when it starts where the last selection ended.
                    lineText = myRichTextBox.Text.Substring(lineStart, charIndex - lineStart)
                    ' Example: for "aaa bbb" wrapped after the space, row 1 starts at index 4, so
                    ' "aaa " (start 0, length 4) is stored and lineStart becomes 4.
                    lineStart = charIndex
                    lineArray.Add(CStr(lineText.Clone))
                End If

            Next y

            'Add last line
            lineText = myRichTextBox.Text.Substring(lineStart)
            lineArray.Add(CStr(lineText.Clone))

            Return lineArray

        Finally

            ' Runs on success and on failure; the ContentsResized handler is removed before the
            ' box is cleared and disposed.
            If Not myRichTextBox Is Nothing Then

                RemoveHandler myRichTextBox.ContentsResized, AddressOf MyRichTextBox_ContentsResized
                myRichTextBox.Clear()
                myRichTextBox.Dispose()

            End If

        End Try

    End Function

    ''' <summary>
    ''' Records the content height each time the box reports a resize. GetTextLines then assigns its
    ''' own value, from the last character's position, right before setting the box's height, so
    ''' that value is the one used for sizing.
    ''' </summary>
    Private Sub MyRichTextBox_ContentsResized(ByVal sender As Object, ByVal e As ContentsResizedEventArgs)

        'Store the new content height for calculating lines
        m_myRichTextBoxHeight = e.NewRectangle.Height

    End Sub

    ''' <summary>
    ''' Superscript text for whole exponents from -3 through 12. Any other value, including a
    ''' fraction such as 2.5, gives an empty string, because the Decimal is compared exactly against
    ''' each Case.
    ''' </summary>
    Public Function GetExponentString(ByVal exponent As Decimal) As String

        Dim exponentString As String = String.Empty

        Select Case exponent
            Case -3
                exponentString = "ˉ³"
            Case -2
                exponentString = "ˉ²"
            Case -1
                exponentString = "ˉ¹"
            Case 0
                exponentString = "⁰"
            Case 1
                exponentString = "¹"
            Case 2
                exponentString = "²"
            Case 3
                exponentString = "³"
            Case 4
                exponentString = "⁴"
            Case 5
                exponentString = "⁵"
            Case 6
                exponentString = "⁶"
            Case 7
                exponentString = "⁷"
            Case 8
                exponentString = "⁸"
            Case 9
                exponentString = "⁹"
            Case 10
                exponentString = "¹⁰"
            Case 11
                exponentString = "¹¹"
            Case 12
                exponentString = "¹²"
            Case Else

        End Select

        Return exponentString

    End Function

    ''' <summary>
    ''' Tooltip text chosen by exact command name. For the commands that have two wordings,
    ''' alternateTip 1 selects the text-file wording and any other value the collection wording. An
    ''' unknown name gives an empty string.
    ''' </summary>
    Public Function GetToolTipBody(ByVal name As String, ByVal alternateTip As Integer) As String
        'Could be used for special characters
        Dim myText As String = String.Empty

        Select Case name
            Case "Open"
                myText = "Open a windows file dialog to select an existing file. Or click the drop down list to select from recently used files."
            Case "Append"
                myText = "Open a windows file dialog to select a file and append data to the current data. Or click the drop down list to select from recently used files."
            Case "New"
                If alternateTip = 1 Then
                    myText = "Create a new text file."
                Else
                    myText = "Create a new collection."
                End If
            Case "Save"
                If alternateTip = 1 Then
                    myText = "Save the current text file."
                Else
                    myText = "Save the current collection."
                End If
            Case "Save As"
                If alternateTip = 1 Then
                    myText = "Save the current text file with a new name."
                Else
                    myText = "Save the current collection with a new name."
                End If
            Case "Paste"
                myText = "Add text on the Clipboard to the current location."
            Case "Cut"
                myText = "Remove the selected text and put it on the Clipboard so you can paste it somewhere else."
            Case "Copy"
                myText = "Put a copy of the selected text on the Clipboard so you can paste it somewhere else."
            Case "Filter"
                myText = "Activate items based on selected filters."
            Case "Activate All"
                myText = "Make all the items active."
            Case "Deactivate All"
                myText = "Make all the items inactive."
            Case "Fill Down"
                myText = "Continue a series or pattern into neighboring cells."
            Case "Insert Item"
                myText = "Insert a new item below the selected item."
            Case "Remove Item(s)"
                myText = "Delete the selected item(s)."
            Case "Undo Item Change"
                If alternateTip = 1 Then
                    myText = "Reverse the last change to the current text."
                Else
                    myText = "Reverse the last change to the current collection."
                End If
            Case "Redo Item Change"
                If alternateTip = 1 Then
                    myText = "Redo the last reversed change to the current text."
                Else
                    myText = "Redo the last reversed change to the current collection."
                End If
            Case "Undo"
                myText = "Reverse the last change."
            Case "Redo"
                myText = "Redo the last reversed change."
            Case "Symbols"
                myText = "Add symbols that are not on your keyboard. Choose from a variety of symbols " & _
                         "including currency, IPA, and mathematics. NOTE: Some symbols may only be " & _
                         "available with full unicode font sets such as Arial."
            Case "Character Map"
                myText = "Launch the Character Map application to add additional symbols not available " & _
                         "in the Quick Symbols tool. Selected symbols must be available in the current " & _
                         "font. NOTE: The Character Map application may not be available on all systems."
            Case "Spelling"
                myText = "Check your spelling."
            Case "Thesaurus"
                myText = "Get suggested synonyms."
            Case "Dictionary"
                myText = "Get suggested clues from the default dictionary."
            Case "Import List"
                myText = "Import data from a delimited text file."
            Case "Import Sentences"
                myText = "Import sentences from a text file."
            Case "Export List"
                myText = "Export data to a delimited text file."
            Case "Text Distiller"
                myText = "Obtain words from a text file."
            Case "Search"
                myText = "Search and retrieve items from collection files in a selected folder."
            Case "Page Setup"
                myText = "Change page layout settings."
            Case "Print"
                If alternateTip = 1 Then
                    myText = "Print the current text file."
                Else
                    myText = "Print the current collection."
                End If
            Case "Print Preview"
                If alternateTip = 1 Then
                    myText = "View a print preview of the current text file."
                Else
                    myText = "View a print preview of the current collection."
                End If
            Case "Options"
                myText = "Change optional settings for this editor."
            Case "Zoom In"
                myText = "Zoom in."
            Case "Zoom Out"
                myText = "Zoom out."
            Case "Select All"
                myText = "Select all the text."
            Case "Random Selection"
                myText = "Select a random epigraph."
            Case Else
                'Use empty string
        End Select

        Return myText

    End Function

    ''' <summary>
    ''' Caps display length: a string over 58 characters keeps its first 57 and gains "...", so a
    ''' 70-character string comes back as 60 characters; one of exactly 58 is unchanged.
    ''' </summary>
    Public Function GetLimitedLengthString(ByVal myString As String) As String
        If myString.Length > 58 Then
            myString = myString.Substring(0, 57) & "..."
        End If
        Return myString
    End Function

End Module
