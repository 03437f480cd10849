Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Components

''' <summary>
''' This class lays out a header band made of an optional picture, two rows of three labels and a
''' rule. Build must run before Draw, SetPageNumber and SetTotalPageCount.
''' </summary>
Public Class Header
    Implements IDisposable, ICloneable
#Region "PROPERTIES"
    Private m_labels As XLabelCollection = New XLabelCollection
    Private m_myLine As XLine = New XLine
    Private m_visible As Boolean
    Private m_picture As XPicture = New XPicture
    Private m_startPageCountFrom As Integer
    Private m_innerPageWidth As Integer
    Private m_innerPageLeft As Integer

    ' this stores the composite height of this header, it is updated immediately after
    ' the Build() function is called
    Public Property Height As Integer

    ' this is the value it starts the second part number with - 2 here means it will number 2,3,4,5 ...
    Public Property StartPage As Integer
#End Region

#Region "PUBLIC FUNCTIONS"
    Public Sub Build(innerPageLeft As Integer, innerPageTop As Integer, innerPageWidth As Integer, myProperties As HeaderProperties, myFilepath As String, myFileName As String, serialNumber As String, versionNumber As String)
        If myProperties Is Nothing Then Throw New ArgumentNullException(NameOf(myProperties))
        m_innerPageWidth = innerPageWidth
        m_innerPageLeft = innerPageLeft

        ' This is stored before the visibility check, so SetPageNumber uses the current offset
        ' even for a hidden header.
        m_startPageCountFrom = myProperties.CountFromPage

        ' if not visible, then do nothing
        If myProperties.Visible = False Then
            ' A hidden header reports zero height, and Draw then draws nothing.
            Height = 0
            m_visible = False
            Exit Sub
        End If

        m_visible = True

        ' the labels in this are laid out using the row/line approach of a simple grid

        ' store the picture's height.  It isn't really part of the grid
        ' its height is bounded by 2 lines of numbers however
        Dim pictureWidth As Integer
        Dim pictureHeight As Integer

        '###################################################################################################################################
        ' store if any text is entered in left, centre, right slots for both top and bottom fields
        ' then use this to determine if there is the need to allow the empty line to display or not
        '###################################################################################################################################
        Dim topRowHasText As Boolean
        Dim bottomRowHasText As Boolean
        ' deal with the picture
        Dim pictureVisible As Boolean

        '#################################################################################
        ' set up the picture
        '#################################################################################
        If myProperties.Picture.PictureVisible = True Then
            '#################################################################################
            ' we have a valid image loaded into our picture property object already, 
            ' so, we retrieve a "cloned" version of the header image from that -
            ' this handles the need for us to access the currently rendered header picture 
            ' for the thumbnail (render panel) img
            '#################################################################################
            If myProperties.Picture.Image IsNot Nothing Then
                m_picture.Visible = True
                m_picture.Image = ImageUtilities.GetClonedImage(myProperties.Picture.Image)
                pictureVisible = True
                ' first ensure that the Picture object has the height and width correctly specified
                ' Height will be set to the same value as FrameHeight in afore mentioned object
                m_picture.Height = myProperties.Picture.FrameHeight
                ' The width keeps the image's aspect ratio. A 300 x 100 image with a FrameHeight
                ' of 50 gives a width of 150. The division is floating, so a zero image height
                ' makes CInt throw an OverflowException.
                m_picture.Width = CInt(m_picture.Image.Width / m_picture.Image.Height * myProperties.Picture.FrameHeight)
                ' set the height for the picture overall using this which is presented to 
                ' the user for selection between the top and bottom settings for the picture 
                pictureWidth = m_picture.Width
                ' this will almost certainly *not* be the same as the FrameHeight 
                ' used above ie as specified by user, this used for the picture object 
                ' itself, as this includes border thickness when specified
                pictureHeight = m_picture.Height + 2

                '#################################################################################
                ' common settings
                '#################################################################################
                m_picture.Top = innerPageTop

                '#################################################################################
                ' set the Picture's left setting according to user requested alignment
                '#################################################################################
                Select Case myProperties.Picture.PictureAlign
                    ' For any other alignment value, Left and Alignment keep whatever the reused
                    ' picture object last held.
                    Case AlignmentEnumeration.Left
                        m_picture.Alignment = "Left"
                        m_picture.Left = innerPageLeft
                    Case AlignmentEnumeration.Right
                        m_picture.Alignment = "Right"
                        m_picture.Left = innerPageLeft + innerPageWidth - pictureWidth
                    Case AlignmentEnumeration.Center
                        m_picture.Alignment = "Center"
                        ' Integer division is used here. A left of 100, width 600 and picture 150
                        ' gives 100 + 300 - 75 = 325.
                        m_picture.Left = innerPageLeft + innerPageWidth \ 2 - pictureWidth \ 2
                End Select
            Else
                m_picture.Visible = False
            End If
        Else
            m_picture.Visible = False
        End If

        '####################################################
        ' handle the creation and inserting values into the labels
        ' also sets topRowHasText and bottomRowHasText
        '####################################################
        m_labels.Clear()
        ' This loop makes exactly six labels. Indices 0 to 2 are the top row (left, centre, right)
        ' and 3 to 5 the bottom row. The layout below indexes them by these positions.
        Dim count As Integer = 0
        Do
            Dim myLabel As New XLabel
            myLabel.Font = New Font(myProperties.Fields.FieldFont.Name, myProperties.Fields.FieldFont.Size, myProperties.Fields.FieldFont.Style)
            myLabel.Color = myProperties.Fields.FieldColor
            Select Case count
                Case 0
                    myLabel.Text = myProperties.Fields.Field1
                    myLabel.Alignment = StringAlignment.Near
                    ' The text flags are judged on the raw field text, before any tag
                    ' substitution. A field holding only a tag still counts as text.
                    If myLabel.Text <> String.Empty Then
                        topRowHasText = True
                    End If
                Case 1
                    myLabel.Text = myProperties.Fields.Field2
                    myLabel.Alignment = StringAlignment.Center
                    If myLabel.Text <> String.Empty Then
                        topRowHasText = True
                    End If
                Case 2
                    myLabel.Text = myProperties.Fields.Field3
                    myLabel.Alignment = StringAlignment.Far
                    If myLabel.Text <> String.Empty Then
                        topRowHasText = True
                    End If
                Case 3
                    myLabel.Text = myProperties.Fields.Field4
                    myLabel.Alignment = StringAlignment.Near
                    If myLabel.Text <> String.Empty Then
                        bottomRowHasText = True
                    End If
                Case 4
                    myLabel.Text = myProperties.Fields.Field5
                    myLabel.Alignment = StringAlignment.Center
                    If myLabel.Text <> String.Empty Then
                        bottomRowHasText = True
                    End If
                Case 5
                    myLabel.Text = myProperties.Fields.Field6
                    myLabel.Alignment = StringAlignment.Far
                    If myLabel.Text <> String.Empty Then
                        bottomRowHasText = True
                    End If
            End Select
            m_labels.Add(myLabel)
            count += 1
        Loop Until count > 5

        '####################################################
        ' insert dates ...
        '####################################################
        StringUtilities.InsertDate(m_labels)

        ' set flag for specified file tag existing in this header or footer item or not ...
        myProperties.HasFileTag = StringUtilities.HasFileTag(m_labels)
        ' due to the way in which this works, we need to store/reinstate the data before passing it back for insertion into another header and *also* into the footers
        ' therefore we get the rendered text first
        If myProperties.HasFileTag Then
            StringUtilities.InsertFileName(myFilepath, myFileName, m_labels)
        End If

        ' and now repeat for the serial number
        ' set flag for specified serial number tag existing in this header or footer item or not ...
        myProperties.HasSerialNumberTag = StringUtilities.HasSerialNumberTag(m_labels)
        ' due to the way in which this works, we need to store/reinstate the data before passing it back for insertion into another header and *also* into the footers
        ' therefore we get the rendered text first
        If myProperties.HasSerialNumberTag Then
            StringUtilities.HeaderFooterInsertTagValue("<sn>", serialNumber, m_labels, m_innerPageWidth, m_innerPageLeft)
        End If

        ' and finally repeat for the version number
        ' set flag for specified version number tag existing in this header or footer item or not ...
        myProperties.HasVersionTag = StringUtilities.HasVersionNumberTag(m_labels)
        ' due to the way in which this works, we need to store/reinstate the data before passing it back for insertion into another header and *also* into the footers
        ' therefore we get the rendered text first
        If myProperties.HasVersionTag Then
            StringUtilities.HeaderFooterInsertTagValue("<v>", versionNumber, m_labels, m_innerPageWidth, m_innerPageLeft)
        End If

        '####################################################
        ' calculate the top and bottom lines heights (assuming always one line per row at present)
        '####################################################
        Dim firstLineHeight As Integer = StringUtilities.GetSingleLineStringHeight("A", m_labels(0).Font)
        Dim firstLineTotalHeight As Integer
        ' A row with no text gets zero height, which collapses it. An empty row shares its top
        ' with the row that follows it.
        If topRowHasText Then firstLineTotalHeight = firstLineHeight
        Dim secondLineTotalHeight As Integer
        If bottomRowHasText Then
            secondLineTotalHeight = firstLineHeight
        End If
        '####################################################
        ' get all the widths for the labels (the heights for each are the same)
        '####################################################
        For Each myLabel As XLabel In m_labels
            ' Widths are measured after date, file, serial and version substitution. Page-number
            ' tags are still unreplaced at this point.
            myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))
        Next

        Dim pictureVertical As Integer
        If pictureVisible Then
            '##########################################################
            ' now obtained the text row heights, so assess how much extra space is needed for start of line 1
            ' and thus start of line 2 (and therefore the total space for both lines)
            '##########################################################

            '####################################################
            ' left alignment
            '####################################################
            If myProperties.Picture.PictureAlign = AlignmentEnumeration.Left Then
                ' if first label empty AND third label width is less than (page width - picture width) THEN
                ' this is the only situation where there won't be present the picture PLUS 
                ' the heights of one line which is at the top in regard to the "field" text
                If Not (m_labels(0).Text = String.Empty AndAlso m_labels(2).Width <= innerPageWidth - pictureWidth) OrElse m_labels(1).Width / 2 > innerPageWidth / 2 - pictureWidth Then
                    ' The top row would collide with the picture, so both rows move down by their
                    ' combined height. The text then sits entirely below the picture.
                    pictureVertical += firstLineTotalHeight + secondLineTotalHeight
                ElseIf Not (m_labels(3).Text = String.Empty AndAlso m_labels(5).Width <= innerPageWidth - pictureWidth) OrElse m_labels(4).Width / 2 > innerPageWidth / 2 - pictureWidth Then
                    pictureVertical += secondLineTotalHeight
                End If
            End If

            '####################################################
            ' centre alignment
            '####################################################
            ' if second (centre) label empty  AND first label  width is <= (page width -picture width)/2 AND
            ' third label  width is <= (page width -picture width)/2 THEN
            ' this is the only situation where there won't be present the picture PLUS 
            ' the heights of one line which is at the top in regards to the "field" text

            If myProperties.Picture.PictureAlign = AlignmentEnumeration.Center Then
                ' Centre picture: the rows are pushed down if the centre field has text, or if the
                ' left or right field is wider than half the page minus half the picture. With a
                ' 600 page and a 150 picture, that limit is 225.
                If Not (m_labels(1).Text = String.Empty AndAlso m_labels(0).Width <= innerPageWidth / 2 - pictureWidth / 2) OrElse
                    m_labels(2).Width > innerPageWidth / 2 - pictureWidth / 2 Then
                    pictureVertical += firstLineTotalHeight + secondLineTotalHeight
                ElseIf Not (m_labels(4).Text = String.Empty AndAlso m_labels(3).Width <= innerPageWidth / 2 - pictureWidth / 2) OrElse m_labels(5).Width > innerPageWidth / 2 - pictureWidth / 2 Then
                    pictureVertical += secondLineTotalHeight
                End If
            End If

            '####################################################
            ' right alignment
            '####################################################

            ' if third (right aligned) label empty AND first label width is <= ( page width - picture width ) THEN
            ' this is the only situation where there won't be present the picture PLUS 
            ' the heights of one line which is at the top in regard to the "field" text
            If myProperties.Picture.PictureAlign = AlignmentEnumeration.Right Then
                ' Right picture: this mirrors the left-aligned test with the left and right fields
                ' swapped.
                If Not (m_labels(2).Text = String.Empty AndAlso m_labels(0).Width <= innerPageWidth - pictureWidth) OrElse
                    m_labels(1).Width / 2 > innerPageWidth / 2 - pictureWidth Then
                    pictureVertical += firstLineTotalHeight + secondLineTotalHeight
                ElseIf Not (m_labels(5).Text = String.Empty AndAlso m_labels(3).Width <= innerPageWidth - pictureWidth) OrElse
                    m_labels(4).Width / 2 > innerPageWidth / 2 - pictureWidth Then
                    pictureVertical += secondLineTotalHeight
                End If
            End If
        End If

        ' now position the lines

        '###################################################
        ' this is the same for both lines
        ' ALSO: now assume that 'firstline' is the height of the text, not the frame height anymore
        ' so add on the 'picture vertical' variable
        '###################################################
        Dim firstLineFrameHeight As Integer
        Dim firstLineTop As Integer
        Dim secondLineTop As Integer


        If Not pictureVisible Then
            '###################################
            ' no picture at all
            '###################################
            firstLineTop = innerPageTop
            secondLineTop = firstLineTop + firstLineTotalHeight
            firstLineFrameHeight = firstLineTotalHeight + secondLineTotalHeight
        ElseIf pictureHeight < firstLineTotalHeight + secondLineTotalHeight Then
            '###################################
            ' picture less than text line only
            '###################################
            firstLineTop = innerPageTop
            secondLineTop = firstLineTop + firstLineTotalHeight
            firstLineFrameHeight = firstLineTotalHeight + secondLineTotalHeight
        Else
            '###################################
            ' picture greater than text line only
            '###################################
            firstLineTop = innerPageTop + pictureHeight - secondLineTotalHeight - firstLineTotalHeight
            secondLineTop = firstLineTop + firstLineTotalHeight
            firstLineFrameHeight = pictureHeight
        End If

        ' now take into account the 'after needed' gap between the picture / 2 lines of text and the rule
        firstLineTop = firstLineTop + pictureVertical
        secondLineTop = secondLineTop + pictureVertical

        ' add the picture vertical to the line frame height now too
        firstLineFrameHeight = firstLineFrameHeight + pictureVertical

        '####################################################
        ' position the labels on their lines
        '####################################################
        Dim labelIndex As Integer
        For Each myLabel As XLabel In m_labels
            Select Case labelIndex
                Case 0
                    myLabel.Left = innerPageLeft
                    myLabel.Top = firstLineTop
                    myLabel.Height = firstLineTotalHeight
                Case 1
                    myLabel.Left = innerPageLeft + (innerPageWidth - myLabel.Width) \ 2
                    myLabel.Top = firstLineTop
                    myLabel.Height = firstLineTotalHeight
                Case 2
                    myLabel.Left = innerPageLeft + innerPageWidth - myLabel.Width
                    myLabel.Top = firstLineTop
                    myLabel.Height = firstLineTotalHeight
                Case 3
                    myLabel.Left = innerPageLeft
                    myLabel.Top = secondLineTop
                    myLabel.Height = secondLineTotalHeight
                Case 4
                    myLabel.Left = innerPageLeft + (innerPageWidth - myLabel.Width) \ 2
                    myLabel.Top = secondLineTop
                    myLabel.Height = secondLineTotalHeight
                Case 5
                    myLabel.Left = innerPageLeft + innerPageWidth - myLabel.Width
                    myLabel.Top = secondLineTop
                    myLabel.Height = secondLineTotalHeight
            End Select
            labelIndex += 1
        Next

        Dim ruleTop As Integer = secondLineTop + secondLineTotalHeight
        Dim myRuleSpaceAfterHeight As Single
        ' The rule position is computed even when the line is hidden; only Draw and the height
        ' total check Visible.
        m_myLine.Visible = myProperties.Line.Visible
        m_myLine.Width = myProperties.Line.LineWidth
        ' set the line's colour
        m_myLine.Color = myProperties.Line.LineColor
        ' set Line's float ready for scaling (extra pixels after line for use with spacing selected)
        ' NB - this can have a decimal value - so it is of type single
        m_myLine.X1 = innerPageLeft
        m_myLine.X2 = innerPageLeft + innerPageWidth
        ' Y sits at the centre of the stroke, below the padding. A ruleTop of 100, width 3 and
        ' padding 4 gives CInt(105.5) = 106.
        m_myLine.Y1 = CInt(ruleTop + m_myLine.Width / 2 + myProperties.Line.LinePadding)
        m_myLine.Y2 = CInt(ruleTop + m_myLine.Width / 2 + myProperties.Line.LinePadding)
        ' set the height
        If m_myLine.Visible Then
            myRuleSpaceAfterHeight = m_myLine.Width
        Else
            myRuleSpaceAfterHeight = 0
        End If

        '###################################
        ' calculate total height of header
        ' set the total header height
        firstLineFrameHeight = CInt(firstLineFrameHeight + (myRuleSpaceAfterHeight + myProperties.Padding + myProperties.Line.LinePadding))
        Height = firstLineFrameHeight

    End Sub

    Public Sub SetPageNumber(ByVal pageNumber As Integer)
        ' if count from page set to 2 and current page is 1, then start numbering
        ' from 2 ( or whatever)
        Dim myNumber As Integer = pageNumber + m_startPageCountFrom - 1
        StringUtilities.InsertPageNumber(myNumber, m_labels, m_innerPageLeft, m_innerPageWidth)
    End Sub

    Public Sub SetTotalPageCount(ByVal pageCount As Integer)
        ' No CountFromPage offset is applied to the total.
        StringUtilities.InsertTotalPageCount(pageCount, m_labels, m_innerPageLeft, m_innerPageWidth)
    End Sub

    ''' <summary>
    ''' Draw draws the picture, then the labels, then the rule, so later items paint over earlier
    ''' ones. It draws nothing unless the last Build was visible.
    ''' </summary>
    Public Sub Draw(myGraphics As Graphics, zoom As Single, leftOffset As Integer, topOffset As Integer, stringFormat As StringFormat, toPrinter As Boolean)
        If myGraphics Is Nothing Then Throw New ArgumentNullException(NameOf(myGraphics))
        If m_visible Then
            If m_picture.Visible Then
                m_picture.Draw(myGraphics, zoom, leftOffset, topOffset)
            End If
            For Each myLabel As XLabel In m_labels
                myLabel.Draw(myGraphics, leftOffset, topOffset, zoom, stringFormat, False, toPrinter)
            Next
            If m_myLine.Visible = True Then m_myLine.Draw(myGraphics, leftOffset, topOffset, zoom)
        End If
    End Sub
#End Region

#Region " IDisposable Support "

    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If m_labels IsNot Nothing Then m_labels.Dispose()
                If m_myLine IsNot Nothing Then m_myLine.Dispose()
                If m_picture IsNot Nothing Then m_picture.Dispose()
            End If
        End If
        ' This is set whichever branch runs, so any later Dispose call does nothing.
        Me.disposedValue = True
    End Sub

#End Region

#Region " IDisposable Support "

    ' IDisposable
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(disposing As Boolean) above.

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The shallow copy carries over Height, the layout fields and disposedValue. The three
        ' object members are then replaced by their own Clone results rather than staying shared
        ' with the original.
        Dim myHeader As Header = DirectCast(MemberwiseClone(), Header)
        myHeader.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
        myHeader.m_myLine = DirectCast(m_myLine.Clone(), XLine)
        myHeader.m_picture = DirectCast(m_picture.Clone(), XPicture)
        Return myHeader
    End Function

#End Region

End Class
