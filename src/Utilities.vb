Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary

Namespace MyMath

    ''' <summary>
    ''' The rest of module Utilities: the program calls it as Utilities.X (the project imports it
    ''' under that name and by its members), so the maths helpers and these share one module.
    ''' </summary>
    Partial Module Utilities

#Region "Objects"

        ''' <summary>
        ''' Creates an object of this program by its type name, full or relative to the root
        ''' namespace (e.g. "Probability.SpinnerQuestion"); Nothing when there is no such type.
        ''' </summary>
        Public Function CreateInstance(ByVal className As String) As Object
            ' The type is looked up without throwing and ignoring case, in this assembly only. It
            ' is tried first by the name as given, then with the root namespace in front, e.g.
            ' "Probability.SpinnerQuestion" becomes
            ' "ZallaLor.MathResourceStudio7.Probability.SpinnerQuestion".
            Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()
            Dim myType As Type = myAssembly.GetType(className, False, True)
            If myType Is Nothing Then myType = myAssembly.GetType("ZallaLor.MathResourceStudio7." & className, False, True)
            If myType Is Nothing Then Return Nothing
            ' Activator needs a public parameterless constructor, so a found type without one
            ' throws instead of returning Nothing.
            Return Activator.CreateInstance(myType)
        End Function

        Public Function DeepClone(Of T)(ByVal source As T) As T
            ' For a value type this test is false. For a null reference, the default of T comes
            ' back.
            If source Is Nothing Then Return Nothing
            ' Printer settings hold printer data the runtime may not serialize; their own Clone
            ' copies the printer (under Mono not the page range nor the copies).
            If TypeOf source Is Printing.PrinterSettings Then Return CType(CType(source, ICloneable).Clone(), T)
            ' Round-trips the object through a binary stream, so every object reachable from
            ' source must be serializable or Serialize throws. The copy is a new graph of objects.
            Using stream As New MemoryStream()
                Dim formatter As New BinaryFormatter()
                formatter.Serialize(stream, source)
                ' Rewinds the stream so Deserialize reads from the first byte written.
                stream.Position = 0
                Return CType(formatter.Deserialize(stream), T)
            End Using
        End Function

        Public Function BooleanToInteger(ByVal value As Boolean) As Integer
            Return If(value, 1, 0)
        End Function

        ''' <summary>
        ''' Lets the window process its pending events for the given number of milliseconds.
        ''' </summary>
        Public Sub PauseForEvents(ByVal milliseconds As Integer)
            ' The loop body runs at least once, so even 0 ms processes events once. Each pass
            ' sleeps 10 ms, so the pause can overrun by about that much, and the window's event
            ' handlers can run during it.
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop While watch.ElapsedMilliseconds < milliseconds
        End Sub

        Public Sub OpenInBrowser(ByVal address As Uri)
            If address Is Nothing Then Return
            Try
                ' Passing the address as a string lets the shell open it with its default handler.
                ' A Win32Exception, such as when no handler is registered, becomes a warning box,
                ' while other exceptions reach the caller.
                Process.Start(address.ToString())
            Catch ex As System.ComponentModel.Win32Exception
                ShowWarningMessage(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' A picture stored in the program (e.g. "clockstandard2.wmf"); a blank picture when it is
        ''' not there.
        ''' </summary>
        Public Function GetMetaImageFromAssembly(ByVal fileName As String) As Image
            Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()
            For Each resourceName As String In myAssembly.GetManifestResourceNames()
                ' The first resource whose name ends with fileName wins, ignoring case. This lets
                ' callers pass the bare file name without the namespace prefix that manifest
                ' resource names carry.
                If resourceName.EndsWith(fileName, StringComparison.OrdinalIgnoreCase) Then
                    Return New Imaging.Metafile(myAssembly.GetManifestResourceStream(resourceName))
                End If
            Next
            ' A missing picture is a blank metafile placeholder.
            Using reference As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(reference)
                ' A metafile needs a reference device context, taken here from the 1×1 bitmap.
                ' Finally releases it even if the Metafile constructor throws, and before the
                ' Graphics is disposed.
                Dim hdc As IntPtr = g.GetHdc()
                Try
                    Return New Imaging.Metafile(New MemoryStream(), hdc, New RectangleF(0, 0, 100, 100), Imaging.MetafileFrameUnit.Pixel, Imaging.EmfType.EmfOnly)
                Finally
                    g.ReleaseHdc(hdc)
                End Try
            End Using
        End Function

#End Region

#Region "Messages"

        ''' <summary>
        ''' Every box in this region takes Application.ProductName as its caption. The overloads
        ''' taking owner open modal to that window.
        ''' </summary>
        Public Sub ShowInfoMessage(ByVal text As String)
            MessageBox.Show(text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Public Sub ShowInfoMessage(ByVal owner As IWin32Window, ByVal text As String)
            MessageBox.Show(owner, text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Public Sub ShowWarningMessage(ByVal text As String)
            MessageBox.Show(text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        Public Sub ShowWarningMessage(ByVal owner As IWin32Window, ByVal text As String)
            MessageBox.Show(owner, text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        Public Sub ShowErrorMessage(ByVal text As String)
            MessageBox.Show(text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        Public Function ShowWarningMessageYesNo(ByVal text As String) As DialogResult
            Return MessageBox.Show(text, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        End Function

        Public Function ShowQuestionMessageYesNo(ByVal owner As IWin32Window, ByVal text As String) As DialogResult
            Return MessageBox.Show(owner, text, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

        Public Function ShowQuestionMessageYesNoCancel(ByVal owner As IWin32Window, ByVal text As String) As DialogResult
            Return MessageBox.Show(owner, text, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        End Function

        Public Sub ShowNoEditorMessage()
            ShowInfoMessage("This exercise set has no editor.")
        End Sub

#End Region

#Region "Measuring and drawing"

        ''' <summary>
        ''' The width of the glyphs alone, without the padding GDI+ adds around a string.
        ''' </summary>
        Public Function GetStringWidthExact(ByVal text As String, ByVal font As Font) As Integer
            ' Empty text and a missing font both measure 0 without creating any graphics.
            If font Is Nothing OrElse String.IsNullOrEmpty(text) Then Return 0
            ' A throwaway 1×1 bitmap supplies a Graphics to measure with. The typographic format
            ' is cloned so the flag change below applies only to this copy.
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp), format As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
                ' Without this flag trailing spaces are not measured, so "ab  " would measure the
                ' same as "ab".
                format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                ' Rounded up, so a width of 12.1 becomes 13.
                Return CInt(Math.Ceiling(g.MeasureString(text, font, PointF.Empty, format).Width))
            End Using
        End Function

        ''' <summary>
        ''' Gives the message font to a grid of an editor.
        ''' </summary>
        Public Sub PrepareGrid(ByVal grid As Control)
            If grid IsNot Nothing Then grid.Font = SystemFonts.MessageBoxFont
        End Sub

        Public Function ColorsAreEqual(ByVal color1 As Color, ByVal color2 As Color) As Boolean
            ' Comparing ARGB values makes Color.Red equal Color.FromArgb(255, 0, 0), which Color's
            ' own equality treats as different because one is named.
            Return color1.ToArgb() = color2.ToArgb()
        End Function

        ''' <summary>
        ''' Moves each channel the given share (0 to 1) of the way towards white.
        ''' </summary>
        Public Function LightenColor(ByVal myColor As Color, ByVal amount As Double) As Color
            ' Each of R, G and B moves that share of its gap to 255, and alpha is kept. E.g. R 55
            ' with amount 0.5 gives 55 + 200 × 0.5 = 155, and 0 with 0.5 gives 127.5, which CInt
            ' rounds to even, 128. An amount outside 0 to 1 can push a channel outside 0 to 255,
            ' which Color.FromArgb rejects with an ArgumentException.
            Return Color.FromArgb(myColor.A, CInt(myColor.R + (255 - myColor.R) * amount), CInt(myColor.G + (255 - myColor.G) * amount), CInt(myColor.B + (255 - myColor.B) * amount))
        End Function

        ' Page units (hundredths of an inch) are drawn at value * zoom - offset.
        Private Function Zoomed(ByVal value As Integer, ByVal zoom As Single, ByVal offset As Integer) As Single
            ' E.g. 250 at zoom 1.5 with offset 100 is drawn at 275.
            Return value * zoom - offset
        End Function

        Public Sub DrawHorizontalLine(ByVal myGraphics As Graphics, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal thickness As Integer, ByVal myColor As Color)
            ' Pen width scales with zoom too, so a line of thickness 2 at zoom 1.5 is 3 wide.
            Using myPen As New Pen(myColor, thickness * zoom)
                myGraphics.DrawLine(myPen, Zoomed(left, zoom, offsetLeft), Zoomed(top, zoom, offsetTop), Zoomed(right, zoom, offsetLeft), Zoomed(top, zoom, offsetTop))
            End Using
        End Sub

        Public Sub DrawBackgroundRectangular(ByVal myGraphics As Graphics, ByVal backColor As Color, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            ' A fully transparent colour draws nothing, so Color.Transparent means no background.
            If backColor.A = 0 Then Return
            Using myBrush As New SolidBrush(backColor)
                myGraphics.FillRectangle(myBrush, Zoomed(left, zoom, offsetLeft), Zoomed(top, zoom, offsetTop), width * zoom, height * zoom)
            End Using
        End Sub

        Public Sub DrawBorderRectangular(ByVal myGraphics As Graphics, ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal borderLeft As Boolean, ByVal borderRight As Boolean, ByVal borderTop As Boolean, ByVal borderBottom As Boolean, ByVal lineWidth As Integer, ByVal borderColor As Color)
            ' A zero or negative width draws nothing. Each enabled side is a separate straight
            ' line between the zoomed corners.
            If lineWidth <= 0 Then Return
            Dim left As Single = Zoomed(x1, zoom, offsetLeft), right As Single = Zoomed(x2, zoom, offsetLeft)
            Dim top As Single = Zoomed(y1, zoom, offsetTop), bottom As Single = Zoomed(y2, zoom, offsetTop)
            Using myPen As New Pen(borderColor, lineWidth * zoom)
                If borderTop Then myGraphics.DrawLine(myPen, left, top, right, top)
                If borderBottom Then myGraphics.DrawLine(myPen, left, bottom, right, bottom)
                If borderLeft Then myGraphics.DrawLine(myPen, left, top, left, bottom)
                If borderRight Then myGraphics.DrawLine(myPen, right, top, right, bottom)
            End Using
        End Sub

        Private Function GetRoundedPath(ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal zoom As Single) As Drawing2D.GraphicsPath
            ' The corner diameter is 20 units zoomed but never more than the shorter side. E.g.
            ' zoom 1 and a 300×12 box give 12, so each short end becomes a half circle. A zero or
            ' negative size gives a plain rectangle.
            Dim diameter As Single = Math.Min(20 * zoom, Math.Min(width, height))
            Dim path As New Drawing2D.GraphicsPath()
            If diameter <= 0 Then
                path.AddRectangle(New RectangleF(left, top, width, height))
                Return path
            End If
            ' The four arcs run clockwise from the top-left corner, and GraphicsPath joins each
            ' arc's end to the next arc's start with a straight edge. CloseFigure adds the last
            ' edge up the left side.
            path.AddArc(left, top, diameter, diameter, 180, 90)
            path.AddArc(left + width - diameter, top, diameter, diameter, 270, 90)
            path.AddArc(left + width - diameter, top + height - diameter, diameter, diameter, 0, 90)
            path.AddArc(left, top + height - diameter, diameter, diameter, 90, 90)
            path.CloseFigure()
            Return path
        End Function

        Public Sub DrawBackgroundRounded(ByVal myGraphics As Graphics, ByVal backColor As Color, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal lineWidth As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            If backColor.A = 0 Then Return
            Using myBrush As New SolidBrush(backColor), path As Drawing2D.GraphicsPath = GetRoundedPath(Zoomed(left, zoom, offsetLeft), Zoomed(top, zoom, offsetTop), width * zoom, height * zoom, zoom)
                myGraphics.FillPath(myBrush, path)
            End Using
        End Sub

        ''' <summary>
        ''' A rounded border is drawn whole when any side is set.
        ''' </summary>
        Public Sub DrawBorderRounded(ByVal myGraphics As Graphics, ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal height As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal borderLeft As Boolean, ByVal borderRight As Boolean, ByVal borderTop As Boolean, ByVal borderBottom As Boolean, ByVal lineWidth As Integer, ByVal borderColor As Color)
            If lineWidth <= 0 OrElse Not (borderLeft OrElse borderRight OrElse borderTop OrElse borderBottom) Then Return
            ' The caller's smoothing mode is saved and put back after drawing, so anti-aliasing
            ' applies only to this border.
            Dim smoothing As Drawing2D.SmoothingMode = myGraphics.SmoothingMode
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The box spans x1 to x2 and y1 to y2, so its size is taken from their differences
            ' before zooming.
            Using myPen As New Pen(borderColor, lineWidth * zoom), path As Drawing2D.GraphicsPath = GetRoundedPath(Zoomed(x1, zoom, offsetLeft), Zoomed(y1, zoom, offsetTop), (x2 - x1) * zoom, (y2 - y1) * zoom, zoom)
                myGraphics.DrawPath(myPen, path)
            End Using
            myGraphics.SmoothingMode = smoothing
        End Sub

#End Region

#Region "Units"

        ''' <summary>
        ''' Pictures count one pixel as a hundredth of an inch.
        ''' </summary>
        Public Function HundredthsOfInchToTenthsOfInch(ByVal value As Integer) As Integer
            ' E.g. 125 gives 12.5, rounded away from zero to 13, and -125 gives -13, where
            ' banker's rounding would give 12 and -12.
            Return CInt(Math.Round(value / 10, MidpointRounding.AwayFromZero))
        End Function

        Public Function HundredthsOfInchToCM(ByVal value As Integer) As String
            ' E.g. 100 gives 2.54, shown as "2.5" or "2,5" depending on the current culture's
            ' decimal separator.
            Return (value * 2.54 / 100).ToString("0.0", Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' E.g. 25 and 10 give "2 1/2", 20 and 10 give "2", 3 and 10 give "3/10".
        ''' </summary>
        Public Function FractionToLowestTermString(ByVal numerator As Integer, ByVal denominator As Integer) As String
            ' Integer division and Mod split the whole part from the rest. A zero denominator
            ' throws DivideByZeroException here.
            Dim wholeNumber As Integer = numerator \ denominator
            Dim remainder As Integer = numerator Mod denominator
            If remainder = 0 Then Return wholeNumber.ToString(Globalization.CultureInfo.CurrentCulture)
            Dim a As Integer = remainder, b As Integer = denominator
            ' Euclid's algorithm leaves the greatest common divisor in a. For 25 and 10, a and b
            ' go 5,10 then 10,5 then 5,0, so a is 5 and 5/10 reduces to 1/2.
            Do While b <> 0
                Dim t As Integer = a Mod b
                a = b
                b = t
            Loop
            Dim fractionText As String = (remainder \ a).ToString(Globalization.CultureInfo.CurrentCulture) & "/" & (denominator \ a).ToString(Globalization.CultureInfo.CurrentCulture)
            If wholeNumber = 0 Then Return fractionText
            Return wholeNumber.ToString(Globalization.CultureInfo.CurrentCulture) & " " & fractionText
        End Function

        Public Function GetNewTooltip(ByVal title As String, ByVal text As String) As DevComponents.DotNetBar.SuperTooltipInfo
            ' The title becomes the header and text the body, with an empty footer, no images and
            ' the system colour scheme.
            Return New DevComponents.DotNetBar.SuperTooltipInfo(title, "", text, Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System)
        End Function

#End Region

    End Module

End Namespace
