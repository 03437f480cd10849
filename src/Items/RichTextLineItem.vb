' Represents one line of rich text and paints it character by character onto a Graphics at a given
' zoom and offset. Each draw loads the line's RTF into a hidden single-line RichTextBox, or its
' plain Text if the RTF is rejected. It then reads every character's font and pixel position from
' that box to work out the character's width. Characters are laid out from Left and drawn one by
' one in their own rectangles. When HasFractions is set, text between "{" and "}" is gathered into
' a RichTextFraction and drawn as a fraction instead. Answer-key lines are painted only when the
' caller asks for the key, and an underline can be drawn below the line's box.
Imports System.Windows.Forms

Namespace Items

    ''' <summary>
    ''' Items for the RichTextBinder control
    ''' </summary>
    Public Class RichTextLineItem
        Implements ICloneable
        Implements IDisposable

#Region "Declarations"
        ''' <summary>
        ''' Preferred content for drawing. If the rich text box rejects it, Text is drawn instead,
        ''' without formatting.
        ''' </summary>
        Private _rtf As String = String.Empty
        Private _text As String = String.Empty
        Private _width As Integer
        Private _height As Integer
        Private _textHeight As Integer
        Private _left As Integer
        Private _top As Integer
        ''' <summary>
        ''' Each instance creates its own font here. Clone shares this font object with the copy
        ''' rather than duplicating it.
        ''' </summary>
        Private _myFont As New Font(FontFamily.GenericSansSerif, 12)
        Private _myColor As Color = Color.Black
        Private _alignment As HorizontalAlignment

        ''' <summary>
        ''' Both HasUnderline and UnderlineVisible start True, and both must be True for the
        ''' underline to appear.
        ''' </summary>
        Private _hasUnderline As Boolean = True
        Private _hasFractions As Boolean
        Private _underlineColor As Color = Color.DarkGray
        Private _underlineWidth As Single = 1
        Private _underlineVisible As Boolean = True
        Private _underlineDashstyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        ''' <summary>
        ''' When True, the text is drawn only if Draw is called with drawKey True.
        ''' </summary>
        Private _isAnswerKey As Boolean
        ''' <summary>
        ''' Pixels subtracted from the bottom of the line's box to place the underline, unless
        ''' NoLineSpacing is set.
        ''' </summary>
        Private _lineSpacing As Integer
        Private _myDefaultFont As Font
        Private _isCRLine As Boolean
        Private _noLineSpacing As Boolean

#End Region

