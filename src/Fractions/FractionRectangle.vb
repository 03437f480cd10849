Namespace Fractions
''' <summary>
''' A rectangle cut into Denominator equal parts, Numerator of them shaded. When the shading is the
''' answer it shows on the answer key only.
''' </summary>
Public Class FractionRectangle
    Implements ICloneable

    ''' <summary>
    ''' Number of equal parts, at least 1 once Create has run; Draw divides the width by it.
    ''' </summary>
    Private m_parts As Integer
    ''' <summary>
    ''' Number of shaded parts, kept between 0 and m_parts; the shading fills from the left.
    ''' </summary>
    Private m_shadedParts As Integer
    Private m_shadingIsAnswer As Boolean

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Color As Color = Color.Black
    Public Property ShadingColor As Color = Color.Silver

    ''' <summary>
    ''' Sizes the rectangle from the font: three font sizes high, each part two font sizes wide.
    ''' </summary>
    Public Sub Create(ByVal fraction As Fraction, ByVal shadingIsAnswer As Boolean, ByVal shadingColor As Color, ByVal fontSize As Single)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        ' A whole number's denominator of 0 gives one part. A numerator above the denominator
        ' shades every part, so 5/4 shades 4 of 4.
        m_parts = CInt(Math.Max(1, fraction.Denominator))
        m_shadedParts = CInt(Math.Min(m_parts, Math.Max(0, fraction.Numerator)))
        m_shadingIsAnswer = shadingIsAnswer
        Me.ShadingColor = shadingColor
        ' Example: font size 10 gives parts 20 wide and a height of 30, and 4 parts give a width
        ' of 80. Below font size 4, the minimums of 6 and 12 apply.
        Dim partWidth As Integer = CInt(Math.Max(6, fontSize * 2))
        Height = CInt(Math.Max(12, fontSize * 3))
        Width = partWidth * m_parts
    End Sub

    Public Sub SetKeyColor(ByVal keyColor As Color)
        ' Only shading that is the answer takes the key color; shading that is given keeps its own
        ' color.
        If m_shadingIsAnswer Then ShadingColor = keyColor
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        ' Position and size are scaled by zoom, and the offsets are subtracted after scaling.
        Dim x As Single = Left * zoom - offsetLeft
        Dim y As Single = Top * zoom - offsetTop
        Dim partWidth As Single = CSng(Width) / m_parts * zoom
        Dim h As Single = Height * zoom
        ' Answer shading appears only when the key is drawn, while shading that is part of the
        ' question always appears. The fill is drawn before the outline so the lines stay on top.
        If drawKey OrElse Not m_shadingIsAnswer Then
            Using brush As New SolidBrush(ShadingColor)
                graphics.FillRectangle(brush, x, y, partWidth * m_shadedParts, h)
            End Using
        End If
        ' The pen is at least one unit wide and grows with zoom.
        Using pen As New Pen(Color, Math.Max(1.0F, zoom))
            graphics.DrawRectangle(pen, x, y, Width * zoom, h)
            ' Draws parts - 1 inner dividing lines, so a single part gets none.
            For i As Integer = 1 To m_parts - 1
                graphics.DrawLine(pen, x + partWidth * i, y, x + partWidth * i, y + h)
            Next
        End Using
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Every field is a value (integers, Booleans, Color structures), so the copy is
        ' independent of the original.
        Return Me.MemberwiseClone
    End Function

End Class
End Namespace
