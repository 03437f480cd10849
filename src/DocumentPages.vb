Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Properties.Common

''' <summary>
''' The laid-out document: display sections placed onto pages of the paper size, inside the
''' margins, below the header and above the footer. Sizes are in hundredths of an inch.
''' </summary>
Public Class DocumentPages
    Implements IDisposable

    ''' <summary>
    ''' Supplies the margins and the printable area used for every new page.
    ''' </summary>
    Public Property PrintSettings As New PrintSettings
    ''' <summary>
    ''' Pages are kept in order, and each page's Index equals its position in this collection.
    ''' </summary>
    Public ReadOnly Property Pages As New TCollection(Of Page)
    Public Property FilePath As String = String.Empty
    Public Property FileName As String = String.Empty
    Public Property MyHeaderProperties As New HeaderProperties
    Public Property MyFooterProperties As New FooterProperties
    ''' <summary>
    ''' AddNewPage copies the background settings onto each page as it is created, so later changes
    ''' do not reach pages that already exist.
    ''' </summary>
    Public Property BackgroundImage As Image
    ''' <summary> As the Background dialog sets it: 1 printable area, 2 margins, 3 page edges. </summary>
    Public Property BackgroundStretch As Integer
    Public Property BackgroundFirstPageOnly As Boolean
    Public Property BackgroundVisible As Boolean
    ''' <summary>
    ''' The defaults are 8.5 by 11 inches in hundredths of an inch.
    ''' </summary>
    Public Property PageWidth As Integer = 850
    Public Property PageHeight As Integer = 1100

    ''' <summary>
    ''' A template that AddNewPage clones onto each page it creates. ConstructHeader replaces it.
    ''' </summary>
    Private _header As New Header
    Private _footer As New Footer

    ''' <summary>
    ''' For example, 850 - 100 - 100 = 650 with 1-inch side margins.
    ''' </summary>
    Public ReadOnly Property PageInsideWidth As Integer
        Get
            Return PageWidth - PrintSettings.MarginsLeft - PrintSettings.MarginsRight
        End Get
    End Property

    ''' <summary>
    ''' For example, 1100 - 100 - 100 = 900 with 1-inch top and bottom margins.
    ''' </summary>
    Public ReadOnly Property PageInsideHeight As Integer
        Get
            Return PageHeight - PrintSettings.MarginsTop - PrintSettings.MarginsBottom
        End Get
    End Property

    ''' <summary>
    ''' The paper is given unrotated, so landscape swaps width and height.
    ''' </summary>
    Public Sub SetPageDimensions(landscape As Boolean, paperWidth As Integer, paperHeight As Integer)
        ' Landscape with paper of 850 by 1100 gives PageWidth 1100 and PageHeight 850. Call this
        ' before ConstructHeader, ConstructFooter and AddNewPage, because they read the page size.
        If landscape Then
            PageWidth = paperHeight
            PageHeight = paperWidth
        Else
            PageWidth = paperWidth
            PageHeight = paperHeight
        End If
    End Sub

    ''' <summary>
    ''' Builds the template at the top-left margin corner, across the inside width. Only pages added
    ''' after this call get clones of the new header.
    ''' </summary>
    Public Sub ConstructHeader(headerProperties As HeaderProperties, serialNumber As String, versionNumber As String)
        _header.Dispose()
        _header = New Header
        _header.StartPage = headerProperties.StartPage
        _header.Build(PrintSettings.MarginsLeft, PrintSettings.MarginsTop, PageInsideWidth, headerProperties, FilePath, FileName, serialNumber, versionNumber)
    End Sub

    Public Sub ConstructFooter(footerProperties As FooterProperties, serialNumber As String, versionNumber As String)
        _footer.Dispose()
        _footer = New Footer
        _footer.StartPage = footerProperties.StartPage
        ' The footer is built at the lower edge of the inside area, MarginsTop + PageInsideHeight,
        ' which is 100 + 900 = 1000 with the default page and 1-inch margins.
        _footer.Build(PrintSettings.MarginsLeft, PrintSettings.MarginsTop + PageInsideHeight, PageInsideWidth, footerProperties, FilePath, FileName, serialNumber, versionNumber)
    End Sub

    ''' <summary>
    ''' Adds an empty page, with its own numbered copies of the header and footer when they start
    ''' on or before it.
    ''' </summary>
    Public Function AddNewPage() As Page
        Dim newPage As New Page
        ' The count before adding, so Index is the new page's zero-based position.
        newPage.Index = Pages.Count
        newPage.PageWidth = PageWidth
        newPage.PageHeight = PageHeight
        newPage.InsideLeft = PrintSettings.MarginsLeft
        newPage.InsideTop = PrintSettings.MarginsTop
        newPage.InsideWidth = PageInsideWidth
        newPage.InsideHeight = PageInsideHeight
        ' StartPage counts from 1 while Index counts from 0. With StartPage 2, the first page gets
        ' no header, its HeaderHeight stays 0, and its content begins at the inside top.
        If newPage.Index + 1 >= _header.StartPage Then
            newPage.MyHeader = DirectCast(_header.Clone(), Header)
            ' Each page's clone carries its own number. The total page count is set only when the
            ' page is drawn.
            newPage.MyHeader.SetPageNumber(newPage.Index + 1)
            newPage.HeaderHeight = _header.Height
        End If
        If newPage.Index + 1 >= _footer.StartPage Then
            newPage.MyFooter = DirectCast(_footer.Clone(), Footer)
            newPage.MyFooter.SetPageNumber(newPage.Index + 1)
            newPage.FooterHeight = _footer.Height
        End If
        ' When the background is not shown on this page, BackgroundImage stays Nothing and
        ' Page.Draw skips it.
        If BackgroundVisible AndAlso (Not BackgroundFirstPageOnly OrElse newPage.Index = 0) Then
            newPage.BackgroundImage = BackgroundImage
            newPage.BackgroundStretch = BackgroundStretch
            newPage.PrintableArea = New Rectangle(PrintSettings.PrintableAreaLeft, PrintSettings.PrintableAreaTop, PrintSettings.PrintableAreaWidth, PrintSettings.PrintableAreaHeight)
        End If
        ' With margins of 100, a header 50 high and a footer 40 high, content starts at 150.
        ' MaxUsableSpace is then 100 + 900 - 40 - 150 = 810, so content runs down to 960.
        newPage.InitialTop = newPage.InsideTop + newPage.HeaderHeight
        newPage.CurrentTop = newPage.InitialTop
        newPage.MaxUsableSpace = newPage.InsideTop + newPage.InsideHeight - newPage.FooterHeight - newPage.InitialTop
        newPage.SpaceRemaining = newPage.MaxUsableSpace
        Pages.Add(newPage)
        Return newPage
    End Function

    ''' <summary>
    ''' Places one display section after what the last page holds, row by row, starting new pages
    ''' (or, in an auto-flow section, the second column) when a row no longer fits.
    ''' </summary>
    Public Sub AddDisplaySectionToPages(displaySection As DisplaySection)
        ' The first section placed creates page 1.
        If Pages.Count = 0 Then AddNewPage()
        Dim currentPage As Page = Pages(Pages.Count - 1)
        ' A section that must begin on a new page starts one only when the current page already
        ' holds segments, so no blank page is left before it.
        If displaySection.BeginOnNewPage AndAlso currentPage.SectionSegments.Count > 0 Then currentPage = AddNewPage()
        If currentPage.SpaceRemaining <= 0 Then currentPage = AddNewPage()

        Dim segments As New List(Of PageSectionSegment)
        ' The section's first segment goes on the current page. PlaceColumn appends segments on
        ' further pages when the rows overflow.
        segments.Add(NewSegment(currentPage, displaySection))

        ' Two-column sections place column 0 and then column 1, each starting from segments(0).
        ' Column 1 reuses the pages column 0 created and adds pages only if it runs longer.
        ' Auto-flow sections pour their single display column into the page's second column before
        ' moving to the next page.
        Select Case displaySection.SectionType
            Case Enumerations.SectionTypeEnumeration.TwoColumn
                PlaceColumn(displaySection, displaySection.Columns(0), segments, 0, False)
                PlaceColumn(displaySection, displaySection.Columns(1), segments, 1, False)
            Case Enumerations.SectionTypeEnumeration.AutoColumn
                PlaceColumn(displaySection, displaySection.Columns(0), segments, 0, True)
            Case Else
                PlaceColumn(displaySection, displaySection.Columns(0), segments, 0, False)
        End Select

        ' Once every column is placed, each page's cursor is moved below its segment so that the
        ' next section starts there. With InitialTop 150, MaxUsableSpace 810 and a segment at 150
        ' that is 300 high, CurrentTop becomes 450 and SpaceRemaining becomes 510.
        For Each segment As PageSectionSegment In segments
            segment.Finish()
            ' PageNumber is used as the zero-based index into Pages.
            Dim segmentPage As Page = Pages(segment.PageNumber)
            segmentPage.CurrentTop = segment.Top + segment.Height
            segmentPage.SpaceRemaining = segmentPage.InitialTop + segmentPage.MaxUsableSpace - segmentPage.CurrentTop
        Next
    End Sub

    Private Shared Function NewSegment(onPage As Page, displaySection As DisplaySection) As PageSectionSegment
        Dim segment As New PageSectionSegment(onPage, displaySection)
        ' The segment is registered on its page at once, so the BeginOnNewPage check sees that the
        ' page is no longer empty.
        segment.Index = onPage.SectionSegments.Count
        onPage.SectionSegments.Add(segment)
        Return segment
    End Function

    ''' <summary>
    ''' Walks each element's rows, moving to another page column when a row does not fit. A row is
    ''' moved on only if the column already holds something, so a row taller than an empty column is
    ''' still placed there instead of creating page after page. In auto-flow mode, column 0 spills
    ''' into column 1 of the same segment, and column 1 spills into column 0 of the next segment.
    ''' Otherwise the same column index continues on the next segment, and a page is added only when
    ''' no segment exists yet at that index.
    ''' </summary>
    Private Sub PlaceColumn(displaySection As DisplaySection, displayColumn As DisplayColumn, segments As List(Of PageSectionSegment), columnIndex As Integer, autoFlow As Boolean)
        Dim segmentIndex As Integer
        Dim column As PageSectionColumn = segments(0).Columns(columnIndex)
        For Each element As DisplayElement In displayColumn.Elements
            Dim elementSegment As PageElementSegment = Nothing
            For Each row As DisplayRow In element.Rows
                If row.Height > column.SpaceRemaining AndAlso column.Height > 0 Then
                    ' The part of the element already placed is closed with its bottom padding and
                    ' border before the element continues in the new column.
                    If elementSegment IsNot Nothing Then elementSegment.Close(column)
                    elementSegment = Nothing
                    If autoFlow AndAlso column.Index = 0 Then
                        column = segments(segmentIndex).Columns(1)
                    Else
                        segmentIndex += 1
                        If segmentIndex >= segments.Count Then segments.Add(NewSegment(AddNewPage(), displaySection))
                        column = segments(segmentIndex).Columns(If(autoFlow, 0, columnIndex))
                    End If
                End If
                ' Segments open lazily, so each one starts in the column where its first row
                ' lands. After a break, the element's next segment opens with its top padding and
                ' border again.
                If elementSegment Is Nothing Then elementSegment = PageElementSegment.Open(element, column)
                elementSegment.PlaceRow(row, column)
            Next
            ' An element without rows still opens and closes a segment, so its padding and border
            ' take up space.
            If elementSegment Is Nothing Then elementSegment = PageElementSegment.Open(element, column)
            elementSegment.Close(column)
        Next
    End Sub

    ''' <summary>
    ''' Disposes the header and footer templates and empties the page list.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _header.Dispose()
        _footer.Dispose()
        Pages.Clear()
    End Sub