#Region "Properties"

        Public Property Rtf() As String
            Get
                Return _rtf
            End Get
            Set(ByVal Value As String)
                _rtf = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                _text = Value
            End Set
        End Property

        ''' <summary>
        ''' Used both as the hidden box's width and as the underline's length.
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property

        ''' <summary>
        ''' Marks the bottom of the line's box, from which LineSpacing is subtracted to place the
        ''' underline.
        ''' </summary>
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property

        Public Property TextHeight() As Integer
            Get
                Return _textHeight
            End Get
            Set(ByVal Value As Integer)
                _textHeight = Value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal Value As Integer)
                _left = Value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal Value As Integer)
                _top = Value
            End Set
        End Property

        Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As Font)
                _myFont = Value
            End Set
        End Property

        ''' <summary>
        ''' Brush color for ordinary characters, and the color passed to each fraction label.
        ''' </summary>
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property

        Public Property Alignment() As HorizontalAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal Value As HorizontalAlignment)
                _alignment = Value
            End Set
        End Property

        Public Property HasUnderline() As Boolean
            Get
                Return _hasUnderline
            End Get
            Set(ByVal Value As Boolean)
                _hasUnderline = Value
            End Set
        End Property

        Public Property HasFractions() As Boolean
            Get
                Return _hasFractions
            End Get
            Set(ByVal Value As Boolean)
                _hasFractions = Value
            End Set
        End Property

        Public Property UnderlineColor() As Color
            Get
                Return _underlineColor
            End Get
            Set(ByVal Value As Color)
                _underlineColor = Value
            End Set
        End Property

        Public Property UnderlineWidth() As Single
            Get
                Return _underlineWidth
            End Get
            Set(ByVal Value As Single)
                _underlineWidth = Value
            End Set
        End Property

        Public Property UnderlineVisible() As Boolean
            Get
                Return _underlineVisible
            End Get
            Set(ByVal Value As Boolean)
                _underlineVisible = Value
            End Set
        End Property

        Public Property UnderlineDashStyle() As Drawing2D.DashStyle
            Get
                Return _underlineDashstyle
            End Get
            Set(ByVal Value As Drawing2D.DashStyle)
                _underlineDashstyle = Value
            End Set
        End Property

        Public Property IsAnswerKey() As Boolean
            Get
                Return _isAnswerKey
            End Get
            Set(ByVal Value As Boolean)
                _isAnswerKey = Value
            End Set
        End Property

        Public Property LineSpacing() As Integer
            Get
                Return _lineSpacing
            End Get
            Set(ByVal Value As Integer)
                _lineSpacing = Value
            End Set
        End Property

        Public Property MyDefaultFont() As Font
            Get
                Return _myDefaultFont
            End Get
            Set(ByVal Value As Font)
                _myDefaultFont = Value
            End Set
        End Property

        Public Property IsCRLine() As Boolean
            Get
                Return _isCRLine
            End Get
            Set(ByVal Value As Boolean)
                _isCRLine = Value
            End Set
        End Property

        Public Property NoLineSpacing() As Boolean
            Get
                Return _noLineSpacing
            End Get
            Set(ByVal Value As Boolean)
                _noLineSpacing = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Answer-key lines draw their text only when drawKey is True; all other lines always do.
        ''' HasFractions chooses between the plain routine and the fraction-aware one.
        ''' </summary>
        Public Sub Draw(ByVal myGraphics As Graphics, ByVal zoom As Single, ByVal leftOffset As Integer, ByVal topOffset As Integer, _
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            If Me.IsAnswerKey = True Then
                If drawKey = True Then
                    If Me.HasFractions Then
                        Me.DrawTextLineWithFractions(myGraphics, zoom, leftOffset, topOffset, _
                                                     myStringFormat, drawKey, toPrinter)
                    Else
                        Me.DrawTextLine(myGraphics, zoom, leftOffset, topOffset, _
                                        myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    '' Don't draw anything
                End If
            Else
                '' This is a regular line
                If Me.HasFractions Then
                    Me.DrawTextLineWithFractions(myGraphics, zoom, leftOffset, topOffset, _
                                                 myStringFormat, drawKey, toPrinter)
                Else
                    Me.DrawTextLine(myGraphics, zoom, leftOffset, topOffset, _
                                    myStringFormat, drawKey, toPrinter)
                End If
            End If

            '' Then draw line underlines
            If Me.HasUnderline Then
                ' The underline is checked apart from the answer-key test, so an answer-key line
                ' hidden without drawKey still shows its underline.
                Me.DrawUnderline(myGraphics, zoom, leftOffset, topOffset)
            End If

        End Sub

        ''' <summary>
        ''' Plain-text routine. Each character's width is the gap between its x position and the
        ''' next character's x in the rich text box, plus 0.3. The characters are then placed one
        ''' after another from Left. Example: box positions 0, 7 and 13 with Left 50 give widths 7.3
        ''' and 6.3, so the first three characters are drawn at 50, 57.3 and 63.6.
        ''' </summary>
        Public Sub DrawTextLine(ByVal myGraphics As Graphics, ByVal zoom As Single, _
                                ByVal leftOffset As Integer, ByVal topOffset As Integer, _
                                ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, _
                                ByVal toPrinter As Boolean)

            ' Cloned so that setting the alignment below does not change the caller's
            ' StringFormat. The clone is disposed in Finally.
            Dim mySF As StringFormat = CType(myStringFormat.Clone, StringFormat)
            Dim myBrush As SolidBrush = New SolidBrush(Me.MyColor)
            Dim drawFont As Font = Nothing

            '- use a single line text box to calculate the characters that are contained within each line of the control
            Dim rt As New System.Windows.Forms.RichTextBox
            Try
                rt.CreateControl() ' Mono places characters only in a box that has a handle.
                ' With wrapping off and no scrollbars or selection margin, every character stays
                ' on one row and its x position grows with its index.
                rt.Width = Me.Width
                rt.WordWrap = False
                rt.ScrollBars = RichTextBoxScrollBars.None
                rt.ShowSelectionMargin = False
                Try
                    ' If the RTF cannot be loaded and an ArgumentException or Win32Exception is
                    ' thrown, the plain Text is shown in the box's default font.
                    rt.Rtf = Me.Rtf
                Catch ex As ArgumentException
                    rt.Text = Me.Text
                Catch ex As System.ComponentModel.Win32Exception
                    rt.Text = Me.Text
                End Try
                Dim MyCharacter As RichTextCharacter
                Dim myRect As New RectangleF
                Dim myX, myy, myWidth, myHeight As Single
                Dim leftMargin As Single = Me.Left

                mySF.Alignment = StringAlignment.Center
                mySF.LineAlignment = StringAlignment.Near

                ' Selecting one character at a time gives its text and its SelectionFont. An empty
                ' line skips the loop, so only the underline, if any, is drawn.
                For i As Integer = 0 To rt.TextLength - 1
                    rt.Select(i, 1)
                    MyCharacter = New RichTextCharacter
                    MyCharacter.Text = rt.SelectedText
                    MyCharacter.Font = rt.SelectionFont
                    MyCharacter.StartPositionFromCharacterIndex = rt.GetPositionFromCharIndex(i).X
                    ' The last character has no next position, so its width is measured from its
                    ' font. A trailing space takes the width of "f", and any other trailing
                    ' whitespace keeps width 0.
                    If i < rt.TextLength - 1 Then
                        MyCharacter.EndPositionFromCharacterIndex = rt.GetPositionFromCharIndex(i + 1).X
                        MyCharacter.Width = MyCharacter.EndPositionFromCharacterIndex - MyCharacter.StartPositionFromCharacterIndex + 0.3
                    Else
                        '' handle last character
                        If MyCharacter.Text.Trim = String.Empty Then
                            If MyCharacter.Text = " " Then ' Mono gives the closing newline as empty text
                                '' space
                                MyCharacter.Width = StringUtilities.GetNonBufferedStringWidthAsSingle("f", MyCharacter.Font)
                            End If
                        Else
                            MyCharacter.Width = _
                                StringUtilities.GetNonBufferedStringWidthAsSingle(MyCharacter.Text, MyCharacter.Font)
                        End If
                    End If
                    ' Positions come from the running leftMargin, not from the box's own x values.
                    ' They start at Left and depend only on the widths.
                    MyCharacter.Left = leftMargin
                    leftMargin += MyCharacter.Width
                    MyCharacter.Height = MyCharacter.Font.Height

                    ' Layout is in unzoomed units: multiply by zoom, then subtract the offset. The
                    ' offset is applied after scaling, so it is in drawn pixels.
                    myX = MyCharacter.Left * zoom - leftOffset
                    ' Every character shares the line's Top. With Near line alignment, glyphs of
                    ' different sizes line up at their tops.
                    myy = Me.Top * zoom - topOffset
                    myWidth = MyCharacter.Width * zoom
                    myHeight = MyCharacter.Height * zoom

                    ' Only one scaled font exists at a time. The previous one is released before a
                    ' new one of size Size × zoom is made.
                    If Not drawFont Is Nothing Then drawFont.Dispose()
                    drawFont = New Font(MyCharacter.Font.Name, MyCharacter.Font.Size * zoom, MyCharacter.Font.Style)

                    ' Centre alignment puts each glyph in the middle of its own cell, splitting
                    ' the extra 0.3 between both sides.
                    myRect = New RectangleF(myX, myy, myWidth, myHeight)
                    myGraphics.DrawString(MyCharacter.Text, drawFont, myBrush, myRect, mySF)

                Next

            Finally
                ' Runs even if drawing throws. It releases the brush, the last scaled font, the
                ' cloned format and the hidden box.
                If Not myBrush Is Nothing Then myBrush.Dispose()
                If Not drawFont Is Nothing Then drawFont.Dispose()
                If Not mySF Is Nothing Then mySF.Dispose()
                If Not rt Is Nothing Then rt.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Same measuring and placement as DrawTextLine, with braces marking fractions. Characters
        ''' between "{" and "}" are collected instead of drawn, and the collected string is drawn as
        ''' a RichTextFraction when the closing brace is reached. The braces themselves are never
        ''' drawn.
        ''' </summary>
        Public Sub DrawTextLineWithFractions(ByVal myGraphics As Graphics, ByVal zoom As Single, _
                                ByVal leftOffset As Integer, ByVal topOffset As Integer, _
                                ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, _
                                ByVal toPrinter As Boolean)

            Dim mySF As StringFormat = CType(myStringFormat.Clone, StringFormat)
            Dim myBrush As SolidBrush = New SolidBrush(Me.MyColor)
            Dim drawFont As Font = Nothing
            '- use a single line text box to calculate the characters that are contained within each line of the control
            Dim rt As New System.Windows.Forms.RichTextBox
            Try
                rt.CreateControl() ' Mono places characters only in a box that has a handle.
                rt.Width = Me.Width
                rt.WordWrap = False
                rt.ScrollBars = RichTextBoxScrollBars.None
                rt.ShowSelectionMargin = False
                Try
                    rt.Rtf = Me.Rtf
                Catch ex As ArgumentException
                    rt.Text = Me.Text
                Catch ex As System.ComponentModel.Win32Exception
                    rt.Text = Me.Text
                End Try
                Dim MyCharacter As RichTextCharacter
                Dim MyFraction As RichTextFraction
                Dim IsFraction As Boolean
                Dim IsFirstDigit As Boolean
                Dim fracX, fracY, fracHeight As Integer
                Dim myRect As RectangleF
                Dim myX, myy, myWidth, myHeight As Single
                Dim leftMargin As Single = Me.Left

                mySF.Alignment = StringAlignment.Center
                mySF.LineAlignment = StringAlignment.Near

                MyFraction = Nothing
                myRect = New RectangleF
                ' Walks the characters once, switching between drawing and collecting as braces
                ' open and close.
                For i As Integer = 0 To rt.TextLength - 1
                    rt.Select(i, 1)
                    MyCharacter = New RichTextCharacter
                    MyCharacter.Text = rt.SelectedText
                    MyCharacter.Font = rt.SelectionFont
                    MyCharacter.StartPositionFromCharacterIndex = rt.GetPositionFromCharIndex(i).X
                    If i < rt.TextLength - 1 Then
                        MyCharacter.EndPositionFromCharacterIndex = rt.GetPositionFromCharIndex(i + 1).X
                        MyCharacter.Width = MyCharacter.EndPositionFromCharacterIndex - MyCharacter.StartPositionFromCharacterIndex + 0.3
                    Else
                        '' handle last character
                        If MyCharacter.Text.Trim = String.Empty Then
                            If MyCharacter.Text = " " Then ' Mono gives the closing newline as empty text
                                '' space
                                MyCharacter.Width = StringUtilities.GetNonBufferedStringWidthAsSingle("f", MyCharacter.Font)
                            End If
                        Else
                            MyCharacter.Width = _
                                StringUtilities.GetNonBufferedStringWidthAsSingle(MyCharacter.Text, MyCharacter.Font)
                        End If
                    End If
                    MyCharacter.Left = leftMargin
                    ' How far the margin advances depends on the character. "{" adds nothing, "}"
                    ' adds 1.5 times its width rounded to an Integer, and any other character adds
                    ' its width. Example: a "}" 5.3 wide advances 7.95, rounded to 8. Characters
                    ' inside a fraction also advance the margin, even though they are not drawn
                    ' one by one.
                    Select Case MyCharacter.Text
                        Case "{"
                        Case "}"
                            leftMargin += CType(MyCharacter.Width * 1.5, Integer)
                        Case Else
                            leftMargin += MyCharacter.Width
                    End Select
                    MyCharacter.Height = MyCharacter.Font.Height

                    ' An opening brace starts a fresh fraction. A second "{" before any "}"
                    ' discards the characters collected so far.
                    If MyCharacter.Text = "{" Then
                        IsFraction = True
                        IsFirstDigit = True
                        MyFraction = New RichTextFraction
                    Else
                        If MyCharacter.Text = "}" Then
                            IsFraction = False
                            IsFirstDigit = False
                            ' A "}" seen before any "{" draws nothing, but the margin has already
                            ' advanced by 1.5 times its width.
                            If Not MyFraction Is Nothing Then
                                ' CreateFractionLabel receives the first collected character's
                                ' left, the line's top and that character's font height. The value
                                ' it returns is taken off leftMargin, pulling the text after the
                                ' fraction back by that many pixels.
                                Dim fracCloseOffset As Integer = MyFraction.CreateFractionLabel(fracX, fracY, fracHeight, MyCharacter.Font, Me.MyColor)
                                leftMargin = leftMargin - fracCloseOffset
                                ' The fraction is drawn with the caller's StringFormat, not the
                                ' centred clone.
                                MyFraction.Draw(myGraphics, leftOffset, topOffset, zoom, myStringFormat, drawKey, toPrinter)
                            Else
                                '' do nothing
                            End If
                        Else
                            If IsFraction Then
                                ' fracX, fracY and fracHeight are captured only from the first
                                ' character after "{". fracX is an Integer, so a left of 57.3 is
                                ' stored as 57.
                                If IsFirstDigit Then
                                    IsFirstDigit = False
                                    fracX = MyCharacter.Left
                                    fracY = Me.Top
                                    fracHeight = MyCharacter.Height
                                End If
                                ' Inside braces, "z" is stored as a space in the fraction string.
                                ' Outside braces, it is drawn as a letter.
                                If MyCharacter.Text = "z" Then
                                    MyCharacter.Text = " "
                                End If
                                ' If the line ends before a closing brace, the collected
                                ' characters are never drawn.
                                MyFraction.FractionalString &= MyCharacter.Text
                            Else
                                myX = MyCharacter.Left * zoom - leftOffset
                                myy = Me.Top * zoom - topOffset
                                myWidth = MyCharacter.Width * zoom
                                myHeight = MyCharacter.Height * zoom

                                If Not drawFont Is Nothing Then drawFont.Dispose()
                                drawFont = New Font(MyCharacter.Font.Name, MyCharacter.Font.Size * zoom, MyCharacter.Font.Style)

                                myRect = New RectangleF(myX, myy, myWidth, myHeight)
                                myGraphics.DrawString(MyCharacter.Text, drawFont, myBrush, myRect, mySF)
                            End If
                        End If
                    End If
                Next

            Finally
                If Not myBrush Is Nothing Then myBrush.Dispose()
                If Not drawFont Is Nothing Then drawFont.Dispose()
                If Not mySF Is Nothing Then mySF.Dispose()
                If Not rt Is Nothing Then rt.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Draws a horizontal line across the item's full width at Top + Height − LineSpacing.
        ''' Example: Top 100, Height 30 and LineSpacing 6 at zoom 2 with topOffset 10 give y = 124 ×
        ''' 2 − 10 = 238. With NoLineSpacing the line sits at the box's bottom edge, 130 × 2 − 10 =
        ''' 250.
        ''' </summary>
        Private Sub DrawUnderline(ByVal myGraphics As Graphics, ByVal zoom As Single, ByVal leftOffset As Integer, ByVal topOffset As Integer)
            If Me.UnderlineVisible Then
                Dim myPen As Pen = Nothing
                Dim x1, x2, y1, y2, uWidth As Single
                Dim spacing As Integer = Me.LineSpacing
                If Me.NoLineSpacing = True Then
                    spacing = 0
                End If
                Try
                    ' The pen width scales with zoom like the coordinates do, and its dash style
                    ' comes from UnderlineDashStyle.
                    uWidth = Me.UnderlineWidth * zoom
                    x1 = Me.Left * zoom - leftOffset
                    x2 = (Me.Left + Me.Width) * zoom - leftOffset
                    y1 = ((Me.Top + Me.Height) - spacing) * zoom - topOffset
                    y2 = ((Me.Top + Me.Height) - spacing) * zoom - topOffset
                    myPen = New Pen(Me.UnderlineColor, uWidth)
                    myPen.DashStyle = Me.UnderlineDashStyle
                    myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                Finally
                    If Not myPen Is Nothing Then myPen.Dispose()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Shallow copy: the original and the clone hold the same MyFont and MyDefaultFont objects,
        ''' so disposing either font affects both lines.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' No resource is released here. The method only records that Dispose ran, and the
            ' fonts this line references are left as they are.
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Marks the line disposed and tells the garbage collector not to run a finalizer for
            ' it.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class

End Namespace
