Imports System.Drawing.Printing

Namespace MyControls
''' <summary>
''' Prints the rows of a grid, one line a row with its cells side by side, under the file's name
''' as the heading, over as many pages as they need.
''' </summary>
Public Class PrintGrid
    Implements IDisposable

    Public ReadOnly Property PrintDocument1 As New PrintDocument
    Private ReadOnly m_grid As DataGridView
    Private ReadOnly m_title As String
    Private m_nextRow As Integer

    Public Sub New(grid As DataGridView, title As String)
        m_grid = grid
        m_title = title
        AddHandler PrintDocument1.BeginPrint, Sub(s, e) m_nextRow = 0
        AddHandler PrintDocument1.PrintPage, AddressOf PrintPageAsPicture
    End Sub

    ''' <summary>
    ''' Mono's printer graphics places DrawString's text in points while lines are in hundredths of
    ''' an inch, so each page is drawn as a picture at 300 dpi, as the worksheet's pages are, then printed.
    ''' </summary>
    Private Sub PrintPageAsPicture(sender As Object, e As PrintPageEventArgs)
        Using pageImage As New Bitmap(e.PageBounds.Width * 3, e.PageBounds.Height * 3), pageGraphics As Graphics = Graphics.FromImage(pageImage)
            pageGraphics.Clear(Color.White)
            pageGraphics.ScaleTransform(3.0F, 3.0F)
            Dim pageArgs As New PrintPageEventArgs(pageGraphics, e.MarginBounds, e.PageBounds, e.PageSettings)
            PrintPage(sender, pageArgs)
            e.HasMorePages = pageArgs.HasMorePages
            e.Graphics.DrawImage(pageImage, 0, 0, e.PageBounds.Width, e.PageBounds.Height)
        End Using
    End Sub

    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim bounds = e.MarginBounds
        Dim y As Single = bounds.Top
        Using titleFont As New Font(m_grid.Font.FontFamily, 12, FontStyle.Bold)
            e.Graphics.DrawString(m_title, titleFont, Brushes.Black, bounds.Left, y)
            y += titleFont.GetHeight(e.Graphics) * 2
        End Using
        Dim columns = m_grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        Dim totalWidth = Math.Max(1, columns.Sum(Function(c) c.Width))
        While m_nextRow < m_grid.Rows.Count
            Dim row = m_grid.Rows(m_nextRow)
            If row.IsNewRow Then
                m_nextRow += 1
                Continue While
            End If
            Dim texts = columns.Select(Function(c) Convert.ToString(row.Cells(c.Index).FormattedValue)).ToList()
            Dim widths = columns.Select(Function(c) CSng(bounds.Width * c.Width / totalWidth)).ToList()
            Dim rowHeight As Single = 0
            For i As Integer = 0 To columns.Count - 1
                rowHeight = Math.Max(rowHeight, e.Graphics.MeasureString(texts(i), m_grid.Font, CInt(widths(i))).Height)
            Next
            If y + rowHeight > bounds.Bottom AndAlso y > bounds.Top Then
                e.HasMorePages = True
                Exit Sub
            End If
            Dim x As Single = bounds.Left
            For i As Integer = 0 To columns.Count - 1
                e.Graphics.DrawString(texts(i), m_grid.Font, Brushes.Black, New RectangleF(x, y, widths(i), rowHeight))
                x += widths(i)
            Next
            y += rowHeight + 4
            m_nextRow += 1
        End While
        e.HasMorePages = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        PrintDocument1.Dispose()
    End Sub

End Class
End Namespace
