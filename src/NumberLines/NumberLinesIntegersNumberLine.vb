' Lays out and paints a horizontal integer number line with arrowheads at both ends, tick marks
' for displayed and answer points, value labels under them, an optional placement-points caption,
' and baselines under the answer labels. Build turns the point collection into line and label
' objects whose tags hold each point's position. Refresh applies fonts, colors and widths and
' computes Height. Setup derives the pixel spacing from the width, and the SetLocation methods
' turn positions into coordinates. Call them in the order Build, Refresh, Setup, SetLocationLeft,
' SetLocationTop (or SetLocationTopForAnswerBlock). The AdjustLocation methods shift the placed
' elements, and Draw paints them at a zoom factor.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties

Namespace NumberLines
''' <summary>
''' Owns every drawing element of one number line, and ICloneable gives callers a copy whose element
''' collections are separate from this instance's.
''' </summary>
Public Class NumberLinesIntegersNumberLine
    Implements ICloneable

#Region "Declarations -------------------------------------------------------------------"

    ' Previously set fields --------------------------------------
    Private m_numberOfAllPoints As Integer

    ' Drawing elements -------------------------------------------
    Private m_displayedPointLabels As New XLabelCollection
    ''' <summary>
    ''' Answer labels, answer tick lines and answer baselines are filled by the same IsAnswerPoint
    ''' filter in the same order, so index i refers to the same point in all three.
    ''' </summary>
    Private m_answerPointLabels As New XLabelCollection
    ''' <summary>
    ''' Caption text comes from Build's placementPoints argument; font, color and height are set in
    ''' Refresh.
    ''' </summary>
    Private m_placementPointsLabel As New XLabel
    ''' <summary>
    ''' Setup sets this to True and SetLocationTopForAnswerBlock sets it to False; Draw paints the
    ''' caption only while it is True.
    ''' </summary>
    Private m_placementPointsLabelIsVisible As Boolean = True
    ''' <summary>
    ''' Each line's Tag1 holds its point's position index, which SetLocationLeft multiplies by
    ''' m_pointSpacing.
    ''' </summary>
    Private m_displayedPointLines As New XLineCollection
    ''' <summary>
    ''' Tag1 is the position, and Tag2 is 0 when the answer point is also a displayed point and 1
    ''' when it is not; Refresh colors them by Tag2.
    ''' </summary>
    Private m_answerPointLines As New XLineCollection
    ''' <summary>
    ''' Horizontal baselines drawn under answer labels, one per answer point, sized from
    ''' m_answerLabelWidth.
    ''' </summary>
    Private m_answerLines As New XLineCollection

    ' Drawing properties -----------------------------------------
    Private m_showPlacementPoints As Boolean
    Private m_topIndent As Integer = 4
    ''' <summary>
    ''' Pixels between adjacent positions, rounded to three decimals by Setup.
    ''' </summary>
    Private m_pointSpacing As Decimal

    ' XLine properties -------------------------------------------
    Private m_pointsIndent As Integer = 20

    ''' <summary>
    ''' Displayed ticks are 18 pixels tall and answer ticks 12; SetLocationTop centres the shorter
    ''' answer tick within the displayed tick's span.
    ''' </summary>
    Private m_displayedPointLineLength As Integer = 18
    Private m_answerPointLineLength As Integer = 12

    ''' <summary>
    ''' Gap between the caption row and the displayed labels, then the gap between the tick bottom
    ''' and the answer labels.
    ''' </summary>
    Private m_verticalSpacing1 As Integer = 12
    Private m_verticalSpacing2 As Integer = 2

    Private m_lineWidth As Integer = 1
    ''' <summary>
    ''' Vertical coordinate of the main horizontal line: the midpoint of the displayed ticks less
    ''' half the line width. SetLocationTop sets it and AdjustLocationTop shifts it.
    ''' </summary>
    Private m_lineTop As Decimal
    Private m_lineColor As Color = Color.Black


    ''' <summary>
    ''' Width of the widest answer label, found in Refresh, so that every baseline has the same
    ''' length whatever its label's digits.
    ''' </summary>
    Private m_answerLabelWidth As Integer

    ' Label properties -------------------------------------------
    Private m_placementPointsTextHeight As Integer
    Private m_pointsTextHeight As Integer

    ' Zoom control properties
    Public Property Width As Integer
    ''' <summary>
    ''' Height is computed in Refresh or SetLocationTopForAnswerBlock, Width is set in Setup, and
    ''' Left and Top come from the SetLocation methods.
    ''' </summary>
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer


#End Region

#Region "Build Methods"
    ''' <summary>
    ''' Discards and recreates all line and label collections from myPoints. Only positions, texts
    ''' and flags are set here; colors come from Refresh and coordinates from the SetLocation
    ''' methods.
    ''' </summary>
    Public Sub Build(myPoints As TCollection(Of NumberLinePoint), placementPoints As String)
        m_placementPointsLabel.Text = placementPoints
        m_numberOfAllPoints = myPoints.Count

        Dim myLine As XLine
        Dim myLabel As XLabel

        ' Rebuild displayed point lines
        m_displayedPointLines.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsDisplayedPoint Then
                myLine = New XLine
                ' Storing the position, not a coordinate, lets SetLocationLeft re-place the tick
                ' whenever the spacing changes.
                myLine.Tag1 = myPoints(i).Position
                m_displayedPointLines.Add(myLine)
            End If
        Next

        ' Rebuild answer point lines
        m_answerPointLines.Clear()
        For i = 0 To myPoints.Count - 1
            If (myPoints(i).IsAnswerPoint) Then
                myLine = New XLine
                myLine.Tag1 = myPoints(i).Position
                ' Tag2 separates answer points that coincide with a displayed point (0) from
                ' hidden answer points (1), which Refresh may color with the key color.
                If myPoints(i).IsDisplayedPoint Then
                    myLine.Tag2 = 0
                Else
                    myLine.Tag2 = 1
                End If
                m_answerPointLines.Add(myLine)
            End If
        Next

        ' Rebuild displayed point labels
        m_displayedPointLabels.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsDisplayedPointLabel Then
                myLabel = New XLabel
                myLabel.IsAnswer = False
                ' "n0" gives the value with the current culture's group separators and no
                ' decimals, for example 12345 becomes "12,345" under an English culture.
                myLabel.Text = myPoints(i).Value.ToString("n0", CultureInfo.CurrentCulture)
                myLabel.Tag2 = myPoints(i).Position
                m_displayedPointLabels.Add(myLabel)
            End If
        Next

        ' Rebuild answer point labels
        m_answerPointLabels.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
                myLabel = New XLabel
                myLabel.IsAnswer = True
                ' Answer labels are flagged IsAnswer and use the same culture formatting as
                ' displayed labels.
                myLabel.Text = myPoints(i).Value.ToString("n0", CultureInfo.CurrentCulture)
                myLabel.Tag2 = myPoints(i).Position
                m_answerPointLabels.Add(myLabel) ' Note: There is no Tag1 or Tag3
            End If
        Next

        ' Create answer-line (baseline) XLine collection
        m_answerLines.Clear()
        ' Baselines are created here with no coordinates; SetLocationLeft and SetLocationTop place
        ' them from the answer label at the same index.
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
                myLine = New XLine
                m_answerLines.Add(myLine)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns values as multiples of displayedPointIncrement, either the first and last point or
    ''' up to four picked from the index list from Utilities.GetRandomIndexArray. For example,
    ''' FirstLast with 5 points and increment 10 gives 0 and 40.
    ''' </summary>
    Private Function GetDisplayedValuesArray(displayedValues As DisplayedValuesEnumeration, numberOfDisplayedPoints As Integer, displayedPointIncrement As Integer) As ArrayList
        Dim displayedValuesList As New ArrayList
        Dim generator As New Random

        ' Shuffle displayed point index array
        Dim displayedPointIndex As ArrayList = Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)

        Select Case displayedValues
            Case DisplayedValuesEnumeration.FirstLast
                displayedValuesList.Add(0)
                displayedValuesList.Add((numberOfDisplayedPoints - 1) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random2
                displayedValuesList.Add(CInt(displayedPointIndex(0)) * displayedPointIncrement)
                displayedValuesList.Add(CInt(displayedPointIndex(1)) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random3
                displayedValuesList.Add(CInt(displayedPointIndex(0)) * displayedPointIncrement)
                displayedValuesList.Add(CInt(displayedPointIndex(1)) * displayedPointIncrement)
                ' The third and fourth picks are added only when there are enough points to supply
                ' them; the first two are always read.
                If numberOfDisplayedPoints > 2 Then
                    displayedValuesList.Add(CInt(displayedPointIndex(2)) * displayedPointIncrement)
                End If
            Case DisplayedValuesEnumeration.Random4
                displayedValuesList.Add(CInt(displayedPointIndex(0)) * displayedPointIncrement)
                displayedValuesList.Add(CInt(displayedPointIndex(1)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then
                    displayedValuesList.Add(CInt(displayedPointIndex(2)) * displayedPointIncrement)
                End If
                If numberOfDisplayedPoints > 3 Then
                    displayedValuesList.Add(CInt(displayedPointIndex(3)) * displayedPointIncrement)
                End If
        End Select

        Return displayedValuesList

    End Function
#End Region

#Region "Refresh and Setup Methods (immediate response to property change)"

    ''' <summary>
    ''' Applies appearance settings to every element and recomputes Height. It must run after Build,
    ''' because it iterates the collections Build fills. It must also run before SetLocationLeft,
    ''' which needs the label widths measured here.
    ''' </summary>
    Public Sub Refresh(myFont As Font, myColor As Color, keyColor As Color, showPlacementPoints As Boolean, lineColor As Color, lineWidth As Integer, lineFont As Font, lineFontColor As Color)
        m_showPlacementPoints = showPlacementPoints
        m_lineWidth = lineWidth
        m_lineColor = lineColor

        ' Set heights
        m_placementPointsTextHeight = Utilities.GetSingleLineStringHeight("0", myFont)
        m_pointsTextHeight = Utilities.GetSingleLineStringHeight("0", lineFont)

        ' Set line properties
        For Each myXLine As XLine In m_displayedPointLines
            myXLine.Color = lineColor
            myXLine.Width = lineWidth
        Next
        For Each myXLine As XLine In m_answerPointLines
            ' A tick shared with a displayed point always uses the line color. A hidden answer
            ' tick uses the line color when placement points are shown and the key color
            ' otherwise.
            If myXLine.Tag2 = 0 Then
                myXLine.Color = lineColor
            Else
                If showPlacementPoints Then
                    myXLine.Color = lineColor
                Else
                    myXLine.Color = keyColor
                End If
            End If
            myXLine.Width = lineWidth
        Next

        ' Set displayed point label font and color
        For Each myXLabel As XLabel In m_displayedPointLabels
            ' Each label gets its own Font built from the lineFont settings.
            myXLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            myXLabel.Color = lineFontColor
            ' Width must be measured after the font is set, because SetLocationLeft centres labels
            ' using it.
            myXLabel.CalculateWidth()
            myXLabel.Height = m_pointsTextHeight
        Next

        ' Set answer point label font, color, and width
        m_answerLabelWidth = 0
        For Each myXLabel As XLabel In m_answerPointLabels
            myXLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            myXLabel.Color = keyColor
            myXLabel.CalculateWidth()
            myXLabel.Height = m_pointsTextHeight
            If myXLabel.Width > m_answerLabelWidth Then
                m_answerLabelWidth = myXLabel.Width
            End If
        Next

        ' Set placement point label font and color
        m_placementPointsLabel.Font = New Font(myFont.FontFamily, myFont.Size, myFont.Style)
        m_placementPointsLabel.Height = m_placementPointsTextHeight
        m_placementPointsLabel.Color = myColor
        m_placementPointsLabel.Visible = True

        ' Stacks caption, gap, displayed labels, tick, gap and answer labels. With text heights of
        ' 15 and 13 this gives 15 + 12 + 13 + 18 + 2 + 13 = 73.
        Height = m_placementPointsTextHeight + _
                 m_verticalSpacing1 + _
                 m_pointsTextHeight + _
                 m_displayedPointLineLength + _
                 m_verticalSpacing2 + _
                 m_pointsTextHeight

    End Sub

    ''' <summary>
    ''' Sets Width, re-enables the caption, and derives m_pointSpacing. It uses m_numberOfAllPoints,
    ''' so it has to follow Build.
    ''' </summary>
    Public Sub Setup(width As Integer)
        ' This is needed by Number Line Sets. For the blackline master, the width is the whole number line.

        ' Determine the width of the number line. For the Number Line Set block it
        ' is less than the full width.
        Me.Width = width
        m_placementPointsLabelIsVisible = True

        ' Calculate point spacing
        Dim intervalWidth As Integer = width - (m_pointsIndent * 2)
        ' When the width is exactly twice the indent the interval would be zero, so the full width
        ' is used instead.
        If intervalWidth = 0 Then intervalWidth = width
        Dim pointIntervals As Integer = m_numberOfAllPoints - 1
        ' With exactly one point this divides by 1 instead of 0.
        If pointIntervals = 0 Then pointIntervals = m_numberOfAllPoints
        Dim mySpacing As Double = CDbl(intervalWidth) / CDbl(pointIntervals)
        ' Rounding to three decimals before converting to Decimal keeps the spacing at a fixed
        ' precision.
        Dim roundedSpacing As Double = Math.Round(mySpacing, 3)
        m_pointSpacing = CDec(roundedSpacing)
    End Sub

    ''' <summary>
    ''' Styles every baseline the same way. Draw still paints them only when placement points are
    ''' shown.
    ''' </summary>
    Public Sub SetAnswerLineOptions(answerLineOptions As Common.AnswerLineProperties)
        For Each myLine As XLine In m_answerLines
            myLine.Color = answerLineOptions.MyAnswerLineColor
            myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            myLine.Visible = answerLineOptions.MyAnswerLineVisibility
            myLine.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub


    ''' <summary>
    ''' Recolors only the answer labels; answer tick colors keep what Refresh gave them.
    ''' </summary>
    Public Sub ApplyKeyColorChange(keyColor As Color)
        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Color = keyColor
        Next
    End Sub

#End Region


#Region "SetLocation Methods  (2nd Phase BUILD) --------------------------------------"

    ''' <summary>
    ''' Sets horizontal coordinates. Ticks sit at left + 20 + spacing × position, so left 50,
    ''' spacing 40 and position 3 give 190. Needs Setup's spacing and Refresh's label widths.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)
        Me.Left = left

        Dim myPosition As Decimal

        ' Position point label (this is just for the designer view)
        m_placementPointsLabel.Left = left

        ' Set XLine positions'
        Dim startingPoint As Integer = left + m_pointsIndent
        For Each myXLine As XLine In m_displayedPointLines
            myPosition = startingPoint + (m_pointSpacing * myXLine.Tag1)
            myXLine.X1 = myPosition
            myXLine.X2 = myPosition
        Next
        For Each myXLine As XLine In m_answerPointLines
            myPosition = startingPoint + (m_pointSpacing * myXLine.Tag1)
            myXLine.X1 = myPosition
            myXLine.X2 = myPosition
        Next

        ' Set XLabel locations
        For Each myXLabel As XLabel In m_displayedPointLabels
            ' The label centre is rounded to a whole pixel. A label 21 wide at 190 gets Left
            ' CInt(179.5) + 1, which is 180 + 1 = 181 because CInt rounds half to even.
            myPosition = CInt(startingPoint + (m_pointSpacing * myXLabel.Tag2))
            myXLabel.Left = CInt(myPosition - (myXLabel.Width / 2)) + 1
        Next
        For Each myXLabel As XLabel In m_answerPointLabels
            myPosition = CInt(startingPoint + (m_pointSpacing * myXLabel.Tag2))
            myXLabel.Left = CInt(myPosition - (myXLabel.Width / 2)) + 1
        Next

        ' Set answer-line (baseline) XLine locations
        For i = 0 To m_answerLines.Count - 1
            ' Each baseline is centred under its label but takes the widest label's width. For
            ' example, Left 181, width 21 and widest 30 give X1 = 181 + 10 - 15 = 176 and X2 =
            ' 206. The answer labels must already be placed, which the loop above does.
            m_answerLines(i).X1 = m_answerPointLabels(i).Left + m_answerPointLabels(i).Width \ 2 - m_answerLabelWidth \ 2
            m_answerLines(i).X2 = m_answerPointLabels(i).Left + m_answerPointLabels(i).Width \ 2 + m_answerLabelWidth \ 2
        Next
    End Sub

    ''' <summary>
    ''' Sets vertical coordinates from the top down: caption, gap, displayed labels, ticks, gap,
    ''' answer labels, then baselines. Needs the heights Refresh computed.
    ''' </summary>
    Public Sub SetLocationTop(top As Integer)
        ' This is needed by Number Line Sets For example, 
        ' the Displayed Values occurs after the topIndent.

        Me.Top = top

        Dim myTop As Integer = top


        ' Set the placement point label
        m_placementPointsLabel.Top = myTop

        ' Set the numbering line area (XLines and XLabels)
        myTop += m_placementPointsTextHeight
        myTop += m_verticalSpacing1

        For Each myXLabel As XLabel In m_displayedPointLabels
            ' Save the displayed label Top
            myXLabel.Top = myTop
        Next

        myTop += m_pointsTextHeight

        ' With the default 18-pixel tick and width 1 this is myTop + 9 - 0.5, the middle of the
        ' displayed ticks, where Draw paints the main line.
        m_lineTop = myTop + CInt(m_displayedPointLineLength * 0.5) - (m_lineWidth / 2)
        For Each myXLine As XLine In m_displayedPointLines
            ' Save the vertical positions of the displayed-point lines
            ' --- the stubs will be drawn later on
            myXLine.Y1 = myTop
            myXLine.Y2 = myTop + m_displayedPointLineLength
        Next

        ' (18 - 12) × 0.5 = 3, so answer ticks span myTop + 3 to myTop + 15, centred on the main
        ' line.
        Dim verticalAdjustment As Integer = (m_displayedPointLineLength - m_answerPointLineLength) * 0.5
        For Each myXLine As XLine In m_answerPointLines
            ' Save the vertical positions of the answer-point lines
            ' --- the stubs will be drawn later on
            myXLine.Y1 = myTop + verticalAdjustment
            myXLine.Y2 = myTop + m_answerPointLineLength + verticalAdjustment
        Next

        For Each myXLabel As XLabel In m_answerPointLabels
            ' Answer labels sit below the bottom of the displayed tick, not the shorter answer
            ' tick.
            myXLabel.Top = myTop + m_displayedPointLineLength + m_verticalSpacing2
        Next


        ' Set answer-line (baseline) XLine locations
        For i = 0 To m_answerLines.Count - 1
            ' Y1 equals Y2 so that each baseline is horizontal, running along the bottom edge of
            ' its answer label.
            m_answerLines(i).Y1 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
            m_answerLines(i).Y2 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
        Next
    End Sub

    ''' <summary>
    ''' The same vertical layout as SetLocationTop without the caption row. Height drops the caption
    ''' height and the first gap, and the caption is hidden.
    ''' </summary>
    Public Sub SetLocationTopForAnswerBlock(top As Integer)
        ' This is needed by Number Line Sets For example, 
        ' the Displayed Values occurs after the topIndent.

        Me.Top = top
        Height = m_pointsTextHeight + _
                 m_displayedPointLineLength + _
                 m_verticalSpacing2 + _
                 m_pointsTextHeight
        ' Draw skips the caption while this is False; only Setup sets it back to True.
        m_placementPointsLabelIsVisible = False

        ' This IS the top of a pointLabels.Height

        Dim myTop As Integer = top

        ' Set the numbering line area (XLines and XLabels)

        For Each myXLabel As XLabel In m_displayedPointLabels
            ' Save the displayed label Top
            myXLabel.Top = myTop
        Next

        myTop += m_pointsTextHeight

        ' Main line position uses the same midpoint rule as SetLocationTop, starting one row
        ' higher.
        m_lineTop = myTop + CInt(m_displayedPointLineLength * 0.5) - (m_lineWidth / 2)
        For Each myXLine As XLine In m_displayedPointLines
            ' Save the vertical positions of the displayed-point lines
            ' --- the stubs will be drawn later on
            myXLine.Y1 = myTop
            myXLine.Y2 = myTop + m_displayedPointLineLength
        Next

        Dim verticalAdjustment As Integer = (m_displayedPointLineLength - m_answerPointLineLength) * 0.5
        For Each myXLine As XLine In m_answerPointLines
            ' Save the vertical positions of the answer-point lines
            ' --- the stubs will be drawn later on
            myXLine.Y1 = myTop + verticalAdjustment
            myXLine.Y2 = myTop + m_answerPointLineLength + verticalAdjustment
        Next

        For Each myXLabel As XLabel In m_answerPointLabels
            myXLabel.Top = myTop + m_displayedPointLineLength + m_verticalSpacing2
        Next

        ' Set answer-line (baseline) XLine locations
        For i = 0 To m_answerLines.Count - 1
            m_answerLines(i).Y1 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
            m_answerLines(i).Y2 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
        Next
    End Sub

    ''' <summary>
    ''' Shifts every element by a delta without recomputing from positions and spacing, so the
    ''' current layout is kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' this occurs when the index column is toggled
        Left += leftAdjustment

        ' Position point label (this is just for the designer view)
        m_placementPointsLabel.Left += leftAdjustment

        ' Set XLine positions'
        For Each myXLine As XLine In m_displayedPointLines
            myXLine.AdjustLocationLeft(leftAdjustment)
        Next
        For Each myXLine As XLine In m_answerPointLines
            myXLine.AdjustLocationLeft(leftAdjustment)
        Next

        ' Set XLabel locations
        For Each myXLabel As XLabel In m_displayedPointLabels
            myXLabel.Left += leftAdjustment
        Next
        For Each myXLabel As XLabel In m_answerPointLabels
            myXLabel.Left += leftAdjustment
        Next

        For Each myXLine As XLine In m_answerLines
            myXLine.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' m_lineTop must move too, because Draw places the main line from it rather than from the
    ''' ticks.
    ''' </summary>
    Public Sub AdjustLocationTop(topAdjustment As Integer)
        ' Other Blocks were drawn above and below number lines,
        ' so when they move around the number line must move.
        Top += topAdjustment

        ' Position points
        m_lineTop += topAdjustment

        ' Position point label (this is just for the designer view)
        m_placementPointsLabel.Top += topAdjustment

        ' Set XLine positions'
        For Each myXLine As XLine In m_displayedPointLines
            myXLine.AdjustLocationTop(topAdjustment)
        Next
        For Each myXLine As XLine In m_answerPointLines
            myXLine.AdjustLocationTop(topAdjustment)
        Next

        ' Set XLabel locations
        For Each myXLabel As XLabel In m_displayedPointLabels
            myXLabel.Top += topAdjustment
        Next
        For Each myXLabel As XLabel In m_answerPointLabels
            myXLabel.Top += topAdjustment
        Next

        ' Set answer-line (baseline) XLine locations
        For Each myXLine As XLine In m_answerLines
            myXLine.AdjustLocationTop(topAdjustment)
        Next
    End Sub

#End Region

#Region "Draw Method"
    ''' <summary>
    ''' Paints the main line, then the ticks, labels and baselines, each scaled by zoom and moved by
    ''' the offsets. Answer ticks, answer labels and baselines depend on drawKey and
    ''' m_showPlacementPoints.
    ''' </summary>
    Public Sub Draw(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        If myGraphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim myNumberLinePen As Pen = Nothing
        Dim myLeft As Single
        Dim myRight As Single
        Dim myTop As Single
        Dim myBottom As Single
        Dim myArrowHeadCap As Drawing2D.AdjustableArrowCap = Nothing
        Dim lineWidth As Single
        Dim lineHalfWidth As Integer

        Try

            ' The pen width scales with zoom, but the half-width offset is taken from the unscaled
            ' width. CInt(0.5) gives 0 for width 1 and CInt(1.5) gives 2 for width 3.
            lineWidth = m_lineWidth * zoom
            lineHalfWidth = CInt(m_lineWidth / 2)

            ' The main line spans the full Width, including both 20-pixel indents, so the
            ' arrowheads extend past the end ticks.
            myLeft = (Left * zoom) - offsetLeft
            myRight = ((Left + Width) * zoom) - offsetLeft

            ' Top and bottom are equal, so the main line is horizontal.
            myTop = ((m_lineTop + lineHalfWidth) * zoom) - offsetTop
            myBottom = ((m_lineTop + lineHalfWidth) * zoom) - offsetTop


            myNumberLinePen = New Pen(m_lineColor, lineWidth)

            ' One arrow cap serves both ends; it is built from the unscaled width, the printer
            ' flag and zoom.
            myArrowHeadCap = NumberLineUtilities.GetAdjustableArrowHeadCap(m_lineWidth, toPrinter, zoom)

            myNumberLinePen.CustomEndCap = myArrowHeadCap
            myNumberLinePen.CustomStartCap = myArrowHeadCap

            ' Anti-aliasing is on only for the main line and its arrowheads, and is reset to None
            ' before the ticks are drawn.
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            myGraphics.DrawLine(myNumberLinePen, myLeft, myTop, myRight, myBottom)
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None

            ' Draw dashes for displayed-point lines
            For Each myXLine As XLine In m_displayedPointLines
                myXLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next

            ' Draw answer-point lines
            If drawKey OrElse m_showPlacementPoints Then
                For Each myXLine As XLine In m_answerPointLines
                    myXLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

            ' Draw labels
            If m_placementPointsLabelIsVisible Then
                m_placementPointsLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            For Each myXLabel As XLabel In m_displayedPointLabels
                myXLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            ' Answer values are printed only on the key.
            If drawKey Then
                For Each myXLabel As XLabel In m_answerPointLabels
                    myXLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
            End If

            ' Baselines depend only on m_showPlacementPoints, so they appear on both key and
            ' non-key output.
            If m_showPlacementPoints Then
                ' Draw answer-line (baseline) XLines 
                For Each myXLine As XLine In m_answerLines
                    myXLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

        Finally

            ' The Finally block releases the pen and arrow cap even when a draw call throws.
            If myNumberLinePen IsNot Nothing Then
                myNumberLinePen.Dispose()
            End If

            If myArrowHeadCap IsNot Nothing Then
                myArrowHeadCap.Dispose()
            End If

        End Try

    End Sub
#End Region

#Region "Cloning --------------------------------------------------------------------------"
    ''' <summary>
    ''' MemberwiseClone copies the value fields, such as spacing, heights and position. Each element
    ''' field is then replaced with the result of its own Clone call, so the copy does not point at
    ''' this instance's collection objects.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Make a shallow copy.
        Dim myCopy = CType(MemberwiseClone(), NumberLinesIntegersNumberLine)

        ' Make a deep copy
        myCopy.m_placementPointsLabel = CType(m_placementPointsLabel.Clone, XLabel)

        myCopy.m_displayedPointLines = CType(m_displayedPointLines.Clone, XLineCollection)
        myCopy.m_answerPointLines = CType(m_answerPointLines.Clone, XLineCollection)

        myCopy.m_displayedPointLabels = CType(m_displayedPointLabels.Clone, XLabelCollection)
        myCopy.m_answerPointLabels = CType(m_answerPointLabels.Clone, XLabelCollection)

        myCopy.m_answerLines = CType(m_answerLines.Clone, XLineCollection)

        Return myCopy
    End Function
#End Region

End Class
End Namespace
