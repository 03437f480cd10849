Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Components
''' <summary>
''' A text label placed in unzoomed page units (Left, Top, Width, Height) and drawn scaled by zoom,
''' then shifted by the offsets. CalculateDimensions measures the text with Font.
''' </summary>
Public Class XLabel
    Implements ICloneable, IDisposable

    Public Property Key As String = String.Empty
    Public Property Text As String = String.Empty
    Public Property Font As Font
    Public Property Color As Color = Color.Black
    Public Property KeyColor As Color = Color.Red
    Public Property Alignment As StringAlignment = StringAlignment.Near
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Visible As Boolean = True
    Public Property Tag1 As String = String.Empty
    Public Property Tag2 As Integer
    ''' <summary> An answer label is drawn in KeyColor on the answer key. </summary>
    Public Property IsAnswer As Boolean
    ''' <summary> 2 marks the label whose blank runs from HiddenValueX1 to HiddenValueX2. </summary>
    Public Property HiddenValue As Integer = -1
    Public Property HiddenValueX1 As Integer
    Public Property HiddenValueX2 As Integer
    ''' <summary> The text is laid out in the label's measured rectangle, with its room (no frame is drawn). </summary>
    Public Property DrawInRectangle As Boolean
    ''' <summary> On the answer key the label is circled in KeyColor. </summary>
    Public Property DrawAnswerCircle As Boolean
    ''' <summary> The label is always circled (exercise numbers in Circle numbering style). </summary>
    Public Property DrawCircle As Boolean
    Public Property AnswerLineOptions As Properties.Common.AnswerLineProperties

    Public Sub New()

    End Sub

    Public Sub New(text As String, font As Font, color As Color)
        Me.Text = text
        Me.Font = font
        Me.Color = color
        CalculateDimensions()
    End Sub

#Region " Dimensions "

    Public Sub RefreshFormat(font As Font, color As Color)
        Me.Font = font
        Me.Color = color
        CalculateDimensions()
    End Sub

    Public Sub CalculateDimensions()
        CalculateWidth()
        CalculateHeight()
    End Sub

    Public Function CalculateWidth() As Integer
        If String.IsNullOrEmpty(Text) Then
            Width = 0
        Else
            Width = StringUtilities.GetNonBufferedStringWidth(Text, Font)
        End If
        ' A label laid out in its rectangle, or circled, keeps 4 units of room around its text.
        If DrawInRectangle OrElse DrawCircle Then Width += 4
        Return Width
    End Function

    Public Function CalculateHeight() As Integer
        ' An empty label is as tall as one line, so blanks keep their row height.
        If String.IsNullOrEmpty(Text) Then
            Height = StringUtilities.GetSingleLineStringHeight("0", Font)
        ElseIf Width > 0 AndAlso Width < StringUtilities.GetNonBufferedStringWidth(Text, Font) Then
            ' A label narrower than its text wraps at its width.
            Height = StringUtilities.GetStringHeight(Text, Font, Width)
        Else
            Height = StringUtilities.GetSingleLineStringHeight(Text, Font)
        End If
        Return Height
    End Function

    ''' <summary> Width of the text alone, without the padding of a standard measure. </summary>
    Public Function ExactWidth() As Integer
        If String.IsNullOrEmpty(Text) Then Return 0
        Return CInt(Math.Ceiling(StringUtilities.GetNonBufferedStringWidthAsSingle(Text, Font)))
    End Function

    Public Sub CalculateExactWidth()
        Width = ExactWidth()
    End Sub

#End Region

