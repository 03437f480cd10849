Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' The two-column table of an input/output exercise: a header row ("In", "Out") filled with the
''' header colour, then one row per value. Hidden cells are blank on the worksheet and show their
''' value in the key colour on the answer key; with table completion off nothing is hidden.
''' </summary>
Public Class InputOutputTable
    Implements ICloneable

    ''' <summary>
    ''' This padding goes above and below the tallest label in each cell, so a 20-unit label gives
    ''' 28-unit rows.
    ''' </summary>
    Private Const CellPadding As Integer = 4

    ''' <summary>
    ''' Labels come in pairs, input then output: index Mod 2 is the column and index \ 2 the row,
    ''' with the header pair as row 0.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _values As New TCollection(Of InputOutputValue)
    Private _headerColor As Color = Color.LightGray

    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer

    ''' <summary>
    ''' Only empties the table; ApplyItems fills the labels again.
    ''' </summary>
    Public Sub Build()
        _labels.Clear()
        _lines.Clear()
    End Sub

    Public Sub ApplyItems(ByVal values As TCollection(Of InputOutputValue))
        ' The collection is kept by reference, not copied.
        _values = values
        _labels.Clear()
        _labels.Add(New XLabel With {.Text = "In", .Alignment = StringAlignment.Center}, "header")
        _labels.Add(New XLabel With {.Text = "Out", .Alignment = StringAlignment.Center}, "header")
        For Each value As InputOutputValue In values
            ' Hidden values become answer labels, which are blank on the worksheet and shown on
            ' the key.
            _labels.Add(New XLabel With {.Text = value.Input.ToString(Globalization.CultureInfo.CurrentCulture), .Alignment = StringAlignment.Center, .IsAnswer = value.InputHidden}, "cell")
            _labels.Add(New XLabel With {.Text = value.Output.ToString(Globalization.CultureInfo.CurrentCulture), .Alignment = StringAlignment.Center, .IsAnswer = value.OutputHidden}, "cell")
        Next
    End Sub

    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal tableCompletion As Boolean, ByVal tableWidth As Integer, ByVal headerColor As Color)
        _headerColor = headerColor
        Dim cellHeight As Integer
        For Each label As XLabel In _labels
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            ' This only clears the flag, so after completion is turned back on, the hidden cells
            ' return only through ApplyItems.
            If label.Key = "cell" AndAlso Not tableCompletion Then label.IsAnswer = False
            label.CalculateDimensions()
            cellHeight = Math.Max(cellHeight, label.Height + CellPadding * 2)
        Next
        ' Each column gets half the table width, rounded down and at least 1: a width of 121 gives
        ' 60-unit columns and a 120-unit table.
        Dim columnWidth As Integer = Math.Max(tableWidth \ 2, 1)
        For Each label As XLabel In _labels
            label.Width = columnWidth
            label.Height = cellHeight
        Next
        Width = columnWidth * 2
        ' There is one row per label pair, header included: 5 values make 12 labels, which is 6
        ' rows or 168 units at 28 each.
        Height = cellHeight * (_labels.Count \ 2)

        _lines.Clear()
        ' There are Count \ 2 + 1 horizontal lines, one above each row and one under the last,
        ' plus three vertical lines for the left edge, the middle and the right edge.
        For row As Integer = 0 To _labels.Count \ 2
            _lines.Add(New XLine With {.Color = color}, "row")
        Next
        For column As Integer = 0 To 2
            _lines.Add(New XLine With {.Color = color}, "column")
        Next
        ' Lines are positioned by their order in _lines, so they must be rebuilt before this step;
        ' the table keeps its current Left and Top.
        SetLocationLeftNoSpacing(Left)
        SetLocationTop(Top)
    End Sub

    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each label As XLabel In _labels
            label.KeyColor = keyColor
        Next
    End Sub

    Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each label As XLabel In _labels
            If label.IsAnswer Then label.AnswerLineOptions = answerLineOptions
        Next
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
        SetLocationLeftNoSpacing(left)
    End Sub

    Public Sub SetLocationLeftNoSpacing(ByVal left As Integer)
        Me.Left = left
        For i As Integer = 0 To _labels.Count - 1
            _labels(i).Left = left + (i Mod 2) * _labels(i).Width
        Next
        Dim column As Integer
        For Each line As XLine In _lines
            If line.Key = "row" Then
                line.X1 = left
                line.X2 = left + Width
            Else
                ' Successive column lines fall at left, left + Width \ 2 and left + Width.
                line.X1 = left + column * (Width \ 2)
                line.X2 = line.X1
                column += 1
            End If
        Next
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        For i As Integer = 0 To _labels.Count - 1
            _labels(i).Top = top + (i \ 2) * _labels(i).Height
        Next
        Dim row As Integer
        ' Row lines are spaced by the first label's height, which Refresh made the same for every
        ' label.
        Dim rowHeight As Integer = If(_labels.Count > 0, _labels(0).Height, 0)
        For Each line As XLine In _lines
            If line.Key = "row" Then
                line.Y1 = top + row * rowHeight
                line.Y2 = line.Y1
                row += 1
            Else
                line.Y1 = top
                line.Y2 = top + Height
            End If
        Next
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        SetLocationLeftNoSpacing(Left + leftAdjustment)
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        SetLocationTop(Top + topAdjustment)
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If _labels.Count > 0 Then
            Using brush As New SolidBrush(_headerColor)
                ' The header fill is drawn first so that the labels and lines sit on top of it,
                ' and its height is the header row's height.
                graphics.FillRectangle(brush, Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, _labels(0).Height * zoom)
            End Using
        End If
        For Each label As XLabel In _labels
            ' Answer labels are left out of the worksheet and drawn only for the key.
            If Not label.IsAnswer OrElse drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
        For Each line As XLine In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As InputOutputTable = DirectCast(MemberwiseClone(), InputOutputTable)
        ' Labels and lines are cloned so the copy can be laid out on its own, while _values stays
        ' shared with the source.
        copy._labels = DirectCast(_labels.Clone, XLabelCollection)
        copy._lines = DirectCast(_lines.Clone, XLineCollection)
        Return copy
    End Function

End Class
