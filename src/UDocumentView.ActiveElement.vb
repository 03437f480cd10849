' Translates mouse positions on a rendered page into document selections and edits, and draws the
' feedback that shows what is selected. SetActiveItem and EditExercise hit-test a click against
' the page layout: section segments, then their columns, then element segments, and for editing
' the items inside them. Layout values are unscaled, so each is multiplied by Zoom percent before
' it is compared with the click. SetActiveItem writes the result into shared DocumentData state
' (ActiveDataSectionIndex, the section's ActiveDataElementIndex and ActiveSegmentColumnIndex, and
' SelectedObject), updates the property grid and workspace buttons, then repaints through
' DrawPage. The drawing methods read that same state and take zoom as a plain factor. They box the
' active element segment and then call DrawSectionIndicators, which outlines columns, brackets
' sections and puts arrows beside the active column of a two-column section.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' x and y are control pixels at the current zoom. A click left of the page's inside margin
    ''' selects the whole section; a click in the content area goes down to the element under it, or
    ''' falls back to the section when no element is hit.
    ''' </summary>
    Private Sub SetActiveItem(pageIndex As Integer, x As Integer, y As Integer)
        Dim activeElement As Element = Nothing
        Dim elementIndex As Integer

        ' With no sections there is nothing to select, and the method returns without repainting.
        If DocumentData.Sections.Count < 1 Then Return

        'Acquire active section information
        Dim activeSection As Section = AcquireActiveDataSection()

        'Set up initial info
        Dim page As Page = DocumentPages.Pages(pageIndex)
        ' Zoom holds a percentage. For example Zoom 150 gives 1.5, so a segment with Top 200
        ' starts at screen y 300.
        Dim zoomFactor As Single = Zoom * 0.01

        ' The left margin works as a section selector: the segment spanning y makes its section
        ' active and selected. The comparisons are strict, so a click exactly on a segment edge
        ' selects nothing.
        If x < page.InsideLeft * zoomFactor Then
            For Each sectionSegment As PageSectionSegment In page.SectionSegments
                If y > sectionSegment.Top * zoomFactor And y < (sectionSegment.Top + sectionSegment.Height) * zoomFactor Then
                    DocumentData.ActiveDataSectionIndex = sectionSegment.SectionIndex
                    SelectSection()
                    Exit For
                End If
            Next

        Else
            ' Here the bounds are inclusive, so a y lying on the edge between two segments matches
            ' whichever comes first in SectionSegments.
            For Each sectionSegment As PageSectionSegment In page.SectionSegments
                'See which section was clicked in
                If y >= sectionSegment.Top * zoomFactor And y <= (sectionSegment.Top + sectionSegment.Height) * zoomFactor Then

                    'Refresh active section in case the doc was changed
                    DocumentData.ActiveDataSectionIndex = sectionSegment.SectionIndex

                    ' Re-read after the index changes, because the reference taken at the top may
                    ' belong to the previously active section.
                    activeSection = AcquireActiveDataSection()

                    'Set active segment column index
                    SetActiveColumn(sectionSegment, x)

                    'Exit if no elements in section
                    If activeSection.DataElements.Count < 1 Then
                        ' An empty section becomes the selection, but the column index just set by
                        ' SetActiveColumn is kept.
                        SelectSection()
                        Exit For
                    End If

                    ' The column test is strict on x, while the element segment test below is
                    ' inclusive on both axes. The first element segment that contains the point
                    ' wins.
                    For Each column As PageSectionColumn In sectionSegment.Columns
                        If x > column.Left * zoomFactor And x < (column.Left + column.Width) * zoomFactor Then
                            For Each elementSegment As PageElementSegment In column.ElementSegments
                                'See which element was clicked in
                                If y >= elementSegment.Top * zoomFactor And y <= (elementSegment.Top + elementSegment.Height) * zoomFactor And x >= elementSegment.Left * zoomFactor And x <= (elementSegment.Left + elementSegment.Width) * zoomFactor Then

                                    'Element located
                                    elementIndex = elementSegment.DataElementIndex
                                    ' The index is stored on the section before the lookup. If it
                                    ' is out of range, the lookup throws and control jumps
                                    ' straight to the repaint, leaving SelectedObject unchanged.
                                    activeSection.ActiveDataElementIndex = elementIndex

                                    Try
                                        activeElement = activeSection.DataElements(elementIndex)
                                    Catch ex As System.ArgumentOutOfRangeException
                                        GoTo RedrawPage
                                    End Try

                                    ' The Key comparison reads DocumentData.SelectedObject, so one
                                    ' must already be set. The grid and buttons are reloaded only
                                    ' when a different object is clicked; clicking the current
                                    ' element again just repaints.
                                    If activeElement.Key <> DocumentData.SelectedObject.Key Then
                                        'Load property grid
                                        DocumentData.SelectedObject = activeElement
                                        LoadElementPropertyGrid(activeElement)
                                        FormWorkspace.UpdateEditButtons()
                                        FormWorkspace.UpdateMoveButtons()
                                    End If

                                    ' The jump skips the SelectSection call below, so a hit
                                    ' element stays the selected object.
                                    GoTo RedrawPage
                                End If
                            Next
                        End If
                    Next

                    'If here then column was clicked but no element, so just select the section
                    SelectSection()
                    ' Only the first segment spanning y handles the click.
                    Exit For
                End If
            Next
        End If

' Every path except the early return for an empty document ends here. The repaint uses
' CurrentPageIndex, not the pageIndex argument.
RedrawPage:
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Makes the active data section the selected object. Its Key is rebuilt on each call from its
    ''' 1-based position and column type; index 0 gives "Section 1 " followed by the ColumnType
    ''' text.
    ''' </summary>
    Private Sub SelectSection()
        Dim activeSection As Section = AcquireActiveDataSection()
        DocumentData.SelectedObject = activeSection

        'Assign and load section into property grid
        activeSection.Key = "Section " & activeSection.Index + 1 & " " & activeSection.ColumnType
        LoadElementPropertyGrid(activeSection)
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
    End Sub

    ''' <summary>
    ''' Only two-column sections record the clicked column. For other section types, or when x lands
    ''' in the gap between columns, ActiveSegmentColumnIndex keeps its previous value.
    ''' </summary>
    Private Sub SetActiveColumn(sectionSegment As PageSectionSegment, x As Integer)

        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection.SectionType = SectionTypeEnumeration.TwoColumn Then
            Dim column As PageSectionColumn
            Dim zoomFactor As Single = Zoom * 0.01
            ' An index loop is used because the position itself is stored. The drawing code later
            ' uses it to index sectionSegment.Columns.
            For columnIndex = 0 To sectionSegment.Columns.Count - 1
                column = sectionSegment.Columns(columnIndex)
                If x > column.Left * zoomFactor And x < (column.Left + column.Width) * zoomFactor Then
                    activeSection.ActiveSegmentColumnIndex = columnIndex
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' zoom is a scale factor here, not a percentage. A section can appear in several segments on
    ''' the page, so every segment that belongs to the active section is searched and boxed.
    ''' </summary>
    Private Sub DrawActiveElementSurround(graphics As System.Drawing.Graphics, zoom As Single, page As Integer)

        'Get active data section and element
        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Exit Sub
        ' activeElement.Index is read below, so the active section must have a valid active
        ' element when this runs.
        Dim activeElement As Element = activeSection.AcquireActiveDataElement()

        'Surround the active page segment element by a box
        Dim x As Integer
        Dim y As Integer
        Dim width As Integer
        Dim height As Integer

        'Find the page segment containing the active data element and surround
        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            If sectionSegment.SectionIndex = activeSection.Index Then
                ' In auto-column sections every column is searched. Each Exit For leaves only the
                ' element segment loop, so when an element's segments sit in more than one column,
                ' each of them gets a box.
                If activeSection.SectionType = SectionTypeEnumeration.AutoColumn Then
                    'Find the element segment wityh an index that matches the active element index
                    For Each column As PageSectionColumn In sectionSegment.Columns
                        For Each elementSegment As PageElementSegment In column.ElementSegments
                            If elementSegment.DataElementIndex = activeElement.Index Then
                                'Draw a box around the active element segment
                                y = elementSegment.Top
                                x = elementSegment.Left
                                width = elementSegment.Width
                                height = elementSegment.Height

                                ' DrawBox adds the padding and applies zoom itself, so unscaled
                                ' layout values are passed.
                                DrawBox(x, y, width, height, graphics, zoom)

                                'Leave loop, segment has been drawn
                                Exit For
                            End If
                        Next
                    Next

                Else
                    'Only draw the active column

                    'Get the active column
                    Dim column As PageSectionColumn = sectionSegment.Columns(activeSection.ActiveSegmentColumnIndex)
                    'Find the element segment wityh an index that matches the active element index
                    For Each elementSegment As PageElementSegment In column.ElementSegments
                        ' Other section types search only the column chosen by SetActiveColumn. In
                        ' a two-column section, only the element in that column is boxed.
                        If elementSegment.DataElementIndex = activeElement.Index Then
                            'Draw a box around the active element segment
                            y = elementSegment.Top
                            x = elementSegment.Left
                            width = elementSegment.Width
                            height = elementSegment.Height

                            DrawBox(x, y, width, height, graphics, zoom)

                            'Leave loop, segment has been drawn
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        'Draw header info stacked on top of drawn box
        DrawSectionIndicators(graphics, zoom, page)
    End Sub

    ''' <summary>
    ''' Picks the first element segment of the first column of the first section segment on the
    ''' page, makes it the active and selected element, and boxes it. The method exits quietly when
    ''' any of those three collections is empty.
    ''' </summary>
    Private Sub DrawInitialActiveElementSurround(graphics As System.Drawing.Graphics, zoom As Single, pageIndex As Integer)
        'Supports design of first element on an empty page

        Dim page As Page
        Dim sectionSegment As PageSectionSegment
        Dim column As PageSectionColumn
        Dim elementSegment As PageElementSegment

        If DocumentPages.Pages(pageIndex).SectionSegments.Count < 1 Then Exit Sub
        page = DocumentPages.Pages(pageIndex)


        sectionSegment = page.SectionSegments(0)
        If sectionSegment.Columns.Count < 1 Then Exit Sub
        column = sectionSegment.Columns(0)
        If column.ElementSegments.Count < 1 Then Exit Sub
        elementSegment = column.ElementSegments(0)

        'Variables
        Dim activeSectionIndex As Integer = sectionSegment.SectionIndex
        ' Drawing changes shared state here, so later clicks and the Key comparison in
        ' SetActiveItem work against this element.
        DocumentData.ActiveDataSectionIndex = activeSectionIndex
        Dim activeSection As Section = DocumentData.Sections(activeSectionIndex)
        Dim activeElementIndex As Integer = elementSegment.DataElementIndex
        activeSection.ActiveDataElementIndex = activeElementIndex
        'Define active element
        Dim activeElement As Element = activeSection.AcquireActiveDataElement()
        ' Setting SelectedObject before DrawBox makes the box use the stronger element alpha.
        DocumentData.SelectedObject = activeElement

        'Draw a box around the active element segment
        Dim y As Integer = elementSegment.Top
        Dim x As Integer = elementSegment.Left
        Dim width As Integer = elementSegment.Width
        Dim height As Integer = elementSegment.Height

        DrawBox(x, y, width, height, graphics, zoom)

        DrawSectionIndicators(graphics, zoom, pageIndex)

    End Sub

    ''' <summary>
    ''' The box alpha is 120 when an element is selected and 60 otherwise, such as when a section is
    ''' selected. The rectangle grows 3 units on each side before scaling. Scaled Singles go into
    ''' Integer variables with banker's rounding: a segment (100, 50, 200, 40) at zoom 1.5 becomes x
    ''' 145.5 to 146, y 70.5 to 70, width 309, height 69.
    ''' </summary>
    Private Sub DrawBox(x As Integer, y As Integer, width As Integer, height As Integer, graphics As System.Drawing.Graphics, zoom As Single)
        Dim penColor As System.Drawing.Color
        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Element Then
            penColor = System.Drawing.Color.FromArgb(120, System.Drawing.SystemColors.Highlight)
        Else
            penColor = System.Drawing.Color.FromArgb(60, System.Drawing.SystemColors.Highlight)
        End If

        Dim pen As New Drawing.Pen(penColor)
        ' The pen is centred on the rectangle edge. A 7-unit stroke placed 3 units outside the
        ' segment therefore reaches 0.5 unit into it.
        pen.Width = 7 * zoom

        x = (x - 3) * zoom
        y = (y - 3) * zoom
        width = (width + 6) * zoom
        height = (height + 6) * zoom

        Dim surround As New System.Drawing.Rectangle(x, y, width, height)
        graphics.DrawRectangle(pen, surround)
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' The indicators of all segments are drawn in grey or colour first. The active section's
    ''' indicators are then drawn again so its coloured bracket lies on top where it meets its
    ''' neighbours. Finally, for a two-column section, arrows are added beside the active column.
    ''' </summary>
    Public Sub DrawSectionIndicators(graphics As System.Drawing.Graphics, zoom As Single, page As Integer)
        ' In order of draw: all segments, all active segments, active active segment

        'Get active data section and element
        Dim activeSection As Section = AcquireActiveDataSection()

        'Find the segments matching the active element index and indicate the active segment
        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            DrawSectionIndicator(graphics, zoom, sectionSegment)
        Next

        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            If sectionSegment.SectionIndex = activeSection.Index Then
                DrawSectionIndicator(graphics, zoom, sectionSegment)
            End If
        Next

        If activeSection IsNot Nothing Then
            If activeSection.SectionType = SectionTypeEnumeration.TwoColumn Then
                ' Determine which segment is active
                For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
                    If sectionSegment.SectionIndex = activeSection.Index Then
                        ' ActiveSegmentColumnIndex must be a valid index into this segment's
                        ' Columns, because it is used directly.
                        If sectionSegment.Columns.Count > 0 Then

                            ' Draw arrow or arrows indicating active column
                            DrawActiveColumnIndicator(graphics, zoom, sectionSegment.Columns(activeSection.ActiveSegmentColumnIndex), activeSection.ActiveSegmentColumnIndex)
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' The colours are chosen as follows. When a section is the selected object, that section is
    ''' steel blue and the rest light grey. Otherwise the active section is orchid and the rest
    ''' light grey. Each column then gets a dotted outline, and a bracket is drawn in the left
    ''' margin spanning the segment's height.
    ''' </summary>
    Public Sub DrawSectionIndicator(graphics As System.Drawing.Graphics, zoom As Single, sectionSegment As PageSectionSegment)
        'Draws a shape to indicate
        If graphics Is Nothing Then Throw New System.ArgumentNullException("graphics")

        'Define colors lightGray outline, active = orchid, selected = steelblue, selected and active = steelblue
        Dim penColor As System.Drawing.Color

        Dim activeSection As Section = AcquireActiveDataSection()
        ' The Index of SelectedObject is compared with SectionIndex only when the selected object
        ' is a section.
        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            If sectionSegment.SectionIndex = DocumentData.SelectedObject.Index Then
                penColor = System.Drawing.Color.SteelBlue
            Else
                penColor = System.Drawing.Color.LightGray
            End If
        Else
            If sectionSegment.SectionIndex = activeSection.Index Then
                penColor = System.Drawing.Color.Orchid
            Else
                penColor = System.Drawing.Color.LightGray
            End If
        End If

        ' Draw column outline
        Dim pen As System.Drawing.Pen
        For Each column As PageSectionColumn In sectionSegment.Columns
            Dim colLeft As Integer = column.Left * zoom
            Dim colTop As Integer = column.Top * zoom
            Dim colWidth As Integer = column.Width * zoom
            Dim colHeight As Integer = column.Height * zoom

            pen = New System.Drawing.Pen(System.Drawing.Color.DarkGray, 1)
            ' The dash pattern is in pen-width units: a 1-unit dash followed by a 2-unit gap.
            pen.DashPattern = {1, 2}
            Dim colOutline As New System.Drawing.Rectangle(colLeft, colTop, colWidth, colHeight)
            graphics.DrawRectangle(pen, colOutline)
            pen.Dispose()
        Next

        ' The bracket pen stays 2 pixels wide at every zoom, while its positions are scaled.
        pen = New System.Drawing.Pen(penColor, 2)

        'Draw the border
        Dim bLineX1 As Single = 6 * zoom
        ' The three lines form a bracket: a top arm from x 6 to 16, a vertical spine at x 6, and a
        ' bottom arm, all in unscaled units. At zoom 2 the spine sits at pixel 12.
        Dim bLineX2 As Single = 16 * zoom
        Dim bLineY1 As Single = sectionSegment.Top * zoom
        Dim bLineY2 As Single = sectionSegment.Top * zoom
        graphics.DrawLine(pen, bLineX1, bLineY1, bLineX2, bLineY2)
        'Draw the border
        bLineX1 = 6 * zoom
        bLineX2 = 6 * zoom
        bLineY1 = sectionSegment.Top * zoom
        bLineY2 = (sectionSegment.Top + sectionSegment.Height) * zoom
        graphics.DrawLine(pen, bLineX1, bLineY1, bLineX2, bLineY2)
        'Draw bottom border
        bLineX1 = 6 * zoom
        bLineX2 = 16 * zoom
        bLineY1 = (sectionSegment.Top + sectionSegment.Height) * zoom
        bLineY2 = (sectionSegment.Top + sectionSegment.Height) * zoom
        graphics.DrawLine(pen, bLineX1, bLineY1, bLineX2, bLineY2)

        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Uses only its arguments, so it can be Shared. Column 0 gets arrows on its left pointing
    ''' right, and any other column gets arrows on its right pointing left. The unscaled column
    ''' height sets the count: one centred arrow below 50, top and bottom from 50 to 200, and top,
    ''' middle and bottom above 200. For example, Top 100 and Height 300 put arrows at y 100, 242
    ''' and 384.
    ''' </summary>
    Public Shared Sub DrawActiveColumnIndicator(graphics As System.Drawing.Graphics, zoom As Single, column As PageSectionColumn, columnIndex As Integer)
        If graphics Is Nothing Then Throw New System.ArgumentNullException("graphics")
        If column Is Nothing Then Throw New System.ArgumentNullException("column")

        Dim triangleHeight As Integer = 9
        Dim triangleBase As Integer = 16
        Dim triangleX As Integer

        Dim triangleY As Integer
        Dim pointLeft As Boolean
        ' Left edge
        If columnIndex = 0 Then
            ' triangleX is the base edge, so the tip lands at Left - 5. Left 60 gives a base at 46
            ' and a tip at 55.
            triangleX = column.Left - triangleHeight - 5
        Else
            ' The base sits beyond the tip, so the tip of a left-pointing arrow stops at Left +
            ' Width + 5, the same 5-unit gap as on the left side.
            triangleX = column.Left + column.Width + 5 + triangleHeight
            triangleY = column.Top
            pointLeft = True
        End If
        Dim height As Integer = column.Height

        ' The thresholds are tested against the unscaled height, so the number of arrows does not
        ' change with zoom.
        If height < 50 Then
            triangleY = column.Top + column.Height \ 2 - triangleBase \ 2
            DrawArrow(graphics, zoom, triangleX, triangleY, triangleHeight, triangleBase, pointLeft)
        ElseIf height >= 50 AndAlso height <= 200 Then
            triangleY = column.Top
            DrawArrow(graphics, zoom, triangleX, triangleY, triangleHeight, triangleBase, pointLeft)
            ' The arrow spans triangleBase vertically, so subtracting triangleBase aligns its
            ' lower corner with the column bottom.
            triangleY = column.Top + column.Height - triangleBase
            DrawArrow(graphics, zoom, triangleX, triangleY, triangleHeight, triangleBase, pointLeft)

        ElseIf height > 200 Then
            triangleY = column.Top
            DrawArrow(graphics, zoom, triangleX, triangleY, triangleHeight, triangleBase, pointLeft)
            triangleY = column.Top + column.Height \ 2 - triangleBase \ 2
            DrawArrow(graphics, zoom, triangleX, triangleY, triangleHeight, triangleBase, pointLeft)
            triangleY = column.Top + column.Height - triangleBase
            DrawArrow(graphics, zoom, triangleX, triangleY, triangleHeight, triangleBase, pointLeft)
        End If
    End Sub

    ''' <summary>
    ''' Fills an isosceles triangle. (startX, startY) is the upper corner of a vertical base
    ''' triangleBase long, and the tip lies triangleHeight to the right or left at half the base.
    ''' With start (46, 100), height 9, base 16 and zoom 1, the points are (46,100), (55,108) and
    ''' (46,116).
    ''' </summary>
    Public Shared Sub DrawArrow(graphics As System.Drawing.Graphics, zoom As Single, startX As Integer, startY As Integer, triangleHeight As Integer, triangleBase As Integer, pointLeft As Boolean)
        If graphics Is Nothing Then Throw New System.ArgumentNullException("graphics")
        Dim arrowBrush As New System.Drawing.SolidBrush(System.Drawing.Color.SteelBlue)

        Dim startHighX As Integer
        Dim startHighY As Integer
        Dim endPointX As Integer
        Dim endPointY As Integer
        Dim halfBase As Integer = triangleBase \ 2
        ' The path is disposed by Using, while the brush is disposed explicitly afterwards.
        Using path As New System.Drawing.Drawing2D.GraphicsPath
            If pointLeft = False Then
                ' Arrow points right
                'Line 1
                startHighX = startX * zoom
                startHighY = startY * zoom
                endPointX = (startX + triangleHeight) * zoom
                endPointY = (startY + halfBase) * zoom
                path.AddLine(startHighX, startHighY, endPointX, endPointY)
                'Line 2
                startHighX = (startX + triangleHeight) * zoom
                startHighY = (startY + halfBase) * zoom
                endPointX = startX * zoom
                endPointY = (startY + triangleBase) * zoom
                path.AddLine(startHighX, startHighY, endPointX, endPointY)
            Else
                ' Arrow points left
                'Line 1
                startHighX = startX * zoom
                startHighY = startY * zoom
                endPointX = (startX - triangleHeight) * zoom
                endPointY = (startY + halfBase) * zoom
                path.AddLine(startHighX, startHighY, endPointX, endPointY)
                'Line 2
                startHighX = (startX - triangleHeight) * zoom
                startHighY = (startY + halfBase) * zoom
                endPointX = startX * zoom
                endPointY = (startY + triangleBase) * zoom
                path.AddLine(startHighX, startHighY, endPointX, endPointY)
            End If

            ' Close and fill triangle(s)
            path.CloseFigure()
            ' CloseFigure adds the third edge back to the start point, giving FillPath a closed
            ' triangle.
            graphics.FillPath(arrowBrush, path)
        End Using
        arrowBrush.Dispose()
    End Sub

    ''' <summary>
    ''' The header and footer zones are checked first. After that the click is hit-tested from
    ''' section segment to column, element segment and item. The element is fetched from the active
    ''' data section by the item's ElementIndex; the clicked segment's SectionIndex is not
    ''' consulted.
    ''' </summary>
    Private Sub EditExercise(pageIndex As Integer, x As Integer, y As Integer, shiftDown As Boolean)

        Dim activeElement As Element = Nothing
        Dim activeSegment As PageSectionSegment = Nothing
        Dim activeColumn As PageSectionColumn = Nothing
        Dim activeElementSegment As PageElementSegment = Nothing
        Dim activeItem As Item = Nothing
        Dim page As Page = DocumentPages.Pages(pageIndex)
        Dim zoomFactor As Single = Zoom * 0.01

        ' Check for header
        If y < (page.InsideTop + page.HeaderHeight - 15) * zoomFactor Then
            ' The header zone ends 15 units above the header's bottom. With InsideTop 50,
            ' HeaderHeight 60 and Zoom 100, any y below 95 opens the header dialog (True).
            FormWorkspace.OpenHeaderFooterDialog(True)
            Exit Sub
        End If

        ' Check for footer
        If y > (page.InsideTop + page.InsideHeight - page.FooterHeight + 10) * zoomFactor Then
            ' The footer zone starts 10 units below the top of the footer. The False argument
            ' selects the footer.
            FormWorkspace.OpenHeaderFooterDialog(False)
            Exit Sub
        End If

        ' The loops reuse the variables declared above as iterators, and no match ends them early.
        ' Only an item case that exits the Sub stops the search.
        For Each activeSegment In page.SectionSegments
            If y > activeSegment.Top * zoomFactor And y < (activeSegment.Top + activeSegment.Height) * zoomFactor Then
                For Each activeColumn In activeSegment.Columns
                    If x > activeColumn.Left * zoomFactor And x < (activeColumn.Left + activeColumn.Width) * zoomFactor Then
                        For Each activeElementSegment In activeColumn.ElementSegments
                            If y >= activeElementSegment.Top * zoomFactor And y <= (activeElementSegment.Top + activeElementSegment.Height) * zoomFactor And x >= activeElementSegment.Left * zoomFactor And x <= (activeElementSegment.Left + activeElementSegment.Width) * zoomFactor Then
                                For Each activeItem In activeElementSegment.Items
                                    'Locate active item type;
                                    'Open element edit dialog if mouse is over text or image
                                    If x > activeItem.Left * zoomFactor And x < (activeItem.Left + activeItem.Width) * zoomFactor Then
                                        ' Item bounds are strict on both axes, unlike the
                                        ' inclusive element segment test above.
                                        If y > activeItem.Top * zoomFactor And y < (activeItem.Top + activeItem.Height) * zoomFactor Then
                                            Select Case activeItem.ItemType
                                                Case ItemTypeEnumeration.Exercise, ItemTypeEnumeration.Image, ItemTypeEnumeration.TextLine

                                                    Try
                                                        activeElement = AcquireActiveDataSection.DataElements(activeItem.ElementIndex)
                                                    Catch ex As System.ArgumentOutOfRangeException
                                                        Exit Sub
                                                    End Try

                                                    'Invoke edit element dialog
                                                    Dim isChanged As Boolean
                                                    ' Design elements are edited through the
                                                    ' ButtonEditElement1 property id rather than the
                                                    ' clicked item.
                                                    If activeElement.ElementType = ElementTypeEnumeration.DesignElement Then
                                                        isChanged = activeElement.EditItem(PropertyIdEnumeration.ButtonEditElement1)
                                                    Else
                                                        isChanged = activeElement.EditItem(activeItem)
                                                    End If

                                                    ' The rebuild and grid refresh happen only when the
                                                    ' editor reports a change. Either way, the Sub then
                                                    ' exits.
                                                    If isChanged Then
                                                        'Reflect changes
                                                        RefreshActiveElementAndBuild()
                                                        MyPropertyGrid1.Refresh()
                                                    End If
                                                    Exit Sub 'Success
                                                ' An in-range Instructions item is fetched but no
                                                ' editor opens, and the method exits.
                                                Case ItemTypeEnumeration.Instructions

                                                    ' Instructions are available for editing from data elements
                                                    Try
                                                        activeElement = AcquireActiveDataSection.DataElements(activeItem.ElementIndex)
                                                    Catch ex As System.ArgumentOutOfRangeException
                                                        Exit Sub
                                                    End Try

                                                    Exit Sub

                                                ' AnswerBank and ElementInfo items do nothing, so
                                                ' the search continues with the remaining items and
                                                ' segments.
                                                Case ItemTypeEnumeration.AnswerBank


                                                Case ItemTypeEnumeration.ElementInfo

                                            End Select
                                        End If
                                    End If


                                Next
                            End If
                        Next
                    End If
                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Falls back to DesignElement when there is no active section or element.
    ''' </summary>
    Private Function GetActiveElementType() As ElementTypeEnumeration
        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return ElementTypeEnumeration.DesignElement
        Dim activeElement As Element = activeSection.AcquireActiveDataElement
        If activeElement Is Nothing Then Return ElementTypeEnumeration.DesignElement
        Return activeElement.ElementType
    End Function

    ''' <summary>
    ''' Returns 0 when there is no active section, no active element, or no display section at the
    ''' active data section's index. A two-column element with a nonzero AssignedColumnIndex gets
    ''' the width of display column 1; everything else gets column 0.
    ''' </summary>
    Public Function AcquireActiveColumnWidth() As Integer
        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return 0
        Dim activeElement As Element = activeSection.AcquireActiveDataElement
        If activeElement Is Nothing Then Return 0
        ' The display sections are built in the order of the data sections. In a two-column
        ' section an element whose column index is not 0 is placed in the second column.
        Dim activeDisplaySection As DisplaySection
        Try
            activeDisplaySection = DocumentDisplay.Sections(DocumentData.ActiveDataSectionIndex)
        Catch ex As ArgumentOutOfRangeException
            Return 0
        End Try
        If activeSection.SectionType = SectionTypeEnumeration.TwoColumn AndAlso activeElement.AssignedColumnIndex <> 0 Then
            Return activeDisplaySection.Columns(1).Width
        End If
        Return activeDisplaySection.Columns(0).Width
    End Function

    ''' <summary>
    ''' The dialog works on a clone of the current fonts, so cancelling leaves AppSettings
    ''' untouched. On OK a clone of the new fonts replaces the settings, and the apply options are
    ''' captured before the form is disposed.
    ''' </summary>
    Public Sub EditGlobalFonts()
        Dim globalFontApplies As GlobalFontApplies = Nothing
        Dim DialogResult As DialogResult
        Using globalFontForm As New FormGlobalFont
            globalFontForm.CurrentDefaultFonts = CType(FormWorkspace.AppSettings.MyDocumentFonts.Clone, DocumentFonts)
            DialogResult = globalFontForm.ShowDialog()
            If DialogResult = Windows.Forms.DialogResult.OK Then
                'Use new fonts throughout the app
                FormWorkspace.AppSettings.MyDocumentFonts = CType(globalFontForm.NewDefaultFonts.Clone, DocumentFonts)
                globalFontApplies = globalFontForm.MyGlobalFontApplies
            End If
        End Using

        ' Pause the app so it allows the cursor to respond to glass ghost drawing
        Utilities.PauseForEvents(100)

        ' globalFontApplies stays Nothing unless OK was pressed and the dialog supplied options,
        ' so only an accepted dialog applies changes, after the pause.
        If globalFontApplies IsNot Nothing Then
            ApplyGlobalFontChanges(globalFontApplies)
        End If
    End Sub

End Class