End Class

''' <summary>
''' One printed page: header, footer, background and the section segments placed on it.
''' </summary>
Public Class Page

    Public Property Index As Integer
    Public Property PageWidth As Integer
    Public Property PageHeight As Integer
    Public Property InsideLeft As Integer
    Public Property InsideTop As Integer
    Public Property InsideWidth As Integer
    Public Property InsideHeight As Integer
    Public Property HeaderHeight As Integer
    Public Property FooterHeight As Integer
    ''' <summary>
    ''' The placement cursor relates these four values by SpaceRemaining = InitialTop +
    ''' MaxUsableSpace - CurrentTop.
    ''' </summary>
    Public Property InitialTop As Integer
    Public Property CurrentTop As Integer
    Public Property MaxUsableSpace As Integer
    Public Property SpaceRemaining As Integer
    Public Property MyHeader As Header
    Public Property MyFooter As Footer
    Public Property BackgroundImage As Image
    Public Property BackgroundStretch As Integer
    Public Property PrintableArea As Rectangle
    Public ReadOnly Property SectionSegments As New TCollection(Of PageSectionSegment)

    ''' <summary>
    ''' Page units times zoom, less the offset (the printer's margin origin). drawKey shows the
    ''' answers; toPrinter obscures inactive activities.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean, pageCount As Integer)
        ' Layers are drawn in order: background, header, segments, footer, with each one painted
        ' over the ones before it. A single typographic StringFormat, which also measures trailing
        ' spaces, is shared by everything on the page and disposed at the end.
        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))
        Using myStringFormat As New StringFormat(StringFormat.GenericTypographic)
            myStringFormat.FormatFlags = myStringFormat.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            If BackgroundImage IsNot Nothing Then
                Select Case BackgroundStretch
                    Case 1
                        graphics.DrawImage(BackgroundImage, PrintableArea.Left * zoom - offsetLeft, PrintableArea.Top * zoom - offsetTop, PrintableArea.Width * zoom, PrintableArea.Height * zoom)
                    Case 2
                        graphics.DrawImage(BackgroundImage, InsideLeft * zoom - offsetLeft, InsideTop * zoom - offsetTop, InsideWidth * zoom, InsideHeight * zoom)
                    Case 3
                        ' Case 3 covers the whole sheet, starting from the page origin.
                        graphics.DrawImage(BackgroundImage, -offsetLeft, -offsetTop, PageWidth * zoom, PageHeight * zoom)
                    Case Else
                        ' Pixels times 100 divided by dots per inch gives hundredths of an inch. A
                        ' 300-pixel-wide image at 150 dpi is 200 units wide, which is 2 inches,
                        ' and it is drawn at natural size from the inside top-left corner.
                        Dim imageWidth As Single = BackgroundImage.Width * 100.0F / BackgroundImage.HorizontalResolution
                        Dim imageHeight As Single = BackgroundImage.Height * 100.0F / BackgroundImage.VerticalResolution
                        graphics.DrawImage(BackgroundImage, InsideLeft * zoom - offsetLeft, InsideTop * zoom - offsetTop, imageWidth * zoom, imageHeight * zoom)
                End Select
            End If
            If MyHeader IsNot Nothing Then
                ' The total is passed in at draw time because it is not known when the header is
                ' cloned onto the page.
                MyHeader.SetTotalPageCount(pageCount)
                MyHeader.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, toPrinter)
            End If
            For Each segment As PageSectionSegment In SectionSegments
                segment.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            If MyFooter IsNot Nothing Then
                MyFooter.SetTotalPageCount(pageCount)
                MyFooter.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, toPrinter)
            End If
        End Using
    End Sub

