' Models grid cells and labelled shape lines for a zoomable drawing surface. An AreaCell keeps its
' position and size in unscaled units, plus fill and border colours. Draw multiplies these by the
' zoom factor, subtracts the scroll offsets, fills the interior and, for visible cells, calls
' DrawBorder to stroke the four edges. Brushes and pens are created on each call and disposed
' before returning. ShapeLine pairs a key with an XLine and an XFractionLabel and clones both when
' it is cloned.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio7.Components

Namespace Geometry
Public Class AreaCell
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' When False, Draw paints the interior white and skips the border.
    ''' </summary>
    Public Property Visible As Boolean
    ''' <summary>
    ''' Only matters when CellColor equals white; Draw then paints the interior WhiteSmoke instead.
    ''' </summary>
    Public Property Enclosed As Boolean
    Public Property ColumnIndex As Integer
    Public Property RowIndex As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    ''' <summary>
    ''' Left, Top, Width and Height are in unscaled units; drawing multiplies them by zoom and then
    ''' subtracts the offset.
    ''' </summary>
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property CellColor As Color = Color.White
    Public Property BorderColor As Color = Color.Black

    Public Sub SetLocationLeft(left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(top As Integer)
        Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        Me.Left += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' Only stores the colours; nothing changes on screen until Draw runs again.
    ''' </summary>
    Public Sub Refresh(cellColor As Color, borderColor As Color)
        Me.CellColor = cellColor
        Me.BorderColor = borderColor
    End Sub

    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                           myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If (graphics Is Nothing) Then
            Throw New ArgumentNullException("graphics")
        End If
        If (myStringFormat Is Nothing) Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim greySolidBrush As New SolidBrush(Color.WhiteSmoke)
        Dim cellSolidBrush As New SolidBrush(Me.CellColor)
        Dim whiteSolidBrush As New SolidBrush(Color.White)
        Dim rectangleFOut As RectangleF
        Dim left, top, width, height As Single

        ' Example: Left 10, zoom 2, offsetLeft 5 gives a screen x of 15.
        left = (CSng(Me.Left * zoom)) - offsetLeft
        top = (CSng(Me.Top * zoom)) - offsetTop
        width = CSng(Me.Width * zoom)
        height = CSng(Me.Height * zoom)

        ' The one-unit inset keeps the fill inside the border line. For example, x 0 and width 20
        ' at zoom 1 give a fill from 1 to 20, ending where the right edge line is drawn.
        rectangleFOut = New RectangleF(left + 1, top + 1, width - 1, height - 1)
        ' The fills run in order, so the grey overlay for an enclosed white cell is painted last
        ' and covers the white or cell colour.
        If Not Me.Visible Then graphics.FillRectangle(whiteSolidBrush, rectangleFOut)
        If Me.Visible Then graphics.FillRectangle(cellSolidBrush, rectangleFOut)
        If Me.Enclosed AndAlso Utilities.ColorsAreEqual(Me.CellColor, Color.White) Then graphics.FillRectangle(greySolidBrush, rectangleFOut)

        ' The border is stroked after the fill so the fill cannot paint over it.
        If Me.Visible Then DrawBorder(graphics, offsetLeft, offsetTop, zoom)

        greySolidBrush.Dispose()
        cellSolidBrush.Dispose()
        whiteSolidBrush.Dispose()
    End Sub

    Public Sub DrawBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
        If (graphics Is Nothing) Then
            Throw New ArgumentNullException("graphics")
        End If
        ' The pen thickness scales with zoom, for example 1.5 units at zoom 1.5.
        Dim penWidth As Single = 1 * zoom
        ' Zero, so every line runs exactly along the cell's outer edges.
        Dim gapToAccommodatePenWidth As Integer = 0
        Dim myPen As New Pen(Me.BorderColor, penWidth)
        Dim left1, left2, top1, top2 As Single
        ' Left edge: a fixed x, running from Top to Top plus Height.
        left1 = ((Me.Left + gapToAccommodatePenWidth) * zoom) - offsetLeft
        left2 = ((Me.Left + gapToAccommodatePenWidth) * zoom) - offsetLeft
        top1 = ((Me.Top + gapToAccommodatePenWidth) * zoom) - offsetTop
        top2 = ((Me.Top + Me.Height - gapToAccommodatePenWidth) * zoom) - offsetTop
        graphics.DrawLine(myPen, left1, top1, left2, top2)

        ' Right edge at Left plus Width.
        left1 = ((Me.Left + Me.Width - gapToAccommodatePenWidth) * zoom) - offsetLeft
        left2 = ((Me.Left + Me.Width - gapToAccommodatePenWidth) * zoom) - offsetLeft
        top1 = ((Me.Top + gapToAccommodatePenWidth) * zoom) - offsetTop
        top2 = ((Me.Top + Me.Height - gapToAccommodatePenWidth) * zoom) - offsetTop
        graphics.DrawLine(myPen, left1, top1, left2, top2)

        ' Top edge: a fixed y, running from Left to Left plus Width.
        left1 = ((Me.Left + gapToAccommodatePenWidth) * zoom) - offsetLeft
        left2 = ((Me.Left + Me.Width - gapToAccommodatePenWidth) * zoom) - offsetLeft
        top1 = ((Me.Top + gapToAccommodatePenWidth) * zoom) - offsetTop
        top2 = ((Me.Top + gapToAccommodatePenWidth) * zoom) - offsetTop
        graphics.DrawLine(myPen, left1, top1, left2, top2)

        ' Bottom edge at Top plus Height.
        left1 = ((Me.Left + gapToAccommodatePenWidth) * zoom) - offsetLeft
        left2 = ((Me.Left + Me.Width - gapToAccommodatePenWidth) * zoom) - offsetLeft
        top1 = ((Me.Top + Me.Height - gapToAccommodatePenWidth) * zoom) - offsetTop
        top2 = ((Me.Top + Me.Height - gapToAccommodatePenWidth) * zoom) - offsetTop
        graphics.DrawLine(myPen, left1, top1, left2, top2)

        myPen.Dispose()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As AreaCell

        ' MemberwiseClone copies every property and the disposedValue flag, so cloning a disposed
        ' cell yields a clone that is also marked disposed.
        copy = DirectCast(MemberwiseClone(), AreaCell)

        Return copy
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the flag is set; the cell holds no brushes or pens between calls, since Draw
        ' creates and disposes its own.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class

Public Class ShapeLine
    Implements ICloneable
    Public Property Key() As String = String.Empty
    ''' <summary>
    ''' Line and Label start as new instances, so Clone can call their Clone methods unless a caller
    ''' has set them to Nothing.
    ''' </summary>
    Public Property Line() As New XLine
    Public Property Label() As New XFractionLabel
    Public Property LabelVisible() As Boolean

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As ShapeLine

        ' At this point the copy still shares Line and Label with the original. The next two lines
        ' replace them with the results of their own Clone calls.
        copy = DirectCast(MemberwiseClone(), ShapeLine)
        copy.Line = DirectCast(Line.Clone(), XLine)
        copy.Label = DirectCast(Label.Clone(), XFractionLabel)

        Return copy
    End Function
End Class
End Namespace
