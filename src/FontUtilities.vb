Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports DevComponents.DotNetBar.Rendering

Friend Module FontUtilities

    ''' <summary>
    ''' The hidden TextBox supplies a Graphics for measuring fonts where no form is at hand. It is
    ''' made once, when the module is first used, and shared by every call.
    ''' </summary>
    Dim MyTextBox As New TextBox
    Dim MyGraphics As System.Drawing.Graphics = MyTextBox.CreateGraphics 'Use for Modules, userControls, etc....

    ''' <summary>
    ''' Returns the height in pixels at that Graphics' DPI, converted to Integer. On
    ''' ArgumentException it falls through and returns 0.
    ''' </summary>
    Public Function GetFontHeight(ByVal font As Font) As Integer

        Try
            Return font.GetHeight(MyGraphics)
        Catch ex As ArgumentException

        End Try

    End Function

    ''' <summary>
    ''' Tries each named family in turn and returns the first one that is installed and has Regular,
    ''' Bold, Italic and Bold Italic. After that it takes any installed family that has all four.
    ''' Returns Nothing if none qualifies, so callers must check for it. The font is always Regular.
    ''' </summary>
    Public Function GetFullStyleSansSerifFont(ByVal size As Single) As Font

        'Courier New is also a good option, but it's slighty wider than Arial, so slightly ineffecient for this
        'process. Assumes the system should have Arial supported, but not always that a full style version exists,
        ' - rare so not worth checking.

        Dim fName As String = "Segoe UI"

        ' The name is checked first because IsFontFullStyle builds a FontFamily, and that throws
        ' ArgumentException for a name that is not installed.
        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        fName = "Arial"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        fName = "Microsoft Sans Serif"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        fName = "Verdana"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        fName = "Tahoma"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        fName = "Lucida Sans"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        fName = "Futura"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        fName = "Trebuchet MS"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size)
            End If
        End If

        For Each fam As FontFamily In FontFamily.Families
            If IsFontFullStyle(fam.Name) Then
                Return New Font(fam.Name, size)
            End If
        Next

        'If we made it to the end, you have a problem somewhere. It's in the Utiities Subroutine, near the 
        'beginning where all fonts on the system are checked to see if they are generic sans serif. - July Grade
        ' 5 Test has a special font like that which didn't work right here. If you want, disable that
        ' subroutine to test this.

        Return Nothing

    End Function

    ''' <summary>
    ''' Works the same way as the sans serif search, but applies the requested style. It can also
    ''' return Nothing.
    ''' </summary>
    Public Function GetFullStyleSerifFont(ByVal size As Single, style As FontStyle) As Font

        Dim fName As String = "Times New Roman"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size, style)
            End If
        End If

        fName = "Georgia"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size, style)
            End If
        End If

        fName = "Courier New"

        If FontNameExists(fName) Then
            If IsFontFullStyle(fName) Then
                Return New Font(fName, size, style)
            End If
        End If

        For Each fam As FontFamily In FontFamily.Families
            If IsFontFullStyle(fam.Name) Then
                Return New Font(fam.Name, size, style)
            End If
        Next

        'If we made it to the end, you have a problem somewhere. It's in the Utiities Subroutine, near the 
        'beginning where all fonts on the system are checked to see if they are generic sans serif.

        Return Nothing

    End Function

    ''' <summary>
    ''' A missing name gives a full style sans serif font at this size, and the requested style is
    ''' dropped. An installed family without all four styles keeps its name, but its style may be
    ''' swapped. Can return Nothing through the sans serif fallback.
    ''' </summary>
    Public Function GetSafeFont(name As String, size As Single, style As FontStyle) As Font

        Try

            If FontNameExists(name) Then

                If IsFontFullStyle(name) Then

                    Return New Font(name, size, style)

                Else

                    Return GetFontWithSafeStyle(name, size, style)

                End If

            Else

                Return GetFullStyleSansSerifFont(size)

            End If

        Catch ex As ArgumentException

            Return GetFullStyleSansSerifFont(size)

        End Try

    End Function

    ''' <summary>
    ''' Exact match on the family name, scanning every installed family on each call.
    ''' </summary>
    Public Function FontNameExists(ByVal fontName As String) As Boolean

        For Each fam As FontFamily In FontFamily.Families
            If fam.Name = fontName Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' True only if both Italic and Bold Italic exist. Throws ArgumentException for a name that is
    ''' not installed.
    ''' </summary>
    Public Function FontHasItalic(ByVal fontName As String) As Boolean

        Using fam As New FontFamily(fontName)
        Dim CouldItalic As Boolean
        Dim CouldBoldItalic As Boolean

        If fam.IsStyleAvailable(FontStyle.Italic) Then
            CouldItalic = True
        End If

        If fam.IsStyleAvailable(FontStyle.Italic Or FontStyle.Bold) Then
            CouldBoldItalic = True
        End If

        If CouldItalic And CouldBoldItalic Then Return True Else Return False
        End Using

    End Function

    ''' <summary>
    ''' True only if all four styles exist. Throws ArgumentException for a name that is not
    ''' installed, so check FontNameExists first.
    ''' </summary>
    Public Function IsFontFullStyle(ByVal fontName As String) As Boolean

        Using fam As New FontFamily(fontName)
        Dim CouldBold As Boolean
        Dim CouldItalic As Boolean
        Dim CouldRegular As Boolean
        Dim CouldBoldItalic As Boolean

        If fam.IsStyleAvailable(FontStyle.Regular) Then
            CouldRegular = True
        End If

        If fam.IsStyleAvailable(FontStyle.Bold) Then
            CouldBold = True
        End If

        If fam.IsStyleAvailable(FontStyle.Italic) Then
            CouldItalic = True
        End If

        If fam.IsStyleAvailable(FontStyle.Italic Or FontStyle.Bold) Then
            CouldBoldItalic = True
        End If

        If CouldRegular And CouldBold And CouldItalic And CouldBoldItalic Then Return True Else Return False
        End Using

    End Function

    ''' <summary>
    ''' Format is Name|Size[|Bold][|Italic], with the size written in invariant culture. For
    ''' example, Arial 10.5 bold italic gives "Arial|10.5|Bold|Italic". Underline and strikeout are
    ''' not saved. Nothing gives an empty string.
    ''' </summary>
    Public Function GetStringFromFont(objFont As Font) As String

        Dim fontString As String = String.Empty

        If objFont IsNot Nothing Then

            fontString = objFont.Name.ToString

            fontString += "|" & objFont.Size.ToString(System.Globalization.CultureInfo.InvariantCulture)

            If objFont.Bold = True Then
                fontString += "|Bold"
            End If

            If objFont.Italic = True Then
                fontString += "|Italic"
            End If

        End If

        Return fontString

    End Function

    ''' <summary>
    ''' Reads the GetStringFromFont format. Bad values are replaced, never rejected: empty text
    ''' gives a generic 10 pt font, an empty name gives the generic sans serif, and an unreadable
    ''' size gives 12.
    ''' </summary>
    Public Function GetFontFromString(strFont As String) As Font

        If strFont.Trim = String.Empty Then

            Return GetGenericFont(10)

        Else

            Dim fontName As String = String.Empty
            Dim fontSize As Single = 0.0F
            Dim styleValue As FontStyle

            Dim words() As String

            words = strFont.Split(CChar("|"))

            fontName = words(0)

            If fontName = String.Empty Then
                fontName = FontFamily.GenericSansSerif.Name
            End If

            If words.Length < 2 OrElse Not Single.TryParse(words(1), Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, fontSize) Then
                fontSize = 12.0F
            End If

            ' Sizes below 3 become 9, not 3; sizes above 145 are capped at 145. For example,
            ' "Arial|2" gives 9 pt.
            If fontSize < 3.0F Then
                fontSize = 9
            End If

            If fontSize > 145.0F Then
                fontSize = 145
            End If

            If words.Length > 2 Then

                If words(2) = "Bold" Then
                    styleValue = FontStyle.Bold
                End If

                If words(2) = "Italic" Then
                    styleValue = FontStyle.Italic
                End If

            End If

            ' The fourth field adds to the third using Bold = 1 and Italic = 2. So "Bold|Italic"
            ' and "Italic|Bold" both give 3, which is Bold Or Italic.
            If words.Length > 3 Then

                If words(3) = "Bold" Then
                    styleValue += 1
                End If

                If words(3) = "Italic" Then
                    styleValue += 2
                End If

            End If

            Dim newFont As Font

            ' This fallback is 12 pt whatever size was asked for.
            Try
                newFont = GetFontWithSafeStyle(fontName, fontSize, styleValue)
                Return newFont

            Catch ex As ArgumentException

                newFont = FontUtilities.GetGenericFont(12.0F)
                Return newFont

            End Try

        End If

    End Function

    ''' <summary>
    ''' Strict reader of comma separated text such as "Arial, 10, Bold". Unlike GetFontFromString,
    ''' any bad part gives Nothing instead of a substitute. "Regular" is accepted only as the third
    ''' part.
    ''' </summary>
    Public Function GetFontFromPropertyString(strFont As String) As Font

        If strFont.Trim = String.Empty Then

            'Font names don't get converted to string intentionally, because it gets too complicated to monitor
            'in the properties window.

            'GetGenericFont(10) selects sans serif "Microsoft Sans Serif" - not available on Macintosh computers

            Return Nothing

        Else

            Dim fontFrom As Font
            Dim fontName As String = String.Empty
            Dim fontSize As Single = 0.0F
            Dim styleValue As FontStyle

            Dim words() As String

            words = strFont.Split(CChar(","))

            fontName = words(0).Trim

            If fontName = String.Empty Then
                Return Nothing
            End If

            If words.Length < 2 OrElse Not Single.TryParse(words(1).Trim, Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, fontSize) Then
                Return Nothing
            End If

            If fontSize < 3.0F Then
                Return Nothing
            End If

            If fontSize > 145.0F Then
                Return Nothing
            End If

            If words.Length > 2 Then

                If words(2).Trim = "Bold" Then
                    styleValue = FontStyle.Bold
                ElseIf words(2).Trim = "Italic" Then
                    styleValue = FontStyle.Italic
                ElseIf words(2).Trim = "Regular" Then
                    styleValue = FontStyle.Regular
                Else
                    Return Nothing
                End If

            End If

            If words.Length > 3 Then

                If words(3).Trim = "Bold" Then
                    styleValue += 1
                ElseIf words(3).Trim = "Italic" Then
                    styleValue += 2
                Else
                    Return Nothing
                End If

            End If

            Try
                fontFrom = GetFontWithSafeStyle(fontName, fontSize, styleValue)
                Return fontFrom

            Catch ex As ArgumentException
                Return Nothing
            End Try

        End If

    End Function

    ''' <summary>
    ''' If the family lacks the requested style, the first available of Regular, Bold, Italic and
    ''' Bold Italic is used. If the family lacks all of them, the style stays Regular. An
    ''' uninstalled name throws ArgumentException from New FontFamily to the caller.
    ''' </summary>
    Public Function GetFontWithSafeStyle(ByVal fontName As String, ByVal size As Single, style As FontStyle) As Font

        Dim fam As FontFamily = Nothing
        Dim testFont As Font = Nothing

        Try

            'Try GULLIVER font with no style - causes crash because it doesn't have normal style - July Math Grade 5
            'Styles give the error message "font must have one of the following styles"

            Dim newStyle As System.Drawing.FontStyle
            Dim setStyle As Boolean

            fam = New FontFamily(fontName)

            If fam.IsStyleAvailable(style) Then

                newStyle = style

            Else

                If fam.IsStyleAvailable(FontStyle.Regular) Then
                    newStyle = FontStyle.Regular
                    setStyle = True
                End If

                If setStyle = False Then
                    If fam.IsStyleAvailable(FontStyle.Bold) Then
                        newStyle = FontStyle.Bold
                        setStyle = True
                    End If
                End If

                If setStyle = False Then
                    If fam.IsStyleAvailable(FontStyle.Italic) Then
                        newStyle = FontStyle.Italic
                        setStyle = True
                    End If
                End If

                If setStyle = False Then
                    If fam.IsStyleAvailable(FontStyle.Italic Or FontStyle.Bold) Then
                        newStyle = FontStyle.Italic Or FontStyle.Bold
                    End If
                End If

            End If

            Try
                testFont = New Font(fontName, size, newStyle)
            Catch ex As ArgumentException
                ' A failed construction falls back to the generic sans serif at the requested
                ' size.
                testFont = GetGenericFont(size)
            End Try

            ' A clone is returned because Finally disposes testFont. Returning testFont itself
            ' would hand back a disposed font.
            Return CType(testFont.Clone, Font)

        Finally

            fam?.Dispose()
            testFont?.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' The Font constructor throws ArgumentException for sizes such as 0 or negative. In that case
    ''' 10 pt is used.
    ''' </summary>
    Public Function GetGenericFont(ByVal size As Single) As Font

        'Generic fonts are always supported on the system - 
        'Microsoft Sans Serif / Lucida Grande is a generic font

        Try
            Dim newFont As New Font(FontFamily.GenericSansSerif, size, FontStyle.Regular)
            Return newFont
        Catch ex As ArgumentException
            Dim newFont As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)
            Return newFont
        End Try

    End Function

    Public Function GetTextStyleColor() As Color

        ' Assumes the current renderer is an Office2007Renderer; any other renderer makes CType
        ' throw InvalidCastException.
        Dim t = CType(GlobalManager.Renderer, Office2007Renderer).ColorTable
        Return t.CheckBoxItem.Default.Text

    End Function

    ''' <summary>
    ''' Nothing gives Arial 12 Regular, or a substitute through GetSafeFont. If Clone fails, the
    ''' font is rebuilt from its name, size and style, with size 0 read as 12.
    ''' </summary>
    Public Function GetFontClone(ByVal originalFont As Font) As Font

        If originalFont Is Nothing Then
            Return FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)
        End If

        Dim clonedFont As Font = Nothing

        Try
            Return CType(originalFont.Clone, Font)

        Catch ex As ArgumentException

            'If the original doesn't work, do the best you can:

            Dim originalSize As Single

            If originalFont.Size = 0.0F Then
                originalSize = 12
            Else
                originalSize = originalFont.Size
            End If

            'Build a new font from the properties we can get, with the correct name and style

            clonedFont = New Font(originalFont.Name, originalSize, originalFont.Style)

            'This is the best we can do.

            ' - Update: May 2010 - Dialog boxes generate a scaling error (dialog scaled too much - screwed up)
            ' during auto scaling when they display font names in dialog that are something like GHATSBY SMALL
            ' CAPS - a special font in my fonts folder - Is this is a Math Prologos issue? Or an issue created by
            ' new font manager capabilities in Windows 10? Or an issue with .NET 4.6. Just an issue?

            Return CType(clonedFont.Clone, Font)

        Finally

            ' Only the rebuilt font from the catch path is disposed here; the caller receives its
            ' clone.
            clonedFont?.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Compares family, size and style only, ignoring unit and character set. Sizes must match
    ''' exactly. Both arguments must be non-Nothing.
    ''' </summary>
    Public Function IsFontEqual(ByVal firstFont As Font, ByVal secondFont As Font) As Boolean

        Dim fontEqual As Boolean

        fontEqual = firstFont.FontFamily.Equals(secondFont.FontFamily)

        If Not fontEqual Then
            Return False
        End If

        fontEqual = firstFont.Size = secondFont.Size

        If Not fontEqual Then
            Return False
        End If

        fontEqual = firstFont.Style = secondFont.Style

        If Not fontEqual Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns the ascent in pixels: the pixel height times cell ascent over line spacing, both
    ''' taken in design units. For example, a height of 20, line spacing of 2000 and cell ascent of
    ''' 1600 give 16. A font of Nothing returns 0.
    ''' </summary>
    Public Function GetFontAscentHeight(ByVal myFont As Font) As Integer

        'Got this code from KB918257 - Changing line spacing in an rich text box control in Visual Basic .Net

        If myFont Is Nothing Then Return Nothing

        ' Calculate the size of the em including ascent and descent.
        Dim fEmHeight As Single = myFont.GetHeight(MyGraphics)

        ' Calculate the distance between lines.
        Dim iSize As Integer = myFont.FontFamily.GetLineSpacing(myFont.Style)

        ' Calculate the cell ascent.
        Dim iCell As Integer = myFont.FontFamily.GetCellAscent(myFont.Style)

        ' Calculate the ascent size in em units.
        'This is the new correct line height value which should be sent to FontHeight

        Dim ascent As Single = ((fEmHeight / iSize * iCell))

        ' The Single is rounded to Integer on return.
        Return ascent

    End Function

End Module
