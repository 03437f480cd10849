' Holds one piece of text for an expression display, with its font, colour, position and measured
' size. Refresh sets the font and colour and measures the text through StringUtilities. Draw turns
' the unscaled Left, Top, Width and Height into screen values with the zoom and offsets, then
' draws the text. Draw reads Me.Font.Name, so Refresh (or setting Font directly) must happen
' before Draw, or a null Font throws.
Namespace AdvancedOps
Public Class DisplayComponent
    Implements ICloneable

    Public Property DisplayType() As AdvancedOpsComponentTypeEnumeration

    Public Property IsOperator() As Boolean
    Public Property IsMultiplicationDotOperator() As Boolean
    Public Property IsHiddenOperator() As Boolean
    Public Property Symbol() As Boolean
    ''' <summary>
    ''' Value is the text that is both measured and drawn.
    ''' </summary>
    Public Property Value() As String = String.Empty
    Public Property DisplayValue() As String = String.Empty
    Public Property Font() As Font
    Public Property Color() As Color
    ''' <summary>
    ''' Width and Height are unscaled and filled in only by Refresh. Left and Top are also unscaled
    ''' and set by the caller, and Draw multiplies all four by zoom.
    ''' </summary>
    Public Property Width() As Decimal
    Public Property Height() As Decimal
    Public Property Left() As Decimal
    Public Property Top() As Decimal
    Public Property Group() As Integer
    Public Property Level() As Integer

    Public Sub New()

    End Sub

    Public Sub New(ByVal type As AdvancedOpsComponentTypeEnumeration, ByVal value As String)
        Me.DisplayType = type
        Me.Value = value
    End Sub

    ''' <summary>
    ''' Call this whenever the font changes, so that Width and Height match the text as it will be
    ''' drawn.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)
        Me.Font = font
        Me.Color = color
        Me.CalculateDimensions()
    End Sub

    Private Sub CalculateDimensions()
        Me.Width = StringUtilities.GetNonBufferedStringWidthAsDecimal(Me.Value, Me.Font)
        Me.Height = StringUtilities.GetSingleLineStringHeight(Me.Value, Me.Font)
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim myBrush As New SolidBrush(Me.Color)
        ' The font size is scaled by zoom. The new font, the brush and the format clone are
        ' created for each call and disposed at the end.
        Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        Dim myScaledRectF As RectangleF
        ' For example, with Left 10, zoom 2 and offsetLeft 5, the text is drawn at x = 10*2-5 =
        ' 15.
        Dim myScaledLeft As Single = (CSng(Me.Left) * zoom) - offsetLeft
        Dim myScaledTop As Single = (CSng(Me.Top) * zoom) - offsetTop
        Dim myScaledWidth As Single = CSng(Me.Width) * zoom
        Dim myScaledHeight As Single = CSng(Me.Height) * zoom
        myScaledRectF = New RectangleF(myScaledLeft, myScaledTop, myScaledWidth, myScaledHeight)
        ' The format is cloned so that changing its alignment here leaves the caller's
        ' StringFormat untouched.
        Dim myDisplayStringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
        myDisplayStringFormat.LineAlignment = StringAlignment.Near

        ' Hidden operators are centred inside their measured box. All other components are drawn
        ' at the top-left point, and their Width and Height are ignored here.
        If Me.IsHiddenOperator Then
            myDisplayStringFormat.Alignment = StringAlignment.Center
            graphics.DrawString(Me.Value, myFont, myBrush, myScaledRectF, myDisplayStringFormat)
        Else
            myDisplayStringFormat.Alignment = StringAlignment.Near
            graphics.DrawString(Me.Value, myFont, myBrush, myScaledLeft, myScaledTop, myDisplayStringFormat)
        End If

        myBrush.Dispose()
        myFont.Dispose()
        myDisplayStringFormat.Dispose()
    End Sub

    ''' <summary>
    ''' This is a shallow copy. The clone shares the same Font object, while Color, being a
    ''' structure, is copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Class
End Namespace
