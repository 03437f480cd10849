Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace Items

    ''' <summary>
    ''' A picture laid out in a frame: in Normal size mode it keeps its aspect ratio at the frame
    ''' height, never wider than the available width; otherwise it is stretched to the available
    ''' width and the frame height.
    ''' </summary>
    Public Class ImageItem
        Inherits Item

        ''' <summary>
        ''' Draw paints from this picture's own position and size, so the location methods below
        ''' move it together with the item, and Clone gives each copy its own.
        ''' </summary>
        Public Property Picture As New HqPicture
        Public Property ImageAlignment As AlignmentEnumeration

        ''' <summary>
        ''' availableWidth of 0 or less sets no width limit in Normal mode, and isTitleImage is not
        ''' read here.
        ''' </summary>
        Public Sub New(image As Image, availableWidth As Integer, frameHeight As Integer, sizeMode As PictureSizeModeEnumeration, alignment As AlignmentEnumeration, isTitleImage As Boolean)
            MyBase.New()
            Me.ItemType = ItemTypeEnumeration.Image
            Me.ImageAlignment = alignment
            Picture.Image = image
            ' With no image the display size is never worked out, and the item's Width and Height
            ' are left as they were.
            If image Is Nothing Then Return
            ' Example: frame height 100 and a 400×200 image give 200×100; with availableWidth 150
            ' that is too wide, so the width is set to 150 and the height follows to 75.
            If sizeMode = PictureSizeModeEnumeration.Normal Then
                Picture.SetDisplayDimensionsForHeight(frameHeight)
                If availableWidth > 0 AndAlso Picture.DisplayWidth > availableWidth Then
                    Picture.SetDisplayDimensionsForWidth(availableWidth)
                End If
            Else
                ' Any other size mode sets both sides directly, so the image's own aspect ratio
                ' plays no part.
                Picture.DisplayWidth = availableWidth
                Picture.DisplayHeight = frameHeight
            End If
            ' The item's box is copied from the final display size, so layout code measures
            ' exactly what Draw paints.
            Me.Width = Picture.DisplayWidth
            Me.Height = Picture.DisplayHeight
        End Sub

        ''' <summary> With a column width the picture is aligned in it; with 0 it starts at left. </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            ' Example: column 300 and picture 200 give space 100; Center adds 50, Right adds 100,
            ' and any other alignment adds nothing. Math.Max stops a picture wider than its column
            ' from being pushed left of left.
            Dim space As Integer = Math.Max(0, columnWidth - Picture.DisplayWidth)
            Select Case ImageAlignment
                Case AlignmentEnumeration.Center : left += space \ 2
                Case AlignmentEnumeration.Right : left += space
            End Select
            ' Item and picture take the same left edge because Draw only reads the picture's
            ' position.
            Me.Left = left
            Picture.Left = left
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            Me.Top = top
            Picture.Top = top
        End Sub

        ''' <summary>
        ''' Shifting both by the same amount keeps the picture inside the item's box.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
            Picture.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
            Picture.Top += topAdjustment
        End Sub

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ' The string format, key and printer flags are not used, and the picture takes zoom
            ' before the offsets.
            Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
        End Sub

        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Writes nothing and hands the same writer back, so a caller chaining writers through
        ''' items can carry on.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            Return writer
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone would leave both items sharing one Picture, so moving the copy would
            ' also move the original.
            Dim copy As ImageItem = DirectCast(Me.MemberwiseClone, ImageItem)
            copy.Picture = DirectCast(Picture.Clone, HqPicture)
            Return copy
        End Function

    End Class

    ''' <summary>
    ''' A horizontal number line with arrowheads at both ends, a tick at each unit and, optionally,
    ''' the unit numbers below, counting from the start point by the increment.
    ''' </summary>
    Public Class NumberLineItem
        Inherits Item

        ''' <summary>
        ''' Setup clears and refills the tick and label collections, so they always match the last
        ''' Setup call.
        ''' </summary>
        Private UnitLabels As New XLabelCollection
        Private UnitLines As New XLineCollection
        Private m_line As New XLine
        Private m_color As Color
        Private m_lineColor As Color
        Private m_lineWidth As Integer

        ''' <summary>
        ''' Height starts as the line width until Setup sets the real height, and Setup relies on
        ''' the Width fixed here.
        ''' </summary>
        Public Sub New(numberColor As Color, lineColor As Color, width As Integer, lineWidth As Integer)
            MyBase.New()
            Me.ItemType = ItemTypeEnumeration.NumberLine
            m_color = numberColor
            m_lineColor = lineColor
            m_lineWidth = lineWidth
            Me.Width = width
            Me.Height = lineWidth
        End Sub

        ''' <summary> Width must be set first; units must be at least 1. </summary>
        Public Sub Setup(left As Integer, top As Integer, units As Integer, startPoint As Integer, increment As Integer, showUnitNumbers As Boolean, font As Font)
            ' The main line runs lineHeight below top, the ticks run from top to twice lineHeight,
            ' and the labels start just under the ticks.
            Const lineHeight As Integer = 10
            ' Clamping to 1 keeps the division by units below from dividing by zero.
            If units < 1 Then units = 1
            ' Space is reserved from the end value's label plus 30 pixels, split evenly between
            ' the two ends, so labels centred on the outer ticks have room.
            Dim endLabel As String = (startPoint + units * increment).ToString("n0", Globalization.CultureInfo.CurrentCulture)
            Dim startIndent As Integer = StringUtilities.GetNonBufferedStringWidth(endLabel, font) + 30
            Me.Left = left
            Me.Top = top
            ' The item's height covers the full tick length plus one line of label text.
            Me.Height = lineHeight * 2 + StringUtilities.GetSingleLineStringHeight(endLabel, font)

            m_line = New XLine(m_lineColor)
            m_line.Width = m_lineWidth
            ' The arrow line stops 2 pixels inside each edge of the item.
            m_line.X1 = left + 2
            m_line.X2 = left + Me.Width - 2
            m_line.Y1 = top + lineHeight
            m_line.Y2 = top + lineHeight

            ' Example: Width 500, startIndent 40 and 10 units give unitWidth 46; the first tick
            ' sits at left+20 and the last at left+480, which leaves 20 pixels on the right.
            Dim unitWidth As Single = CSng((Me.Width - startIndent) / units)
            Dim unitLeft As Single = CSng(left + startIndent / 2)
            UnitLines.Clear()
            UnitLabels.Clear()
            ' The loop runs units + 1 times because it draws one tick per unit boundary, so 10
            ' units give 11 ticks.
            For i As Integer = 0 To units
                Dim u As New XLine(m_lineColor)
                u.Width = m_lineWidth
                u.X1 = unitLeft : u.X2 = unitLeft
                u.Y1 = top : u.Y2 = top + lineHeight * 2
                UnitLines.Add(u)
                If showUnitNumbers Then
                    Dim l As New XLabel((startPoint + i * increment).ToString("n0", Globalization.CultureInfo.CurrentCulture), font, m_color)
                    l.Alignment = StringAlignment.Center
                    ' The label's left is the tick's x less half the label's Width, which centres
                    ' the number under its tick.
                    l.Left = CInt(unitLeft - l.Width / 2)
                    l.Top = top + lineHeight * 2
                    UnitLabels.Add(l)
                End If
                unitLeft += unitWidth
            Next
        End Sub

        ''' <summary>
        ''' These do nothing: the position comes from Setup's left and top and moves only through
        ''' the Adjust methods.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
        End Sub

        ''' <summary>
        ''' The main line, every tick and every label shift by the same amount, so the drawing keeps
        ''' its shape.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
            m_line.AdjustLocationLeft(leftAdjustment)
            For Each line As XLine In UnitLines
                line.AdjustLocationLeft(leftAdjustment)
            Next
            For Each label As XLabel In UnitLabels
                label.Left += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
            m_line.AdjustLocationTop(topAdjustment)
            For Each line As XLine In UnitLines
                line.AdjustLocationTop(topAdjustment)
            Next
            For Each label As XLabel In UnitLabels
                label.Top += topAdjustment
            Next
        End Sub

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ' The pen width and the arrow caps scale with zoom, and the Using block disposes both
            ' once the main line is drawn.
            Using myPen As New Pen(m_lineColor, m_lineWidth * zoom),
                  myCap As Drawing2D.AdjustableArrowCap = NumberLines.NumberLineUtilities.GetAdjustableArrowHeadCap(m_lineWidth, toPrinter, zoom)
                myPen.CustomStartCap = myCap
                myPen.CustomEndCap = myCap
                ' Smoothing is on only while the main line is drawn and is then set to None before
                ' the ticks and labels are painted.
                graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                graphics.DrawLine(myPen, m_line.X1 * zoom - offsetLeft, m_line.Y1 * zoom - offsetTop, m_line.X2 * zoom - offsetLeft, m_line.Y2 * zoom - offsetTop)
                graphics.SmoothingMode = Drawing2D.SmoothingMode.None
            End Using
            For Each line As XLine In UnitLines
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each label As XLabel In UnitLabels
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End Sub

        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            Return writer
        End Function

        ''' <summary>
        ''' The collections and the main line are replaced with clones so that moving the copy does
        ''' not move the original's parts.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As NumberLineItem = DirectCast(Me.MemberwiseClone, NumberLineItem)
            copy.UnitLabels = DirectCast(UnitLabels.Clone, XLabelCollection)
            copy.UnitLines = DirectCast(UnitLines.Clone, XLineCollection)
            copy.m_line = DirectCast(m_line.Clone, XLine)
            Return copy
        End Function

    End Class

End Namespace