#Region " Drawing "

    Private Function GetRectangle(offsetLeft As Integer, offsetTop As Integer, zoom As Single) As RectangleF
        Return New RectangleF(Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)
    End Function

    Private Sub DrawText(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, textColor As Color)
        If Font Is Nothing OrElse String.IsNullOrEmpty(Text) Then Return
        Dim myFormat As StringFormat
        If myStringFormat Is Nothing Then
            myFormat = New StringFormat(StringFormat.GenericDefault)
        Else
            myFormat = DirectCast(myStringFormat.Clone(), StringFormat)
        End If
        myFormat.Alignment = Alignment
        ' A zoomed rectangle can be less than one line of the zoomed font, so no line limit; a
        ' label of one line does not wrap where the zoomed font runs wider than its rectangle.
        myFormat.FormatFlags = (myFormat.FormatFlags Or StringFormatFlags.NoClip) And Not StringFormatFlags.LineLimit
        Using myFont As New Font(Font.FontFamily, Font.Size * zoom, Font.Style, Font.Unit),
              myBrush As New SolidBrush(textColor)
            If Height * zoom * 2 < myFont.Height * 3 Then myFormat.FormatFlags = myFormat.FormatFlags Or StringFormatFlags.NoWrap
            If zoom = 1 OrElse (myFormat.FormatFlags And StringFormatFlags.NoWrap) <> 0 Then
                graphics.DrawString(Text, myFont, myBrush, GetRectangle(offsetLeft, offsetTop, zoom), myFormat)
            Else
                ' A wrapped label is drawn in the lines it was measured in, each in its share of the
                ' height: under Mono a zoomed font runs wider and taller than zoom times the font
                ' (its glyphs take whole pixels), and would wrap into more rows than it has room for.
                Dim lines As New List(Of String)
                Dim rest As String = Text
                Dim charactersFitted, linesFilled As Integer
                myFormat.FormatFlags = myFormat.FormatFlags Or StringFormatFlags.LineLimit
                Do While rest.Length > 0
                    graphics.MeasureString(rest, Font, New SizeF(Width, Font.GetHeight(graphics) * 1.5F), myFormat, charactersFitted, linesFilled)
                    charactersFitted = Math.Max(charactersFitted, 1)
                    lines.Add(rest.Substring(0, charactersFitted))
                    rest = rest.Substring(charactersFitted).TrimStart(" "c)
                Loop
                myFormat.FormatFlags = (myFormat.FormatFlags Or StringFormatFlags.NoWrap) And Not StringFormatFlags.LineLimit
                Dim myRectangle As RectangleF = GetRectangle(offsetLeft, offsetTop, zoom)
                myRectangle.Height /= lines.Count
                For Each line As String In lines
                    graphics.DrawString(line, myFont, myBrush, myRectangle, myFormat)
                    myRectangle.Y += myRectangle.Height
                Next
            End If
        End Using
        myFormat.Dispose()
    End Sub

    Private Sub DrawFrame(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, frameColor As Color, ellipse As Boolean)
        Dim r As RectangleF = GetRectangle(offsetLeft, offsetTop, zoom)
        Using myPen As New Pen(frameColor, Math.Max(1.0F, zoom))
            If ellipse Then
                graphics.DrawEllipse(myPen, r.X - 2 * zoom, r.Y - 1 * zoom, r.Width + 4 * zoom, r.Height + 2 * zoom)
            Else
                graphics.DrawRectangle(myPen, r.X, r.Y, r.Width, r.Height)
            End If
        End Using
    End Sub

    Private Function TextColorFor(drawKey As Boolean) As Color
        If drawKey AndAlso IsAnswer Then Return KeyColor
        Return Color
    End Function

    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If Not Visible Then Return
        DrawText(graphics, offsetLeft, offsetTop, zoom, myStringFormat, TextColorFor(drawKey))
        If DrawCircle Then DrawFrame(graphics, offsetLeft, offsetTop, zoom, Color, True)
        If DrawAnswerCircle AndAlso drawKey Then DrawFrame(graphics, offsetLeft, offsetTop, zoom, KeyColor, True)
    End Sub

    Public Sub DrawSansRectangle(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If Not Visible Then Return
        DrawText(graphics, offsetLeft, offsetTop, zoom, myStringFormat, TextColorFor(drawKey))
    End Sub

    ''' <summary> Draws the label turned by angle degrees about its centre. </summary>
    Public Sub DrawRotated(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, angle As Single, toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If Not Visible Then Return
        Dim r As RectangleF = GetRectangle(offsetLeft, offsetTop, zoom)
        Dim state As GraphicsState = graphics.Save()
        graphics.TranslateTransform(r.X + r.Width / 2, r.Y + r.Height / 2)
        graphics.RotateTransform(angle)
        ' Drawn with the centre at the origin: offsets that move the label's centre onto (0, 0).
        DrawText(graphics, CInt((Left + Width / 2) * zoom), CInt((Top + Height / 2) * zoom), zoom, myStringFormat, TextColorFor(drawKey))
        graphics.Restore(state)
    End Sub

    ''' <summary>
    ''' Draws a hidden value: style 0 a line under it, 1 a box around it, 2 nothing. The value
    ''' itself shows only on the answer key, in KeyColor.
    ''' </summary>
    Public Sub DrawHiddenValue(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, style As Integer, drawKey As Boolean, lineColor As Color, toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If Not Visible Then Return
        If drawKey Then DrawText(graphics, offsetLeft, offsetTop, zoom, myStringFormat, KeyColor)

        Dim lineWidth As Single = 1
        Dim dash As DashStyle = DashStyle.Solid
        If AnswerLineOptions IsNot Nothing Then
            If Not AnswerLineOptions.MyAnswerLineVisibility Then Return
            lineColor = AnswerLineOptions.MyAnswerLineColor
            lineWidth = AnswerLineOptions.MyAnswerLineWidth
            dash = AnswerLineOptions.MyAnswerLineDashStyle
        End If

        Select Case style
            Case 0
                Dim x1 As Integer = Left
                Dim x2 As Integer = Left + Width
                If HiddenValueX2 > HiddenValueX1 Then
                    x1 = HiddenValueX1
                    x2 = HiddenValueX2
                End If
                Using myPen As New Pen(lineColor, lineWidth * zoom)
                    myPen.DashStyle = dash
                    Dim y As Single = (Top + Height) * zoom - offsetTop
                    graphics.DrawLine(myPen, x1 * zoom - offsetLeft, y, x2 * zoom - offsetLeft, y)
                End Using
            Case 1
                DrawFrame(graphics, offsetLeft, offsetTop, zoom, lineColor, False)
        End Select
    End Sub

#End Region

    ''' <summary> Font and answer line options are shared with the copy; all else is values. </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ' The font is shared with the exercise settings, so it is not disposed here.
    Public Sub Dispose() Implements IDisposable.Dispose
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
