' Represents one piece of drawable text with its font, color, size and position. Refresh must run
' before Draw: it stores the font and color and measures Value into Width and Height, and Draw
' reads Font. Draw scales the position and font size by zoom, subtracts the scroll offsets and
' paints Value at the resulting point. Clone makes a shallow copy, so the copy shares the same
' Font object.
Namespace General
Public Class Component
    Implements ICloneable

    Public Property ComponentType As Enumerations.ComponentTypeEnumeration

    Public Property Symbol As Boolean 'set true to indicate that "Font is "SymbolFontMap"

    Private _value As String = String.Empty
    Public Property Value As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' Refresh and Draw measure and paint only Value, never DisplayValue.
    ''' </summary>
    Private _displayValue As String = String.Empty
    Public Property DisplayValue As String
        Get
            Return _displayValue
        End Get
        Set(ByVal value As String)
            _displayValue = value
        End Set
    End Property

    Public Property Font As Font

    Public Property Color As Color

    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

    Public Sub New()

    End Sub

    Public Sub New(ByVal [type] As Enumerations.ComponentTypeEnumeration, ByVal value As String)
        Me.ComponentType = [type]
        Me.Value = value
    End Sub

    Public Sub Refresh(ByVal font As Font, ByVal color As Color)
        Me.Font = font
        Me.Color = color

        ' Width is measured first because the height measurement uses twice that width as its
        ' layout width.
        Me.Width = GetStringWidthExact(Me.Value, Me.Font)
        Me.Height = GetStringHeight(Me.Value, Me.Font, Me.Width * 2)
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim CurrentBrush As New SolidBrush(Me.Color)
        ' The font size is scaled by zoom, so a 10 pt font at zoom 1.5 is drawn at 15 pt. This
        ' temporary font is disposed at the end.
        Dim AdjustedFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        Dim Rect As RectangleF
        ' Working on a copy lets the alignment be forced to Near without changing the caller's
        ' shared format.
        Dim CurrentStringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)


        ' The position is scaled first and then shifted. For example, Left 100 at zoom 2 with
        ' offsetLeft 50 gives 150.
        Dim AdjustedLeft As Single = (Me.Left * zoom) - offsetLeft
        Dim AdjustedTop As Single = (Me.Top * zoom) - offsetTop
        Dim AdjustedWidth As Single = Me.Width * zoom
        Dim AdjustedHeight As Single = Me.Height * zoom

        Rect = New RectangleF(AdjustedLeft, AdjustedTop, AdjustedWidth, AdjustedHeight)

        CurrentStringFormat.Alignment = StringAlignment.Near
        CurrentStringFormat.LineAlignment = StringAlignment.Near

        ' Drawing at a point, not in a rectangle, means the text is neither wrapped nor clipped to
        ' the scaled Width and Height.
        graphics.DrawString(Me.Value, AdjustedFont, CurrentBrush, AdjustedLeft, AdjustedTop, CurrentStringFormat)

        ' Only the brush, font and format copy created here are disposed. The caller's graphics
        ' and format stay usable.
        CurrentBrush.Dispose()
        AdjustedFont.Dispose()
        CurrentStringFormat.Dispose()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

End Class
End Namespace