End Class

''' <summary>
''' The part of one element that lies in one page column, with the items of its rows placed on
''' the page.
''' </summary>
Public Class PageElementSegment

    ''' <summary>
    ''' Copied from the element so that the segment can be traced back to its data section and
    ''' element.
    ''' </summary>
    Public Property DataElementIndex As Integer
    Public Property DataSectionIndex As Integer
    Public Property PageNumber As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Padding As New PaddingProperties
    Public Property Border As New BorderProperties
    Public Property BackgroundColor As Color = Color.Empty
    Public Property IsActiveActivity As Boolean = True
    ''' <summary>
    ''' Filled by PlaceRow with the row items, already moved to page positions.
    ''' </summary>
    Public ReadOnly Property Items As New TCollection(Of Items.Item)

    ''' <summary>
    ''' Starts a segment at the column's cursor and moves the cursor past the top padding and border.
    ''' </summary>
    Public Shared Function Open(element As DisplayElement, column As PageSectionColumn) As PageElementSegment
        Dim segment As New PageElementSegment
        segment.DataElementIndex = element.DataElementIndex
        segment.DataSectionIndex = element.DataSectionIndex
        segment.PageNumber = column.PageNumber
        segment.Left = column.Left
        segment.Top = column.CurrentTop
        segment.Width = column.Width
        segment.Padding = element.Padding
        segment.Border = element.Border
        segment.BackgroundColor = element.BackgroundColor
        segment.IsActiveActivity = element.IsActiveActivity
        ' With top padding of 5 and a border 1 wide, the segment starts 6 high and the column
        ' cursor moves down by 6.
        Dim topSpace As Integer = element.Padding.Top + element.Border.LineWidth
        segment.Height = topSpace
        column.IncrementVerticalPositioning(topSpace)
        column.ElementSegments.Add(segment)
        Return segment
    End Function

    ''' <summary>
    ''' Moves the row's items from row-relative to page positions and takes the row's height.
    ''' </summary>
    Public Sub PlaceRow(row As DisplayRow, column As PageSectionColumn)
        For Each item As Items.Item In row.MyItems
            ' Runs before the column cursor advances, so each item lands at the top of its own
            ' row.
            item.AdjustLocationLeft(column.Left)
            item.AdjustLocationTop(column.CurrentTop)
            item.PageNumber = PageNumber
            Items.Add(item)
        Next
        Height += row.Height
        column.IncrementVerticalPositioning(row.Height)
    End Sub

    Public Sub Close(column As PageSectionColumn)
        ' Bottom padding of 5 and a border 1 wide add 6 to both the segment and the column cursor.
        Dim bottomSpace As Integer = Padding.Bottom + Border.LineWidth
        Height += bottomSpace
        column.IncrementVerticalPositioning(bottomSpace)
    End Sub

    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' The default Color.Empty has alpha 0, so it draws no background.
        If BackgroundColor.A > 0 Then
            Utilities.DrawBackgroundRectangular(graphics, BackgroundColor, Left, Top, Width, Height, zoom, offsetLeft, offsetTop)
        End If
        If Border.LineWidth > 0 Then
            Utilities.DrawBorderRectangular(graphics, Left, Left + Width, Top, Top + Height, zoom, offsetLeft, offsetTop, Border.Left, Border.Right, Border.Top, Border.Bottom, Border.LineWidth, Border.MyColor)
        End If
        ' An activity the edition does not cover prints as a shaded block instead of its content.
        If toPrinter AndAlso Not IsActiveActivity Then
            Using obscure As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.WideDownwardDiagonal, Color.Gray, Color.LightGray)
                graphics.FillRectangle(obscure, Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)
            End Using
            Return
        End If
        For Each item As Items.Item In Items
            ' Each item draws itself. drawKey decides whether the answers are shown.
            item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub

End Class

''' <summary>
''' The rows one element lays out in a display column, before they are placed on pages.
''' </summary>
Public Class DisplayElement
    Implements IDisposable

    Public Property DataElementIndex As Integer
    Public Property DataSectionIndex As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Padding As New PaddingProperties
    Public Property Border As New BorderProperties
    Public Property BackgroundColor As Color = Color.Empty
    Public Property IsActiveActivity As Boolean = True
    ''' <summary>
    ''' PlaceColumn reads each row's height to decide where a column or page break falls.
    ''' </summary>
    Public ReadOnly Property Rows As New TCollection(Of DisplayRow)

    ''' <summary>
    ''' Keeps the rows, which the pages still draw; their items belong to the elements.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
