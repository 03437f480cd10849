Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' A basic addition with pictures: a row of Addend 1 pictures and a row of Addend 2 pictures
''' above the sum, ten to a row.
''' </summary>
Public Class PictorialAdditionExercise
    Inherits BasicAdditionExercise

    ''' <summary>
    ''' Pictures wrap after ten to a row, so an addend of 23 is drawn as rows of 10, 10 and 3.
    ''' </summary>
    Private Const PicturesPerRow As Integer = 10
    ''' <summary>
    ''' Space left between neighbouring pictures and between rows, in the same units as PictureSize.
    ''' </summary>
    Private Const PictureGap As Integer = 2

    Public Property Picture As Image
    Public Property PictureSize As Integer = 16

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Rounds up to whole rows and treats negative counts as 0: 23 gives Ceiling(2.3) = 3 rows, 10
    ''' gives 1 and 0 gives none.
    ''' </summary>
    Private Function RowsOf(ByVal count As Decimal) As Integer
        Return CInt(Math.Ceiling(Math.Max(count, 0) / PicturesPerRow))
    End Function

    Private ReadOnly Property PicturesHeight As Integer
        Get
            ' Both picture blocks together, plus two extra gaps: addends 23 and 5 with the default
            ' size 16 give (3 + 1) rows * 18 + 4 = 76.
            Dim rows As Integer = RowsOf(NumberGroup.Numbers(0).DecimalValue) + RowsOf(NumberGroup.Numbers(1).DecimalValue)
            Return rows * (PictureSize + PictureGap) + PictureGap * 2
        End Get
    End Property

    Public Overrides Sub CalculateDimensions()
        MyBase.CalculateDimensions()
        ' Only the larger addend matters, capped at one full row: addends 7 and 3 at size 16 need
        ' 7 * 18 = 126, and any addend of ten or more needs 180.
        Dim picturesWidth As Integer = Math.Min(PicturesPerRow, CInt(Math.Max(NumberGroup.Numbers(0).DecimalValue, NumberGroup.Numbers(1).DecimalValue))) * (PictureSize + PictureGap)
        ' The base layout is only ever widened here, never narrowed, so a wide sum still sets the
        ' width.
        If picturesWidth > InnerWidth Then
            InnerWidth = picturesWidth
            OuterWidth = picturesWidth + ExerciseNumberingAreaWidth
        End If
        ' Added after the base sizes are known so the picture band sits on top of the normal
        ' exercise height.
        InnerHeight += PicturesHeight
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        ' The base exercise is pushed down by the picture band; Top and the exercise number are
        ' then set back to the given top, so the pictures fill the space between.
        MyBase.SetLocationTop(top + PicturesHeight)
        Me.Top = top
        ExerciseNumber.Top = top
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Without an image only the base exercise is drawn.
        If Picture Is Nothing Then Exit Sub
        Dim rowTop As Integer = Top
        For Each number As Number In NumberGroup.Numbers
            ' Negative values draw nothing; CInt rounds a fractional value to the nearest whole
            ' number.
            Dim count As Integer = CInt(Math.Max(number.DecimalValue, 0))
            For i As Integer = 0 To count - 1
                ' Column is i Mod 10 and row is i \ 10: with size 16, picture 13 sits in column 3,
                ' row 1, that is 54 across and 18 down from the block's corner.
                Dim x As Integer = Left + ExerciseNumberingAreaWidth + (i Mod PicturesPerRow) * (PictureSize + PictureGap)
                Dim y As Integer = rowTop + (i \ PicturesPerRow) * (PictureSize + PictureGap)
                ' Layout coordinates are scaled by zoom before the offsets are subtracted, and the
                ' picture size is scaled the same way.
                graphics.DrawImage(Picture, x * zoom - offsetLeft, y * zoom - offsetTop, PictureSize * zoom, PictureSize * zoom)
            Next
            ' The next addend starts below this one's rows, with one extra gap between the two
            ' blocks.
            rowTop += RowsOf(count) * (PictureSize + PictureGap) + PictureGap
        Next
    End Sub

End Class
