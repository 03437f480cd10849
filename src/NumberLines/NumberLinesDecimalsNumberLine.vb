' Lays out and paints one horizontal number line with decimal-valued points: ticks and labels for
' the displayed points, shorter key ticks and labels for the answer points, an underline under
' each answer label, and a placement-points caption above. Build turns the point list into line
' and label objects that carry each point's grid position in a tag. Refresh applies fonts and
' colours, measures text and sets Height. Setup turns Width into a pixel spacing per grid step,
' and SetLocationLeft with SetLocationTop (or the answer-bank variant) turn grid positions into
' coordinates. The Adjust methods shift everything, and Draw paints with zoom and offsets, so the
' order Build, Refresh, Setup, positioning, Draw matters because each step reads values the
' earlier ones stored.
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace NumberLines
''' <summary>
''' Each instance owns its line and label objects; their positions stay grid-step indexes until
''' Setup supplies the spacing and the positioning methods convert them.
''' </summary>
Public Class NumberLinesDecimalsNumberLine
    Implements ICloneable
    '  using decimal in this object because many operations have that type.
    Private m_numberOfAllPoints As Integer
    ''' <summary>
    ''' Filled from points whose IsDisplayedPointLabel is set; Draw always paints these, whether or
    ''' not the key is drawn.
    ''' </summary>
    Private m_displayedPointLabels As XLabelCollection = New XLabelCollection
    ''' <summary>
    ''' Kept in the same order as m_answerLines, so index i in both refers to the same answer point.
    ''' </summary>
    Private m_answerPointLabels As XLabelCollection = New XLabelCollection
    Private m_placementPointsLabel As XLabel = New XLabel
    Private m_placementPointsLabelIsVisible As Boolean = True
    Private m_displayedPointLines As XLineCollection = New XLineCollection
    Private m_answerPointLines As XLineCollection = New XLineCollection
    ''' <summary>
    ''' One underline per answer point, created without coordinates in Build; the positioning
    ''' methods place line i under answer label i.
    ''' </summary>
    Private m_answerLines As XLineCollection = New XLineCollection
    Private m_showPlacementPoints As Boolean

    '  points related properties
    Private m_topIndent As Integer = 4 ' from top parameter to top of first label
    ''' <summary>
    ''' Zero until Setup runs, in which case SetLocationLeft puts every tick and label at the
    ''' indent.
    ''' </summary>
    Private m_pointSpacing As Decimal ' pixels between each point (may be fraction of pixels)
    Private m_pointsIndent As Integer = 20 ' pixels from left this of line to just before first 0 point
    Private m_displayedPointLineLength As Integer = 18 ' pixels from top of top line to bottom of short line
    Private m_answerPointLineLength As Integer = 12 ' pixels from top of key to bottom of key
    Private m_verticalSpacing1 As Integer = 12 ' vertical spacing between placement point text and short point text
    Private m_verticalSpacing2 As Integer = 2 ' vertical spacing between short point lines and key lines
    Private m_placementPointsTextHeight As Integer
    Private m_pointsTextHeight As Integer

    '  line related properties
    Private m_lineWidth As Integer = 1
    ''' <summary>
    ''' Vertical position of the main horizontal line; Draw reads this field rather than Top, so
    ''' every method that moves the line vertically must update it.
    ''' </summary>
    Private m_lineTop As Decimal
    Private m_lineColor As Color = Color.Black

    '  key related fields
    Private m_answerLabelWidth As Integer

    ''' <summary>
    ''' Width comes from Setup, Height from Refresh or SetLocationTopForAnswerBank, and Left and Top
    ''' from the positioning and Adjust methods.
    ''' </summary>
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Clears and refills all four collections, so calling it again replaces earlier content;
    ''' nothing is sized or placed here, and Refresh and the positioning methods must run
    ''' afterwards.
    ''' </summary>
    Public Sub Build(ByVal myPoints As TCollection(Of NumberLinePoint), ByVal placementPoints As String)
        m_placementPointsLabel.Text = placementPoints
        m_numberOfAllPoints = myPoints.Count
        '  build point lines collections
        m_displayedPointLines.Clear()
        Dim myLine As XLine
        For i As Integer = 0 To myPoints.Count - 1
            If myPoints(i).IsDisplayedPoint Then
                myLine = New XLine
                myLine.Tag1 = myPoints(i).Position
                m_displayedPointLines.Add(myLine)
            End If
        Next

        m_answerPointLines.Clear()
        For i As Integer = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
                myLine = New XLine
                myLine.Tag1 = myPoints(i).Position
                ' Tag2 records whether the answer point also has a displayed tick: 0 if so, 1 if
                ' not; Refresh uses it to choose the tick colour.
                If myPoints(i).IsDisplayedPoint Then
                    myLine.Tag2 = 0
                Else
                    myLine.Tag2 = 1
                End If
                m_answerPointLines.Add(myLine)
            End If
        Next

        '  build point label collections
        m_displayedPointLabels.Clear()
        Dim myLabel As XLabel
        For i As Integer = 0 To myPoints.Count - 1
            If myPoints(i).IsDisplayedPointLabel Then
                myLabel = New XLabel
                myLabel.IsAnswer = False
                myLabel.Text = myPoints(i).Value.ToString("G29", Globalization.CultureInfo.CurrentCulture) ' use "G29" for up to 29 possible digits
                myLabel.Tag2 = myPoints(i).Position
                m_displayedPointLabels.Add(myLabel)
            End If
        Next
        m_answerPointLabels.Clear()
        For i As Integer = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
                myLabel = New XLabel
                myLabel.IsAnswer = True
                myLabel.Text = myPoints(i).Value.ToString("G29", Globalization.CultureInfo.CurrentCulture) ' use "G29" for up to 29 possible digits
                myLabel.Tag2 = myPoints(i).Position
                m_answerPointLabels.Add(myLabel)
            End If
        Next
        ' Uses the same IsAnswerPoint filter and loop order as m_answerPointLabels, which keeps
        ' the two collections equal in count and matched by index.
        m_answerLines.Clear()
        For i As Integer = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
                myLine = New XLine
                m_answerLines.Add(myLine)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns grid values, each an index times the increment. FirstLast gives the first and last
    ''' points, e.g. 5 points with increment 2 give 0 and 8. The Random cases take the leading
    ''' entries of a random index array, adding the third or fourth only when that many points
    ''' exist.
    ''' </summary>
    Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration, ByVal numberOfDisplayedPoints As Integer, ByVal displayedPointIncrement As Integer) As ArrayList
        Dim answer As New ArrayList
        Dim myRandomNumberGenerator As New Random
        Dim theIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)
        Select Case displayedValues
            Case DisplayedValuesEnumeration.FirstLast
                answer.Add(0)
                answer.Add((numberOfDisplayedPoints - 1) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random2
                answer.Add(CInt(theIndexes(0)) * displayedPointIncrement)
                answer.Add(CInt(theIndexes(1)) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random3
                answer.Add(CInt(theIndexes(0)) * displayedPointIncrement)
                answer.Add(CInt(theIndexes(1)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then
                    answer.Add(CInt(theIndexes(2)) * displayedPointIncrement)
                End If
            Case DisplayedValuesEnumeration.Random4
                answer.Add(CInt(theIndexes(0)) * displayedPointIncrement)
                answer.Add((CInt(theIndexes(1)) * displayedPointIncrement))
                If numberOfDisplayedPoints > 2 Then
                    answer.Add(CInt(theIndexes(2)) * displayedPointIncrement)
                End If
                If numberOfDisplayedPoints > 3 Then
                    answer.Add(CInt(theIndexes(3)) * displayedPointIncrement)
                End If
        End Select
        Return answer
    End Function

    ''' <summary>
    ''' Must run before the positioning methods, because SetLocationTop stacks rows using the text
    ''' heights measured here and SetLocationLeft centres labels using the widths calculated here.
    ''' </summary>
    Public Sub Refresh(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, ByVal showPlacementPoints As Boolean, ByVal lineColor As Color, ByVal lineWidth As Integer, ByVal lineFont As Font, ByVal lineFontColor As Color)
        m_showPlacementPoints = showPlacementPoints
        m_lineWidth = lineWidth
        m_lineColor = lineColor

        m_placementPointsTextHeight = MyMath.Utilities.GetSingleLineStringHeight("0", myFont)
        m_pointsTextHeight = MyMath.Utilities.GetSingleLineStringHeight("0", lineFont)

        For Each aLine As XLine In m_displayedPointLines
            aLine.Color = lineColor
            aLine.Width = m_lineWidth
        Next
        For Each aLine As XLine In m_answerPointLines
            ' An answer tick that coincides with a displayed tick keeps the line colour; otherwise
            ' it takes the line colour when placement points are shown and the key colour when
            ' they are not.
            If aLine.Tag2 = 0 Then
                '  displayed points should always appear
                aLine.Color = lineColor
            Else
                '  non-displayed points should appear in placement points color or in key color, depending if the teacher is using a placement points color
                If showPlacementPoints Then
                    aLine.Color = lineColor
                Else
                    aLine.Color = keyColor
                End If
            End If
            aLine.Width = m_lineWidth
        Next

        '  labels
        For Each aLabel As XLabel In m_displayedPointLabels
            ' Each label gets a new Font built from the line font's family, size and style.
            aLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            aLabel.Color = lineFontColor
            aLabel.CalculateWidth()
            '  we set height because for some reason CalculateWidth makes height 0
            If aLabel.Width < 1 Then aLabel.Width = 1
            aLabel.Height = m_pointsTextHeight
        Next

        ' Reset before the scan so the widest answer label is found afresh on every refresh; with
        ' no answer labels it ends at -10.
        m_answerLabelWidth = 0
        For Each aLabel As XLabel In m_answerPointLabels
            aLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            aLabel.Color = keyColor
            aLabel.CalculateWidth()
            '  we set height because for some reason CalculateWidth makes height 0
            If aLabel.Width < 1 Then aLabel.Width = 1
            aLabel.Height = m_pointsTextHeight
            If aLabel.Width > m_answerLabelWidth Then
                m_answerLabelWidth = aLabel.Width
            End If
        Next
        ' Underlines are 10 pixels shorter than the widest answer label; e.g. a widest label of 30
        ' gives 20-pixel underlines, centred on each label in SetLocationLeft.
        m_answerLabelWidth -= 10

        m_placementPointsLabel.Font = myFont
        m_placementPointsLabel.Height = m_placementPointsTextHeight
        m_placementPointsLabel.Color = myColor
        m_placementPointsLabel.Visible = True

        ' Sums the stacked rows; e.g. both text heights 15 give 15+12+15+18+2+15 = 77, the same
        ' offset from Top at which SetLocationTop places the answer underlines.
        Height = m_placementPointsTextHeight + m_verticalSpacing1 + m_pointsTextHeight + m_displayedPointLineLength + m_verticalSpacing2 + m_pointsTextHeight
    End Sub

    ''' <summary>
    ''' Example: width 440 leaves 440 - 2*20 = 400 usable pixels; 11 points give 10 steps, so the
    ''' spacing is 40.
    ''' </summary>
    Public Sub Setup(ByVal width As Integer)
        Me.Width = width
        m_placementPointsLabelIsVisible = True

        Dim pointableWidth = width - m_pointsIndent * 2
        ' A width of exactly twice the indent would leave no room, so the whole width is used
        ' instead.
        If pointableWidth = 0 Then
            pointableWidth = width
        End If

        Dim gridSize = m_numberOfAllPoints - 1
        ' With a single point the step count would be zero, so the count itself (1) is used and
        ' the spacing becomes the whole usable width.
        If gridSize = 0 Then
            gridSize = m_numberOfAllPoints
        End If
        Dim exactSpacing As Double = pointableWidth / gridSize
        Dim roundedSpacing As Double = Math.Round(exactSpacing, 3)
        m_pointSpacing = CDec(roundedSpacing)
    End Sub

    ''' <summary>
    ''' Applies only to the underline objects currently in m_answerLines; Build replaces them, so
    ''' this must be called again after a rebuild.
    ''' </summary>
    Public Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        For Each aLine As XLine In m_answerLines
            aLine.Color = answerLineOptions.MyAnswerLineColor
            aLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            aLine.Visible = answerLineOptions.MyAnswerLineVisibility
            aLine.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    ''' <summary>
    ''' Recolours only the answer labels; answer tick colours set in Refresh stay as they were.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
        '  labels
        For Each aLabel As XLabel In m_answerPointLabels
            aLabel.Color = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Example: left 10 gives a points origin of 30; position 3 with spacing 40 puts the tick at
    ''' 150. A label 21 wide has half-width 10.5, so its Left is CInt(140.5) = 140, since CInt
    ''' rounds halves to even.
    ''' </summary>
    Public Overloads Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        m_placementPointsLabel.Left = left

        Dim tPointsLeft = left + m_pointsIndent

        For Each aLine As XLine In m_displayedPointLines
            Dim tickX = m_pointSpacing * aLine.Tag1 + tPointsLeft
            aLine.X1 = CSng(tickX)
            aLine.X2 = CSng(tickX)
        Next
        For Each aLine As XLine In m_answerPointLines
            Dim tickX = m_pointSpacing * aLine.Tag1 + tPointsLeft
            aLine.X1 = CSng(tickX)
            aLine.X2 = CSng(tickX)
        Next

        '  labels
        For Each aLabel As XLabel In m_displayedPointLabels
            If aLabel.Width < 1 Then aLabel.Width = 1
            Dim tickX = m_pointSpacing * aLabel.Tag2 + tPointsLeft
            Dim halfWidth = Math.Round(CDec(aLabel.Width / 2), 1)
            aLabel.Left = CInt(tickX - halfWidth + 1)
        Next
        For Each aLabel As XLabel In m_answerPointLabels
            If aLabel.Width < 1 Then aLabel.Width = 1
            Dim tickX = m_pointSpacing * aLabel.Tag2 + tPointsLeft
            Dim halfWidth = Math.Round(CDec(aLabel.Width / 2), 1)
            aLabel.Left = CInt(tickX - halfWidth + 1)
        Next
        '  answer lines
        For i As Integer = 0 To m_answerLines.Count - 1
            m_answerLines(i).X1 = m_answerPointLabels(i).Left + m_answerPointLabels(i).Width \ 2 - m_answerLabelWidth \ 2
            m_answerLines(i).X2 = m_answerPointLabels(i).Left + m_answerPointLabels(i).Width \ 2 + m_answerLabelWidth \ 2
        Next
    End Sub

    ''' <summary>
    ''' Example stack from top 0 with text heights 15: caption at 0, displayed labels at 27, ticks
    ''' from 42 to 60, answer labels at 62, and underlines at 77.
    ''' </summary>
    Public Overloads Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Dim p = top
        m_placementPointsLabel.Top = p
        p += m_placementPointsTextHeight
        p += m_verticalSpacing1
        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Top = p
        Next
        p += m_pointsTextHeight
        ' Puts the main line at the middle of the displayed ticks; with p 42, tick length 18 and
        ' line width 1 it is 42 + 9 - 0.5 = 50.5.
        m_lineTop = CDec(p + CInt(m_displayedPointLineLength * 0.5) - m_lineWidth / 2)

        For Each aLine As XLine In m_displayedPointLines
            aLine.Y1 = p
            aLine.Y2 = p + m_displayedPointLineLength
        Next
        ' Centres the shorter answer ticks inside the displayed ticks: (18 - 12) / 2 = 3, so they
        ' run from p+3 to p+15.
        Dim betweener As Integer = CInt((m_displayedPointLineLength - m_answerPointLineLength) * 0.5)

        For Each aLine As XLine In m_answerPointLines
            aLine.Y1 = p + betweener
            aLine.Y2 = p + m_answerPointLineLength + betweener
        Next
        '  labels
        For Each aLabel As XLabel In m_answerPointLabels
            aLabel.Top = p + m_displayedPointLineLength + m_verticalSpacing2
        Next

        '  answer lines
        For i As Integer = 0 To m_answerLines.Count - 1
            ' Each underline sits at the bottom edge of its answer label, so both ends share one y
            ' value.
            m_answerLines(i).Y1 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
            m_answerLines(i).Y2 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
        Next
    End Sub

    ''' <summary>
    ''' Drops the caption row: the placement label is hidden, displayed labels start at top and
    ''' Height loses the caption height and first spacing. Setup turns the caption back on.
    ''' </summary>
    Public Sub SetLocationTopForAnswerBank(ByVal top As Integer)
        Me.Top = top
        Height = m_pointsTextHeight + m_displayedPointLineLength + m_verticalSpacing2 + m_pointsTextHeight

        m_placementPointsLabelIsVisible = False
        Dim p = top
        m_placementPointsLabel.Top = p
        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Top = p
        Next
        p += m_pointsTextHeight
        m_lineTop = CDec(p + CInt(m_displayedPointLineLength * 0.5) - m_lineWidth / 2)

        For Each aLine As XLine In m_displayedPointLines
            aLine.Y1 = p
            aLine.Y2 = p + m_displayedPointLineLength
        Next
        Dim betweener As Integer = CInt((m_displayedPointLineLength - m_answerPointLineLength) * 0.5)

        For Each aLine As XLine In m_answerPointLines
            aLine.Y1 = p + betweener
            aLine.Y2 = p + m_answerPointLineLength + betweener
        Next
        '  labels
        For Each aLabel As XLabel In m_answerPointLabels
            aLabel.Top = p + m_displayedPointLineLength + m_verticalSpacing2
        Next

        '  answer lines
        For i As Integer = 0 To m_answerLines.Count - 1
            m_answerLines(i).Y1 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
            m_answerLines(i).Y2 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
        Next
    End Sub

    ''' <summary>
    ''' Shifts every part by the same amount instead of recomputing from grid positions, so the
    ''' relative layout is kept; Left is updated too, because Draw starts the main line there.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment

        m_placementPointsLabel.Left += leftAdjustment

        For Each aLine As XLine In m_displayedPointLines
            aLine.AdjustLocationLeft(leftAdjustment)
        Next
        For Each aLine As XLine In m_answerPointLines
            aLine.AdjustLocationLeft(leftAdjustment)
        Next
        For Each aLabel As XLabel In m_displayedPointLabels
            aLabel.Left += leftAdjustment
        Next
        For Each aLabel As XLabel In m_answerPointLabels
            aLabel.Left += leftAdjustment
        Next
        For Each xLine As XLine In m_answerLines
            xLine.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub
    ''' <summary>
    ''' m_lineTop must move with the rest, since Draw places the main line from it and not from Top.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment

        m_lineTop += topAdjustment
        m_placementPointsLabel.Top += topAdjustment
        For Each aLine As XLine In m_displayedPointLines
            aLine.AdjustLocationTop(topAdjustment)
        Next

        For Each aLine As XLine In m_answerPointLines
            aLine.AdjustLocationTop(topAdjustment)
        Next
        For Each aLabel As XLabel In m_displayedPointLabels
            aLabel.Top += topAdjustment
        Next

        For Each aLabel As XLabel In m_answerPointLabels
            aLabel.Top += topAdjustment
        Next
        For Each aXLine As XLine In m_answerLines
            aXLine.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Each coordinate is scaled by zoom and then has the offset subtracted. The main line runs the
    ''' full Width from Left and has an arrowhead cap at each end.
    ''' </summary>
    Public Overloads Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If myGraphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim myPen As Pen = Nothing
        Dim arrowHeadCap As AdjustableArrowCap = Nothing
        Try
            Dim lineThickness As Single = m_lineWidth * zoom
            ' CInt rounds halves to even, so a line width of 1 gives an offset of 0 and a width of
            ' 3 gives 2.
            Dim intermediateOffset As Integer = CInt(m_lineWidth / 2)

            '  draw the number line
            Dim x1 As Single = Left * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = CSng(m_lineTop + intermediateOffset) * zoom - offsetTop
            Dim y2 As Single = CSng(m_lineTop + intermediateOffset) * zoom - offsetTop
            myPen = New Pen(m_lineColor, lineThickness)
            arrowHeadCap = NumberLineUtilities.GetAdjustableArrowHeadCap(m_lineWidth, toPrinter, zoom)
            myPen.CustomEndCap = arrowHeadCap
            myPen.CustomStartCap = arrowHeadCap
            ' Antialiasing is enabled only for the main line and is switched off again before the
            ' ticks are drawn.
            myGraphics.SmoothingMode = SmoothingMode.AntiAlias

            myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            myGraphics.SmoothingMode = SmoothingMode.None

            '  bottom lines
            For Each aLine As XLine In m_displayedPointLines
                aLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next

            '  key lines
            If drawKey OrElse m_showPlacementPoints Then
                For Each aLine As XLine In m_answerPointLines
                    aLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

            '  placement points text
            If m_placementPointsLabelIsVisible Then
                m_placementPointsLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            '  bottom labels
            For Each aLabel As XLabel In m_displayedPointLabels
                aLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            '  bottom labels
            If drawKey Then
                For Each aLabel As XLabel In m_answerPointLabels
                    aLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
            End If

            '  answer lines
            If m_showPlacementPoints Then
                For Each xLine As XLine In m_answerLines
                    xLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If
        Finally
            ' The pen and the arrow cap are disposed even if drawing throws.
            If myPen IsNot Nothing Then
                myPen.Dispose()
            End If
            If arrowHeadCap IsNot Nothing Then
                arrowHeadCap.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the placement label and the five collections with their own Clone results instead
    ''' of the references MemberwiseClone would share; value fields such as spacing, heights and
    ''' m_lineTop are copied as they are.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim aClone As NumberLinesDecimalsNumberLine = CType(Me.MemberwiseClone, NumberLinesDecimalsNumberLine)
        aClone.m_placementPointsLabel = CType(m_placementPointsLabel.Clone, XLabel)
        aClone.m_displayedPointLines = CType(m_displayedPointLines.Clone, XLineCollection)
        aClone.m_answerPointLines = CType(m_answerPointLines.Clone, XLineCollection)
        aClone.m_displayedPointLabels = CType(m_displayedPointLabels.Clone, XLabelCollection)
        aClone.m_answerPointLabels = CType(m_answerPointLabels.Clone, XLabelCollection)
        aClone.m_answerLines = CType(m_answerLines.Clone, XLineCollection)
        Return aClone
    End Function

End Class
End Namespace
