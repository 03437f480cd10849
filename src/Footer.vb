' Lays out and draws a page footer from FooterProperties. The footer holds up to six text fields
' in two rows (fields 1 to 3 on top, 4 to 6 below, each left, center or right), an optional
' picture and an optional line above the text. Build must run first: it stores the inner page
' geometry, creates the labels, replaces date, file name, serial and version tags, places
' everything upward from the bottom of the inner page and sets Height. SetPageNumber and
' SetTotalPageCount then fill page tags into those labels, and Draw paints the result. Clone and
' Dispose cover the labels, line and picture this object holds.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Components

Public Class Footer
    Implements IDisposable, ICloneable

    'Fields
    Private m_labels As New XLabelCollection
    Private m_myLine As New XLine
    Private m_visible As Boolean
    Private m_picture As New XPicture
    ''' <summary>
    ''' Number shown on the first page; SetPageNumber adds it to every page number.
    ''' </summary>
    Private m_startPageCountFrom As Integer

    ''' <summary>
    ''' Kept from Build for the later page tag insertions, which need them to place the changed
    ''' labels.
    ''' </summary>
    Private m_innerPageWidth As Integer
    Private m_innerPageLeft As Integer

    'Properties
    Private _height As Int32
    ''' <summary>
    ''' Total footer height measured up from the bottom of the inner page, set by Build; it is 0
    ''' when the footer is hidden.
    ''' </summary>
    Public Property Height() As Int32
        Get
            Return _height
        End Get
        Set(ByVal Value As Int32)
            _height = Value
        End Set
    End Property

    Private _startPage As Int32
    Public Property StartPage() As Int32
        Get
            Return _startPage
        End Get
        Set(ByVal Value As Int32)
            _startPage = Value
        End Set
    End Property

    'Public methods
    Public Sub Build(innerPageLeft As Integer, innerPageBottom As Integer, innerPageWidth As Integer, myProperties As FooterProperties, myFilePath As String, myFileName As String, serialNumber As String, versionNumber As String)

        ' Build throws ArgumentNullException when no properties are given.
        If myProperties Is Nothing Then Throw New System.ArgumentNullException("myProperties")

#Region " Properties "
        Dim deltaHeight As Integer              'net change in footer height from bottom of inner page

        ' Geometry and start page are stored before the visibility check, so SetPageNumber and
        ' SetTotalPageCount still have them when the footer is hidden.
        m_innerPageWidth = innerPageWidth
        m_innerPageLeft = innerPageLeft

        m_startPageCountFrom = myProperties.CountFromPage

        'set visibility
        If myProperties.Visible = False Then

            ' A hidden footer takes no height. Labels from an earlier Build stay in m_labels, but
            ' Draw skips them.
            Height = 0
            m_visible = False
            Exit Sub

        End If

        m_visible = True

        Dim imageVisible As Boolean = False
        Dim thisPictureHeight As Integer        'in pixels
        Dim thisPictureWidth As Integer         'in pixels

        If myProperties.Picture.PictureVisible Then
            If myProperties.Picture.Image Is Nothing = False Then
                m_picture.Visible = True

                m_picture.Image = ImageUtilities.GetClonedImage(myProperties.Picture.Image)
                imageVisible = True

                'update pictures in footer
                m_picture.Height = myProperties.Picture.FrameHeight
                ' Scales the picture to the frame height and keeps its aspect ratio: a 200 by 100
                ' image in a 40-pixel frame becomes 80 wide.
                m_picture.Width = CInt(m_picture.Image.Width / m_picture.Image.Height * myProperties.Picture.FrameHeight)

                thisPictureWidth = m_picture.Width
                thisPictureHeight = m_picture.Height

                Select Case myProperties.Picture.PictureAlign
                    Case Enumerations.AlignmentEnumeration.Left
                        m_picture.Alignment = "Left"
                        m_picture.Left = innerPageLeft
                    Case Enumerations.AlignmentEnumeration.Right
                        m_picture.Alignment = "Right"
                        m_picture.Left = innerPageLeft + innerPageWidth - thisPictureWidth
                    Case Enumerations.AlignmentEnumeration.Center
                        m_picture.Alignment = "Center"
                        ' Centered using integer halves: left 50, width 600 and a picture 80 wide
                        ' give 50 + 300 - 40 = 310.
                        m_picture.Left = innerPageLeft + innerPageWidth \ 2 - thisPictureWidth \ 2
                End Select

            Else
                m_picture.Visible = False
            End If
        Else
            m_picture.Visible = False
        End If

        Dim aLabel As XLabel

        m_labels.Clear()

        Dim bottomBuffer As Integer
        Dim inBoxHeight As Integer
        Dim oddRowHeight As Integer
        Dim evenRowHeight As Integer
        Dim topOddRowOffset As Integer
        Dim topEvenRowOffset As Integer
        Dim rowIndex As Integer
        Dim picTop As Integer
        Dim floor As Integer

        Dim topRowHasText As Boolean = False
        Dim bottomRowHasText As Boolean = False

        Dim fieldIndex As Integer
        For fieldIndex = 0 To 5
            aLabel = New XLabel
            ' Each label gets a Font of its own, built from the field font's name, size and style.
            aLabel.Font = New Font(myProperties.Fields.FieldFont.Name, myProperties.Fields.FieldFont.Size, myProperties.Fields.FieldFont.Style)
            aLabel.Color = myProperties.Fields.FieldColor
            ' The list order matters, because later code reads labels by index 0 to 5 and places
            ' them by that index.
            Select Case fieldIndex
                Case 0
                    aLabel.Text = myProperties.Fields.Field1
                    aLabel.Alignment = StringAlignment.Near
                    ' A row counts as having text if any of its three fields is non-empty. A row
                    ' without text later gets zero height and takes no space.
                    If aLabel.Text <> String.Empty Then topRowHasText = True
                Case 1
                    aLabel.Text = myProperties.Fields.Field2
                    aLabel.Alignment = StringAlignment.Center
                    If aLabel.Text <> String.Empty Then topRowHasText = True
                Case 2
                    aLabel.Text = myProperties.Fields.Field3
                    aLabel.Alignment = StringAlignment.Far
                    If aLabel.Text <> String.Empty Then topRowHasText = True
                Case 3
                    aLabel.Text = myProperties.Fields.Field4
                    aLabel.Alignment = StringAlignment.Near
                    If aLabel.Text <> String.Empty Then bottomRowHasText = True
                Case 4
                    aLabel.Text = myProperties.Fields.Field5
                    aLabel.Alignment = StringAlignment.Center
                    If aLabel.Text <> String.Empty Then bottomRowHasText = True
                Case 5
                    aLabel.Text = myProperties.Fields.Field6
                    aLabel.Alignment = StringAlignment.Far
                    If aLabel.Text <> String.Empty Then bottomRowHasText = True
            End Select
            m_labels.Add(aLabel)
        Next

        'set date
        StringUtilities.InsertDate(m_labels)

        'get file name if applicable
        myProperties.HasFileTag = StringUtilities.HasFileTag(m_labels)
        ' The tag flags are written back into myProperties, so Build also changes the properties
        ' object. The file name is inserted only when a file tag was found.
        If myProperties.HasFileTag Then StringUtilities.InsertFileName(myFilePath, myFileName, m_labels)

        'get serial number if applicable
        myProperties.HasSerialNumberTag = StringUtilities.HasSerialNumberTag(m_labels)
        ' Serial and version values are inserted with the stored width and left, so the labels
        ' they change can be placed again.
        If myProperties.HasSerialNumberTag Then StringUtilities.HeaderFooterInsertTagValue("<sn>", serialNumber, m_labels, m_innerPageWidth, m_innerPageLeft)

        'get version number if applicable
        myProperties.HasVersionTag = StringUtilities.HasVersionNumberTag(m_labels)
        If myProperties.HasVersionTag Then StringUtilities.HeaderFooterInsertTagValue("<v>", versionNumber, m_labels, m_innerPageWidth, m_innerPageLeft)


        'determine dimensions
        inBoxHeight = StringUtilities.GetSingleLineStringHeight("A", m_labels(0).Font)

        ' One line height, measured from label 0's font, serves both rows because all six labels
        ' share one font description.
        If topRowHasText Then
            oddRowHeight = inBoxHeight
        End If

        If bottomRowHasText Then
            evenRowHeight = inBoxHeight
        End If

        For Each aLabel In m_labels
            ' Widths are measured after the tag replacements above, so they reflect the inserted
            ' text.
            aLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(aLabel.Text, aLabel.Font))
        Next

        'correct for margin
        If imageVisible Then

            'correct for bottom buffer
            If myProperties.Picture.PictureAlign = Enumerations.AlignmentEnumeration.Left Then
                ' The bottom row is treated as overlapping a left picture unless field 4 is empty
                ' and field 6 fits beside the picture, or whenever half of field 5 is wider than
                ' half the page minus the picture. With width 600, picture 80, field 4 empty,
                ' field 6 300 wide and field 5 200 wide: 300 <= 520 and 100 <= 220, so only the
                ' top row is then tested the same way.
                If Not (m_labels(3).Text = String.Empty AndAlso m_labels(5).Width <= innerPageWidth - thisPictureWidth) OrElse m_labels(4).Width / 2 > innerPageWidth / 2 - thisPictureWidth Then
                    ' Raising both rows by their combined height puts all the text above the
                    ' picture. Raising them by the top row height alone, as below, lifts only the
                    ' top row clear of it.
                    bottomBuffer += (oddRowHeight + evenRowHeight)
                Else
                    If Not (m_labels(0).Text = String.Empty AndAlso m_labels(2).Width <= innerPageWidth - thisPictureWidth) OrElse m_labels(1).Width / 2 > innerPageWidth / 2 - thisPictureWidth Then
                        bottomBuffer += oddRowHeight
                    End If
                End If
            End If
            If myProperties.Picture.PictureAlign = Enumerations.AlignmentEnumeration.Center Then
                ' For a centered picture the center field must be empty, and the left and right
                ' fields must each fit in half the page minus half the picture.
                If Not (m_labels(4).Text = String.Empty AndAlso m_labels(3).Width <= innerPageWidth / 2 - thisPictureWidth / 2) OrElse m_labels(5).Width > innerPageWidth / 2 - thisPictureWidth / 2 Then
                    bottomBuffer += (oddRowHeight + evenRowHeight)
                Else
                    If Not (m_labels(1).Text = String.Empty AndAlso m_labels(0).Width <= innerPageWidth / 2 - thisPictureWidth / 2) OrElse m_labels(2).Width > innerPageWidth / 2 - thisPictureWidth / 2 Then
                        bottomBuffer += oddRowHeight
                    End If
                End If
            End If
            If myProperties.Picture.PictureAlign = Enumerations.AlignmentEnumeration.Right Then
                ' Mirrors the left-picture test with the left and right fields swapped.
                If Not (m_labels(5).Text = String.Empty AndAlso m_labels(3).Width <= innerPageWidth - thisPictureWidth) OrElse m_labels(4).Width / 2 > innerPageWidth / 2 - thisPictureWidth Then
                    bottomBuffer += (oddRowHeight + evenRowHeight)
                Else
                    If Not (m_labels(2).Text = String.Empty AndAlso m_labels(0).Width <= innerPageWidth - thisPictureWidth) OrElse m_labels(1).Width / 2 > innerPageWidth / 2 - thisPictureWidth Then
                        bottomBuffer += oddRowHeight
                    End If
                End If
            End If
        End If

        'set labels
        If imageVisible = False Then
            'default
            topOddRowOffset = innerPageBottom - (oddRowHeight + evenRowHeight)
            ' Without a picture the two rows are stacked so that the bottom row ends at
            ' innerPageBottom.
            topEvenRowOffset = topOddRowOffset + oddRowHeight
            deltaHeight = oddRowHeight + evenRowHeight
        Else
            'update Height and labels for picture
            If thisPictureHeight < oddRowHeight + evenRowHeight Then
                ' A picture shorter than the text is aligned with the top of the top row.
                topOddRowOffset = innerPageBottom - (oddRowHeight + evenRowHeight)
                topEvenRowOffset = topOddRowOffset + oddRowHeight
                picTop = topOddRowOffset
                deltaHeight = oddRowHeight + evenRowHeight
            Else
                ' A taller picture sits on innerPageBottom and the rows start at its top. With
                ' rows 15 high and a 40-pixel picture, picTop and the top row are at bottom - 40,
                ' the bottom row is at bottom - 25, and the height is 40.
                picTop = innerPageBottom - thisPictureHeight
                topOddRowOffset = picTop
                topEvenRowOffset = picTop + oddRowHeight
                deltaHeight = thisPictureHeight
            End If
        End If

        ' picTop stays 0 when no picture is shown.
        m_picture.Top = picTop

        'adjust for extra spacing
        topOddRowOffset -= bottomBuffer
        ' The buffer raises both rows and adds to the height, while the picture keeps its place.
        topEvenRowOffset -= bottomBuffer
        deltaHeight += bottomBuffer

        'offset labels
        For Each aLabel In m_labels
            ' rowIndex walks the labels in list order: 0 to 2 go in the top row and 3 to 5 in the
            ' bottom row, each near, centered or far. For centering, left 50, width 600 and a
            ' label 100 wide give 50 + 250 = 300.
            Select Case rowIndex
                Case 0
                    aLabel.Left = innerPageLeft
                    aLabel.Top = topOddRowOffset
                    aLabel.Height = oddRowHeight
                Case 1
                    aLabel.Left = innerPageLeft + (innerPageWidth - aLabel.Width) \ 2
                    aLabel.Top = topOddRowOffset
                    aLabel.Height = oddRowHeight
                Case 2
                    aLabel.Left = innerPageLeft + innerPageWidth - aLabel.Width
                    aLabel.Top = topOddRowOffset
                    aLabel.Height = oddRowHeight
                Case 3
                    aLabel.Left = innerPageLeft
                    aLabel.Top = topEvenRowOffset
                    aLabel.Height = evenRowHeight
                Case 4
                    aLabel.Left = innerPageLeft + (innerPageWidth - aLabel.Width) \ 2
                    aLabel.Top = topEvenRowOffset
                    aLabel.Height = evenRowHeight
                Case 5
                    aLabel.Left = innerPageLeft + innerPageWidth - aLabel.Width
                    aLabel.Top = topEvenRowOffset
                    aLabel.Height = evenRowHeight
            End Select
            rowIndex += 1
        Next

        ' floor is the top of the raised text block, and the line is placed above it.
        floor = topOddRowOffset

#End Region

#Region " Lines "
        m_myLine.Visible = myProperties.Line.Visible
        m_myLine.Width = myProperties.Line.LineWidth
        m_myLine.Color = myProperties.Line.LineColor
        m_myLine.X1 = innerPageLeft
        m_myLine.X2 = innerPageLeft + innerPageWidth
        ' The line sits its half width plus the line padding above floor: floor 700, width 2 and
        ' padding 3 give 696.
        m_myLine.Y1 = CType(floor - (m_myLine.Width / 2 + myProperties.Line.LinePadding), Int32)
        m_myLine.Y2 = CType(floor - (m_myLine.Width / 2 + myProperties.Line.LinePadding), Int32)

        Dim footerLineHeight As Single
        If m_myLine.Visible Then
            footerLineHeight = m_myLine.Width
        Else
            footerLineHeight = 0
        End If

        ' Footer padding and line padding are added whether or not the line is visible; only the
        ' line width depends on visibility.
        deltaHeight = CType(deltaHeight + (footerLineHeight + myProperties.Padding + myProperties.Line.LinePadding), Int32)

#End Region

        Height = deltaHeight

    End Sub

    Public Sub SetPageNumber(pageNumber As Integer)
        Dim myPageNumber As Integer
        ' The start value shifts the numbering: page 1 with CountFromPage 5 shows 5.
        myPageNumber = pageNumber + m_startPageCountFrom - 1

        ' Relies on the geometry stored by Build, so Build must have run first.
        StringUtilities.InsertPageNumber(myPageNumber, m_labels, m_innerPageLeft, m_innerPageWidth)

    End Sub

    Public Sub SetTotalPageCount(pageCount As Integer)

        ' The total is passed as it is, not shifted by the start value.
        StringUtilities.InsertTotalPageCount(pageCount, m_labels, m_innerPageLeft, m_innerPageWidth)

    End Sub

    Public Sub Draw(myGraphics As Graphics, zoom As Single, leftOffset As Integer, topOffset As Integer, stringFormat As StringFormat, toPrinter As Boolean)
        If myGraphics Is Nothing Then Throw New System.ArgumentNullException("myGraphics")

        ' Items are drawn as picture, labels, line, so text paints over the picture. XPicture.Draw
        ' takes zoom before the offsets, while the label and line calls take it after.
        If m_visible Then
            'draw picture
            If m_picture.Visible Then
                m_picture.Draw(myGraphics, zoom, leftOffset, topOffset)
            End If

            'draw labels
            Dim aLabel As XLabel

            For Each aLabel In m_labels
                aLabel.Draw(myGraphics, leftOffset, topOffset, zoom, stringFormat, False, toPrinter)
            Next

            'draw lines
            If m_myLine.Visible Then m_myLine.Draw(myGraphics, leftOffset, topOffset, zoom)
        End If
    End Sub

    'Implements IDisposable
#Region " IDisposable Support "
    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the labels, line and picture the first time only; later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If m_labels Is Nothing = False Then m_labels.Dispose()
                If m_myLine Is Nothing = False Then m_myLine.Dispose()
                If m_picture Is Nothing = False Then m_picture.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Clones the Footer object
    ''' </summary>
    ''' <returns>A copy of the Footer</returns>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newFooter As Footer
        ' MemberwiseClone copies the geometry, start page, visibility and height. The labels, line
        ' and picture are then replaced by the results of their own Clone methods instead of the
        ' copied references.
        newFooter = CType(MemberwiseClone(), Footer)

        newFooter.m_labels = CType(m_labels.Clone, XLabelCollection)
        newFooter.m_myLine = CType(m_myLine.Clone, XLine)
        newFooter.m_picture = CType(m_picture.Clone, XPicture)

        Return newFooter
    End Function
End Class
