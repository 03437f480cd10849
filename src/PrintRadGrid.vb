' Prints the rows of a RadGridView as a table split across pages through PrintDocument1, scaling
' column widths to fit between the page margins. BeginPrint resets the state the pages share: the
' string format, total column width, page number, row position and new-page flag. The printing
' framework then calls PrintPage once per page until HasMorePages is False. Each PrintPage call
' rebuilds the column geometry, resumes at m_RowPosition, draws a title and header row when
' m_IsNewPage is set, and stops at the first row that would run past the bottom margin. DrawFooter
' stamps the date, page number and product name below the margin of every page, and Dispose
' releases the document, format and font.
Option Explicit On
Option Strict On

#Region " Imports "

Imports Telerik.WinControls
Imports Telerik.WinControls.Export
Imports Telerik.WinControls.UI
Imports System.ComponentModel.DesignerCategoryAttribute
Imports System.ComponentModel.Design
Imports System.Drawing.Printing
Imports System.Windows.Forms.Design

#End Region

Public Class PrintRadGrid
    Implements IDisposable


#Region " Class-Level Declarations "

    ''' <summary>
    ''' Exposed publicly; its BeginPrint and PrintPage events drive all of the drawing below.
    ''' </summary>
    Public WithEvents PrintDocument1 As New PrintDocument()
    Private m_dataGrid As RadGridView
    ''' <summary>
    ''' Only the file name part of this path is printed, as the page title.
    ''' </summary>
    Private m_filePath As String = String.Empty
    Private m_StringFormat As StringFormat
    ''' <summary>
    ''' Sum of the widths of every column except "columnIsFiltered", used as the divisor when
    ''' scaling columns to the printable width.
    ''' </summary>
    Private m_TotalWidth As Integer
    ''' <summary>
    ''' Index of the next grid row to print; it carries over between PrintPage calls so each page
    ''' resumes where the last one stopped.
    ''' </summary>
    Private m_RowPosition As Integer
    ''' <summary>
    ''' Set when the next row printed must be preceded by the title and header row.
    ''' </summary>
    Private m_IsNewPage As Boolean
    Private m_PageNumber As Integer
    Private m_gridFont As System.Drawing.Font = Nothing
    Private disposedValue As Boolean

#End Region


#Region " Constructor & Initialization "

    Public Sub New(ByVal myGrid As RadGridView, ByVal filePath As String)
        m_dataGrid = myGrid
        m_filePath = filePath
        ' Uses the grid font's name and style at a fixed 8.25 points, so printed text size does
        ' not follow the grid's own font size; this font is owned here and released in Dispose.
        m_gridFont = New System.Drawing.Font(m_dataGrid.Font.Name, 8.25!, m_dataGrid.Font.Style)
    End Sub


    ''' <summary>
    ''' Leaves the grid, path and font unset.
    ''' </summary>
    Public Sub New()

    End Sub


    Public Sub PrintDocument1_BeginPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' BeginPrint runs once per print job, so a format left from an earlier job is released
        ' before it is replaced.
        If m_StringFormat IsNot Nothing Then m_StringFormat.Dispose()
        m_StringFormat = New StringFormat()
        m_StringFormat.Alignment = StringAlignment.Near
        m_StringFormat.LineAlignment = StringAlignment.Near
        ' Text wider than its cell is cut off with an ellipsis instead of spilling into the next
        ' column.
        m_StringFormat.Trimming = StringTrimming.EllipsisCharacter

        m_TotalWidth = 0
        ' Hidden columns are counted too; only the column named "columnIsFiltered" is left out.
        For Each dgvGridColumn As GridViewDataColumn In m_dataGrid.Columns
            If dgvGridColumn.Name <> "columnIsFiltered" Then
                m_TotalWidth += dgvGridColumn.Width
            End If
        Next

        ' Resetting these lets the same instance print again from the first row and page 1.
        m_PageNumber = 1
        m_IsNewPage = True
        m_RowPosition = 0
    End Sub


    Private Sub PrintDocument1_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Counts rows drawn on the current page only; it restarts at zero on every PrintPage call,
        ' which the fit test below relies on.
        Dim iRowsPrinted As Integer
        Dim intCount As Integer
        Dim cellHeight As Integer
        Dim columnHeight As Integer
        Dim newWidth As Integer
        Dim arrColumnLefts As New ArrayList()
        Dim arrColumnWidths As New ArrayList()
        Dim arrColumnTypes As New ArrayList()
        ' Columns start 10 units left of the left margin, the same offset used for the title and
        ' footer.
        Dim lastLeft As Integer = e.MarginBounds.Left - 10
        Dim top As Integer = e.MarginBounds.Top

        'calculate the actual width according to the size setting
        For iColumn As Integer = 0 To m_dataGrid.Columns.Count - 1
            Try
                If m_dataGrid.Columns(iColumn).IsVisible Then
                    ' The expression reduces to the column width times the margin width divided by
                    ' m_TotalWidth, rounded down; for example a 100 wide column with a total of
                    ' 400 and a 600 wide margin area gets floor(100 * 600 / 400) = 150. Only
                    ' visible columns get an entry, so the three lists are indexed by visible
                    ' position, not grid column index.
                    newWidth = CShort(Math.Floor(CDbl(m_dataGrid.Columns(iColumn).Width) / CDbl(m_TotalWidth) * m_TotalWidth * (CDbl(e.MarginBounds.Width) / CDbl(m_TotalWidth))))
                    arrColumnLefts.Add(lastLeft)
                    arrColumnWidths.Add(newWidth)
                    arrColumnTypes.Add(DirectCast(m_dataGrid.Columns(iColumn), Object).[GetType]())
                    lastLeft += newWidth
                End If
            Catch nre As NullReferenceException

            End Try

        Next

        Dim strColumnToPrint As [String] = [String].Empty

        'Loop through the current Rows, starting at the m_Row we are at currently
        While m_RowPosition < m_dataGrid.Rows.Count
            Try
                Dim row As GridViewRowInfo = m_dataGrid.Rows(m_RowPosition)

                If row Is Nothing = True Then
                    Continue While
                End If

                cellHeight = 0

                ' Rows are never shorter than one line of text plus 4 units of padding, even when
                ' every cell is empty.
                Dim minHeight As Integer = StringUtilities.GetSingleLineStringHeight("M", m_gridFont) + 4

                'Find the height of the text in this row
                Dim iVisible As Integer = -1
                ' iVisible is raised for each visible cell before the null test, so it keeps
                ' matching the visible position and picks the right scaled width even when earlier
                ' cells are empty.
                For iColumn As Integer = 0 To row.Cells.Count - 1
                    If row.Cells(iColumn).ColumnInfo.IsVisible Then iVisible += 1
                    If row.Cells(iColumn).Value Is Nothing = False Then
                        If row.Cells(iColumn).ColumnInfo.IsVisible = False Then Continue For
                        Dim columnType As Type = DirectCast(row.Cells(iColumn), Object).[GetType]()
                        strColumnToPrint = Convert.ToString(row.Cells(iColumn).Value)
                        ' Height of the text wrapped to the scaled column width, plus 4 units of
                        ' padding; the row takes the tallest of its cells.
                        columnHeight = StringUtilities.GetStringHeight(strColumnToPrint, m_gridFont, CInt(arrColumnWidths(iVisible))) + 4

                        If columnHeight > cellHeight Then cellHeight = columnHeight
                    End If

                Next
                If cellHeight < minHeight Then cellHeight = minHeight

                'Draw the cell in the PrintDocument as need be
                Using backBrush As New SolidBrush(Color.LightGray),
                    foreBrush As New SolidBrush(Color.Black)

                    Dim cellRect As New Rectangle

                    ' The fit test runs before anything is drawn, so the row that would overflow
                    ' is not advanced and prints first on the next page. The first row on a page
                    ' is always printed.
                    If iRowsPrinted > 0 AndAlso top + cellHeight >= e.MarginBounds.Height + e.MarginBounds.Top Then
                        ' The footer closes this page; leaving m_RowPosition unchanged and setting
                        ' HasMorePages makes PrintDocument raise PrintPage again, which retries
                        ' this row under a fresh header.
                        DrawFooter(e)

                        m_IsNewPage = True
                        m_PageNumber += 1
                        e.HasMorePages = True
                        Return
                    End If

                    If m_IsNewPage Then

                        ' The title is drawn above the top margin, raised by its measured height
                        ' plus 13 units.
                        Dim titleToPrint As String = String.Empty

                        If m_filePath <> String.Empty Then
                            titleToPrint = IO.Path.GetFileName(m_filePath)
                        End If

                        'Page title
                        e.Graphics.DrawString(titleToPrint,
                                              m_gridFont,
                                              Brushes.Black,
                                              e.MarginBounds.Left - 10,
                                              e.MarginBounds.Top - CSng(e.Graphics.MeasureString(titleToPrint,
                                                                                                 m_gridFont,
                                                                                                 e.MarginBounds.Width).Height) - 13)


                        'Leave titles same height for all pages (from other pages) - ignore contents of row

                        top = e.MarginBounds.Top

                        ' The header row is drawn at the top margin using the height computed for
                        ' the row about to print, so its height can vary from page to page;
                        ' intCount walks the visible column entries in step with the lists built
                        ' above.
                        intCount = 0

                        For Each gdvGridColumn As GridViewDataColumn In m_dataGrid.Columns
                            Try
                                If gdvGridColumn.IsVisible = False Then Continue For
                                cellRect = New Rectangle(CInt(arrColumnLefts(intCount)),
                                                         top,
                                                         CInt(arrColumnWidths(intCount)),
                                                         cellHeight)
                                e.Graphics.FillRectangle(backBrush, cellRect)
                                e.Graphics.DrawRectangle(Pens.Black, cellRect)
                                e.Graphics.DrawString(gdvGridColumn.HeaderText,
                                                      m_gridFont,
                                                      foreBrush,
                                                      cellRect,
                                                      m_StringFormat)

                                intCount += 1

                            Catch nre As NullReferenceException

                            End Try
                        Next

                        ' Clearing the flag limits the header to once per page, and moving top
                        ' below it keeps the first data row from overlapping it.
                        m_IsNewPage = False
                        top += cellHeight

                    End If

                    ' Restarts the visible column index for this row's cells.
                    intCount = 0
                    For Each cellInfo As GridViewCellInfo In row.Cells
                        Try
                            ' The "columnIsFiltered" column and hidden columns are never printed
                            ' and do not advance intCount.
                            If cellInfo.ColumnInfo.Name <> "columnIsFiltered" AndAlso cellInfo.ColumnInfo.IsVisible Then
                                If cellInfo.Value Is Nothing = False Then
                                    Dim thisString As String = cellInfo.Value.ToString
                                    ' Matching is on the text, so Boolean values and any string
                                    ' reading "True" or "False" print as Y or N; every other value
                                    ' prints its ToString text.
                                    Select Case thisString
                                        Case "True"
                                            strColumnToPrint = "Y"
                                        Case "False"
                                            strColumnToPrint = "N"
                                        Case Else
                                            strColumnToPrint = cellInfo.Value.ToString
                                    End Select

                                    ' Text is clipped to the cell rectangle, then the border is
                                    ' drawn over it.
                                    e.Graphics.DrawString(strColumnToPrint,
                                                          m_gridFont,
                                                          foreBrush,
                                                          New RectangleF(CSng(arrColumnLefts(intCount)),
                                                                         top,
                                                                         CSng(arrColumnWidths(intCount)),
                                                                         cellHeight),
                                                          m_StringFormat)

                                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(CInt(arrColumnLefts(intCount)),
                                                                                       top,
                                                                                       CInt(arrColumnWidths(intCount)),
                                                                                       cellHeight))
                                End If

                                ' Empty cells draw neither text nor border, but the index still
                                ' advances so later cells stay in their own columns.
                                intCount += 1

                            End If
                        Catch nre As NullReferenceException

                        End Try
                    Next

                End Using

                ' Advances only after the whole row is drawn, so a row is never split across
                ' pages.
                top += cellHeight
                m_RowPosition += 1
                iRowsPrinted += 1

            Catch nre As NullReferenceException

            End Try
        End While
        ' Reaching here means every remaining row fitted, so this page gets its footer and the job
        ' ends.
        DrawFooter(e)

        e.HasMorePages = False
    End Sub


    Private Sub DrawFooter(e As PrintPageEventArgs)
        'Draw Footer
        Dim footerText As String = "Page " & CStr(m_PageNumber)
        ' Right alignment subtracts the measured text width from the margin width, starting from
        ' the same 10-unit left offset as the columns.
        e.Graphics.DrawString(My.Application.Info.ProductName,
                              m_gridFont,
                              Brushes.Black,
                              (e.MarginBounds.Left - 10) + (e.MarginBounds.Width - e.Graphics.MeasureString(My.Application.Info.ProductName, m_gridFont, e.MarginBounds.Width).Width),
                              e.MarginBounds.Top + e.MarginBounds.Height + 7)

        e.Graphics.DrawString(Now.ToLongDateString & " " & Now.ToShortTimeString,
                              m_gridFont,
                              Brushes.Black,
                              e.MarginBounds.Left - 10,
                              e.MarginBounds.Top + e.MarginBounds.Height + 7)

        ' Centered by half the leftover width; with a 600 wide margin area and a 40 wide text, it
        ' starts 280 units right of the shifted left edge.
        e.Graphics.DrawString(footerText,
                              m_gridFont,
                              Brushes.Black,
                              (e.MarginBounds.Left - 10) + (e.MarginBounds.Width - e.Graphics.MeasureString(footerText, m_gridFont, e.MarginBounds.Width).Width) / 2,
                              e.MarginBounds.Top + e.MarginBounds.Height + 7)
    End Sub

#End Region


#Region " IDisposable Support "

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call releases the document, format and font; later calls leave them
        ' alone.
        If Me.disposedValue = False Then
            If disposing Then
                If Me.PrintDocument1 IsNot Nothing Then
                    Me.PrintDocument1.Dispose()
                End If
                If Me.m_StringFormat IsNot Nothing Then
                    Me.m_StringFormat.Dispose()
                End If
                If Me.m_gridFont IsNot Nothing Then
                    Me.m_gridFont.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
