Imports ZallaLor.MathResourceStudio7.Fractions

Namespace NumberLines
''' <summary>
''' One fraction number line with shown-point ticks and labels, fraction labels for placement
''' points, and an answer key. Call Build, then Refresh and Setup, then SetLocationLeft, then
''' SetLocationTop or SetLocationTopForAnswerBlock. Each step reads fields set by the earlier ones.
''' </summary>
Public Class NumberLinesFractionsNumberLine
    Implements ICloneable

#Region " Declarations "

    Private m_numberOfAllPoints As Integer

#Region " Points "

    'NumberLine data collections
    Private m_displayedPointLabels As New Components.XLabelCollection 'replaced the arraylist
    Private m_answerPointLabels As New MyCollections.TCollection(Of Components.XFractionLabel)
    Private m_placementPointLabels As New MyCollections.TCollection(Of Components.XFractionLabel)

    'line data collections
    Private m_placementPointLabelsAreVisible As Boolean = True
    'the default number line point label position and contents are displayed
    Private m_displayedPointLines As New Components.XLineCollection
    Private m_answerPointLines As New Components.XLineCollection
    Private m_answerLines As New Components.XLineCollection

#End Region

#Region " Properties "

    Private m_showPlacementPoints As Boolean
    Private m_pointSpacing As Decimal
    Private m_pointsIndent As Integer = 20
    Private m_displayedPointLineLength As Integer = 18
    Private m_answerPointLineLength As Integer = 12
    Private m_verticalSpacing1 As Integer = 12
    ''' <summary>
    ''' Holds the padding between answer blocks or the padding between the answer labels and the answer line.  
    ''' </summary>
    Private m_verticalSpacing2 As Integer = 0
    Private m_lineWidth As Integer = 1
    ''' <summary>
    ''' The top of the line.  It is a decimal value so lines can be drawn exactly in between pixels
    ''' </summary>
    Private m_lineTop As Decimal
    Private m_lineColor As Color = Color.Black
    Private m_fractionFontHeight As Single
    Private m_placementPointsTextHeight As Integer
    Private m_pointsTextHeight As Integer
    Private m_fractionalPointsTextHeight As Integer

    Private m_answerLabelsHeight As Integer
    Private m_answerLabelsWidth As Integer
#End Region

#Region " Layout "
    ''' <summary>
    ''' The width of the number line in pixels.
    ''' </summary>
    Public Property Width As Integer
    ''' <summary>
    ''' The height of the number line in pixels.
    ''' </summary>
    Public Property Height As Integer
    ''' <summary>
    ''' The left position in pixels from the left edge of the parent panel.
    ''' </summary>
    Public Property Left As Integer
    ''' <summary>
    ''' The top position in pixels from the top of the parent panel.
    ''' </summary>
    Public Property Top As Integer
#End Region

#End Region

#Region " Constructors "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Fills the private variable fields with values needed by the other Build methods.
    ''' </summary>
    Public Sub Build(
            ByVal myPoints As MyCollections.TCollection(Of NumberLinePoint),
            ByVal myPlacementPointIndexes As String,
            ByVal denominator As Integer)

        ' Setup uses this count for the point spacing, so Build must run before Setup.
        m_numberOfAllPoints = myPoints.Count

        'the data collections must be cleared because the Build methods are called each time
        'a scalar property changes.  The Setup method does not create new objects.
        'and updates the data in the objects already created.

        'line collections
        Me.m_displayedPointLines.Clear()
        For z As Integer = 0 To myPoints.Count - 1
            If myPoints.Item(z).IsDisplayedPoint Then
                Dim myLine As New Components.XLine
                ' Tag1 holds the point position. SetLocationLeft turns it into X as indent +
                ' spacing × Tag1.
                myLine.Tag1 = myPoints.Item(z).Position
                Me.m_displayedPointLines.Add(myLine)
            End If
        Next

        Me.m_answerPointLines.Clear()
        For z As Integer = 0 To myPoints.Count - 1
            If myPoints.Item(z).IsAnswerPoint Then
                Dim myLine As New Components.XLine
                myLine.Tag1 = myPoints.Item(z).Position
                'if the point corresponding to the answer point is visible, set the
                'line to draw from the answer point to the nearest visible point.
                If myPoints.Item(z).IsDisplayedPoint Then
                    ' Tag2 is a flag that Refresh reads. 0 means the answer point is also a shown
                    ' point, and its tick always uses the line colour. 1 means it is not, and its
                    ' tick uses the key colour unless placement points are shown.
                    myLine.Tag2 = 0
                Else
                    myLine.Tag2 = 1
                End If
                Me.m_answerPointLines.Add(myLine)
            End If
        Next

        'Build methods for the default labels that include answer rounding
        Me.m_displayedPointLabels.Clear()
        For z As Integer = 0 To myPoints.Count - 1
            If myPoints.Item(z).IsDisplayedPointLabel Then
                Dim myLabel As New Components.XLabel
                myLabel.IsAnswer = False
                ' G29 shows the value with no trailing zeros and the current culture's decimal
                ' separator.
                myLabel.Text = myPoints.Item(z).Value.ToString("G29", System.Globalization.CultureInfo.CurrentCulture)
                myLabel.Tag2 = myPoints.Item(z).Position
                Me.m_displayedPointLabels.Add(myLabel)
            End If
        Next

        'placement point labels
        'parse myPlacementPointIndexes into an array of integers using the | as the delimiter
        Dim myDelimiter As Char = "|"c
        Dim myPlacementPointIndexArray() As String = myPlacementPointIndexes.Split(myDelimiter)
        Dim myPointNumber As Integer
        Dim myFraction As Fraction
        m_placementPointLabels.Clear()
        For z As Integer = 0 To myPlacementPointIndexArray.Length - 1
            ' Each piece must be an integer that is a valid index into myPoints. An empty string
            ' splits into one empty piece, and CInt then throws.
            myPointNumber = CInt(myPlacementPointIndexArray(z))

            ' The second Fraction argument is True only for thirds. The answer labels below use
            ' the same rule, so a placement label and its answer label agree.
            If denominator = 3 Then
                myFraction = New Fraction(myPoints(myPointNumber).Value, True)
            Else
                myFraction = New Fraction(myPoints(myPointNumber).Value, False)
            End If
            myFraction.ToLowestTerms()
            Dim myPlacementPointLabel As New Components.XFractionLabel
            myPlacementPointLabel.SetValues(myFraction)
            Me.m_placementPointLabels.Add(myPlacementPointLabel)
        Next

        'answer point labels
        m_answerPointLabels.Clear()
        For z As Integer = 0 To myPoints.Count - 1
            If myPoints.Item(z).IsAnswerPoint Then
                If denominator = 3 Then
                    myFraction = New Fraction(myPoints(z).Value, True)
                Else
                    myFraction = New Fraction(myPoints(z).Value, False)
                End If
                myFraction.ToLowestTerms()
                Dim myLabel As New Components.XFractionLabel
                myLabel.SetValues(myFraction)
                myLabel.IsKey = True
                ' Tag2 holds the point position, which SetLocationLeft uses to centre the label
                ' under its point.
                myLabel.Tag2 = myPoints.Item(z).Position
                Me.m_answerPointLabels.Add(myLabel)
            End If
        Next

        'answer lines
        Me.m_answerLines.Clear()
        For z As Integer = 0 To myPoints.Count - 1
            If myPoints.Item(z).IsAnswerPoint Then
                ' One blank is added per answer point, in the same order as the answer labels,
                ' which SetLocationLeft relies on.
                Dim myLabel As New Components.XLine
                Me.m_answerLines.Add(myLabel)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns an ArrayList containing integers showing the positions of the points that
    ''' should be displayed.  
    ''' </summary>
    Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration,
                                      ByVal numberOfDisplayedPoints As Integer,
                                      ByVal displayedPointIncrement As Integer) As ArrayList

        Dim myDisplayedPointIndexes As New ArrayList
        Dim myRnd As New Random

        Dim myRandomIndexes = MyMath.Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)

        Select Case displayedValues
            Case DisplayedValuesEnumeration.FirstLast
                'add the first and last values
                myDisplayedPointIndexes.Add(0)
                ' The last index is the highest displayed point times the increment. 5 displayed
                ' points with increment 2 give 0 and 8.
                myDisplayedPointIndexes.Add((numberOfDisplayedPoints - 1) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random2
                'add two random values
                myDisplayedPointIndexes.Add(CInt(myRandomIndexes(0)) * displayedPointIncrement)
                myDisplayedPointIndexes.Add(CInt(myRandomIndexes(1)) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random3
                'add three random values
                myDisplayedPointIndexes.Add(CInt(myRandomIndexes(0)) * displayedPointIncrement)
                myDisplayedPointIndexes.Add(CInt(myRandomIndexes(1)) * displayedPointIncrement)
                ' The third and fourth picks are skipped when there are too few displayed points
                ' to fill them.
                If numberOfDisplayedPoints > 2 Then myDisplayedPointIndexes.Add(CInt(myRandomIndexes(2)) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random4
                'add four random values
                myDisplayedPointIndexes.Add(CInt(myRandomIndexes(0)) * displayedPointIncrement)
                myDisplayedPointIndexes.Add(CInt(myRandomIndexes(1)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then myDisplayedPointIndexes.Add(CInt(myRandomIndexes(2)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 3 Then myDisplayedPointIndexes.Add(CInt(myRandomIndexes(3)) * displayedPointIncrement)
        End Select
        Return myDisplayedPointIndexes
    End Function

    ''' <summary>
    ''' Updates properties on existing point objects, such as the text and the fonts.
    ''' Points are sized based on the text values of the point.
    ''' </summary>
    Public Sub Refresh(
        ByVal myFont As Font,
        ByVal myColor As Color,
        ByVal keyColor As Color,
        ByVal showPlacementPoints As Boolean,
        ByVal lineColor As Color,
        ByVal lineWidth As Integer,
        ByVal lineFont As Font,
        ByVal lineFontColor As Color)

        Me.m_showPlacementPoints = showPlacementPoints
        Me.m_lineWidth = lineWidth
        Me.m_lineColor = lineColor

        'points do not have decimal places, so this call is to 
        'get the height of any single line of text
        Me.m_placementPointsTextHeight = Utilities.GetSingleLineStringHeight("0", myFont)
        Me.m_pointsTextHeight = Utilities.GetSingleLineStringHeight("0", lineFont)

        'update displayed points
        For Each myLine As Components.XLine In Me.m_displayedPointLines
            myLine.Color = lineColor
            myLine.Width = lineWidth
        Next

        'update answer points
        For Each myLine As Components.XLine In Me.m_answerPointLines
            ' Answer ticks that sit on shown points always use the line colour. The rest use the
            ' key colour unless placement points are shown.
            If myLine.Tag2 = 0 Then
                myLine.Color = lineColor
            Else
                If showPlacementPoints Then
                    myLine.Color = lineColor
                Else
                    myLine.Color = keyColor
                End If
            End If
            myLine.Width = lineWidth
        Next

        Dim fractionFont As Font = Nothing
        ' Fraction parts use a font 1.5 points smaller than the line font, so 12 pt gives 10.5 pt.
        ' Its height drives the offset for "#" labels in SetLocationTop.
        fractionFont = New Font(lineFont.FontFamily, CSng(lineFont.Size - 1.5), lineFont.Style)
        Me.m_fractionFontHeight = fractionFont.Height

        For Each myLabel As Components.XLabel In Me.m_displayedPointLabels
            myLabel.Font = lineFont
            myLabel.Color = lineFontColor
            myLabel.CalculateWidth()

            ' A zero-width label is clamped to 1 px so that centring and later sizing never work
            ' with a zero width.
            If myLabel.Width = 0 Then myLabel.Width = 1
            myLabel.Height = Me.m_pointsTextHeight
        Next

        'update answer points
        m_answerLabelsHeight = 0
        m_answerLabelsWidth = 0
        For Each myPoint As Components.XFractionLabel In Me.m_answerPointLabels
            myPoint.Update(lineFont, fractionFont, lineFontColor, keyColor)
            myPoint.CalculateDimensions()
            If myPoint.Width = 0 Then myPoint.Width = 1
            ' The tallest answer label sets the height of the answer block and the Y of the
            ' blanks. The widest sets the width of every blank in SetLocationLeft.
            If myPoint.Height > m_answerLabelsHeight Then m_answerLabelsHeight = myPoint.Height
            If myPoint.Width > m_answerLabelsWidth Then m_answerLabelsWidth = myPoint.Width
        Next

        fractionFont = New Font(myFont.FontFamily, CSng(myFont.Size - 1.5), myFont.Style)
        ' This is reset so it holds the tallest placement label. With no placement labels it stays
        ' 0 and adds no height.
        Me.m_placementPointsTextHeight = 0
        For Each myLabel As Components.XFractionLabel In Me.m_placementPointLabels
            myLabel.Update(myFont, fractionFont, myColor, myColor)
            myLabel.CalculateDimensions()
            If myLabel.Height > Me.m_placementPointsTextHeight Then Me.m_placementPointsTextHeight = myLabel.Height
        Next

        'placementPointText
        'lineText
        'lineDisplayedPointText
        'lineAnswerPointText
        Me.Height = Me.m_placementPointsTextHeight + Me.m_verticalSpacing1 + Me.m_pointsTextHeight + Me.m_displayedPointLineLength + Me.m_verticalSpacing2 + Me.m_answerLabelsHeight

    End Sub

    ''' <summary>
    ''' Height will be set in the Refresh method.  
    ''' </summary>
    Public Sub Setup(ByVal width As Integer)
        Me.Width = width
        m_placementPointLabelsAreVisible = True

        'The first point of the number line is indented from the beginning of the
        'line.  Therefore, calculate the size of the series of spaces from
        'the end of the indent to the end of the line.
        Dim myLineSize As Integer = width - (m_pointsIndent * 2)
        'an integer pixel width for the entire series of spaces
        If myLineSize = 0 Then myLineSize = width
        'an integer pixel width for each space
        Dim mySpaces As Integer = m_numberOfAllPoints - 1
        ' With a single point there are no gaps, so it is divided by 1 to avoid division by zero.
        If mySpaces = 0 Then mySpaces = m_numberOfAllPoints
        ' Spacing is the usable length over the gaps. Width 400 minus two 20 px indents is 360,
        ' and 8 points give 7 gaps, so 51.429 after rounding to 3 places.
        Dim myPointSpacing As Double = myLineSize / mySpaces
        ' The spacing is rounded to 3 decimals, so the last point can drift by up to the rounding
        ' error times the number of gaps.
        Me.m_pointSpacing = Math.Round(myPointSpacing, 3)
    End Sub

    ''' <summary>
    ''' Used to set visibility attributes on answer line objects that are different from the visibility
    ''' attributes of displayed points.
    ''' </summary>
    Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each line As Components.XLine In m_answerLines
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    ''' <summary>
    ''' Applies color changes required when the user changes the key color while the key 
    ''' is showing.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the answer labels are recoloured here. Answer ticks keep the colour they were given
        ' in Refresh.
        For Each fractionLabel As Components.XFractionLabel In m_answerPointLabels
            fractionLabel.SetColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Setting the left puts points and labels in their correct locations
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left

        ' Every X is measured from the number line's left edge plus the indent, so the first point
        ' sits 20 px in.
        Dim singleLeft As Single = left + Me.m_pointsIndent

        'set left of placement point labels
        Dim plX1 As Single = singleLeft
        For Each labelObject As Components.XFractionLabel In Me.m_placementPointLabels
            ' Placement labels are not placed at their points. They run left to right from the
            ' indent, with each next centre moved by the previous label's width plus a 30 px gap.
            ' Two 20 px labels starting at 20 are centred at 20 and 70.
            labelObject.SetHorizontalLeft(CInt(plX1 - labelObject.Width / 2) + 1)
            plX1 += (labelObject.Width + 30)
        Next

        'set left of point lines
        Dim x As Single
        For Each lineObject As Components.XLine In Me.m_displayedPointLines
            'calculate the X postion of the line
            x = singleLeft + (Me.m_pointSpacing * lineObject.Tag1)
            lineObject.X1 = x
            lineObject.X2 = x
        Next

        'set left of aswer point lines
        For Each lineObject As Components.XLine In Me.m_answerPointLines
            'calculate the X postion of the line
            x = singleLeft + (Me.m_pointSpacing * lineObject.Tag1)
            lineObject.X1 = x
            lineObject.X2 = x
        Next

        'set left of default point labels
        Dim lX As Single
        For Each labelObject As Components.XLabel In Me.m_displayedPointLabels
            'calculate the X postion of the label
            lX = CInt(singleLeft + (Me.m_pointSpacing * labelObject.Tag2))
            ' Centre the label on the point, plus 1 px. A centre of 140 and width 20 give Left
            ' 131.
            labelObject.Left = CInt(lX - labelObject.Width / 2) + 1
        Next

        'set left of answer point labels
        Dim alX As Single
        For Each labelObject As Components.XFractionLabel In Me.m_answerPointLabels
            'calculate the X postion of the label
            alX = CInt(singleLeft + (Me.m_pointSpacing * labelObject.Tag2))
            labelObject.SetHorizontalLeft(CInt(alX - labelObject.Width / 2) + 1)
        Next

        'answer lines
        For z As Integer = 0 To Me.m_answerLines.Count - 1
            ' The answer lines and the answer labels are paired by index. Build adds to both lists
            ' from the same IsAnswerPoint test in the same point order, so their counts and order
            ' match. Each blank is centred on its label and is as wide as the widest answer label.
            ' For example, Left 100, Width 20 and widest 30 give X1 = 95 and X2 = 125.
            Me.m_answerLines.Item(z).X1 = Me.m_answerPointLabels.Item(z).Left + (Me.m_answerPointLabels.Item(z).Width \ 2) - (Me.m_answerLabelsWidth \ 2)
            Me.m_answerLines.Item(z).X2 = Me.m_answerPointLabels.Item(z).Left + (Me.m_answerPointLabels.Item(z).Width \ 2) + (Me.m_answerLabelsWidth \ 2)
        Next
    End Sub

    ''' <summary>
    ''' Setting the top puts points and labels in their correct locations.  Setting the top
    ''' must take place after Refresh and after SetLocationLeft because those method set
    ''' variables used here. 
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        'placement point labels
        For Each fractionLabel As Components.XFractionLabel In Me.m_placementPointLabels
            ' A label whose numerator text is "#" is lowered by half the fraction-font height,
            ' less 1 px here. A height of 16 gives an offset of 7.
            If fractionLabel.Numerator.Text = "#" Then
                fractionLabel.SetLocationTop(top + CInt(Me.m_fractionFontHeight / 2) - 1)
            Else
                fractionLabel.SetLocationTop(top)
            End If
        Next
        ' Shown-point labels go below the placement labels and the first vertical spacing.
        Dim currentTop As Integer = top + Me.m_placementPointsTextHeight + m_verticalSpacing1
        For Each labelObject As Components.XLabel In Me.m_displayedPointLabels
            labelObject.Top = currentTop
        Next

        'increment the top to leave room for the label text so the lines will be drawn
        'below the label text
        currentTop += Me.m_pointsTextHeight
        'set the top of the lines leaving room for the label above and the answer point
        Me.m_lineTop = currentTop + CInt(Me.m_displayedPointLineLength * 0.5) - Me.m_lineWidth / 2
        'set displayed point line tops
        For Each lineObject As Components.XLine In Me.m_displayedPointLines
            ' Shown-point ticks start just below the shown-point labels and run the full tick
            ' length.
            lineObject.Y1 = currentTop
            lineObject.Y2 = currentTop + Me.m_displayedPointLineLength
        Next
        'set the top of the answer point lines half-way between the displayed lines so they
        'will be centered
        'the answer lines are half(?) the size of the displayed point lines
        Dim adTop As Integer = CInt((Me.m_displayedPointLineLength - Me.m_answerPointLineLength) * 0.5)
        For Each lineObject As Components.XLine In Me.m_answerPointLines
            lineObject.Y1 = currentTop + adTop
            lineObject.Y2 = currentTop + Me.m_answerPointLineLength + adTop
        Next

        'increment the top to leave room for the line below
        currentTop += (Me.m_displayedPointLineLength + m_verticalSpacing2)
        ' Answer labels start below the ticks and the second vertical spacing.
        For Each fractionLabel As Components.XFractionLabel In Me.m_answerPointLabels
            If fractionLabel.Numerator.Text = "#" Then
                ' "#" answer labels are lowered by the full half fraction-font height, with no 1
                ' px reduction here.
                fractionLabel.SetLocationTop(currentTop + CInt(Me.m_fractionFontHeight / 2))
            Else
                fractionLabel.SetLocationTop(currentTop)
            End If
        Next

        'answer lines
        For z As Integer = 0 To Me.m_answerLines.Count - 1
            ' Each blank is a horizontal line at the bottom of the answer block, measured from the
            ' tallest answer label, so all blanks share one Y.
            Me.m_answerLines.Item(z).Y1 = currentTop + Me.m_answerLabelsHeight
            Me.m_answerLines.Item(z).Y2 = currentTop + Me.m_answerLabelsHeight
        Next
    End Sub

    ''' <summary>
    ''' This method is used instead of the SetLocationTop method when there is no
    ''' placement point associated with the answer block.  It is from a version prior
    ''' to the addition of the VerticalSpacing2 variable, and it can be updated anytime.
    ''' </summary>
    Public Sub SetLocationTopForAnswerBlock(ByVal top As Integer)
        Me.Top = top
        ' This height leaves out the placement labels and the first vertical spacing. Those are
        ' the parts this layout skips.
        Me.Height = Me.m_pointsTextHeight + Me.m_displayedPointLineLength + Me.m_verticalSpacing2 + Me.m_answerLabelsHeight
        ' Draw skips placement labels while this is False, and only Setup sets it back to True.
        m_placementPointLabelsAreVisible = False
        Dim currentTop As Integer = top
        For Each labelObject As Components.XLabel In Me.m_displayedPointLabels
            labelObject.Top = currentTop
        Next

        'increment the top to leave room for the label text so the lines will be drawn
        'below the label text
        currentTop += Me.m_pointsTextHeight
        'set the top of the lines leaving room for the label above and the answer point
        Me.m_lineTop = currentTop + CInt(Me.m_displayedPointLineLength * 0.5) - Me.m_lineWidth / 2
        'set displayed point line tops
        For Each lineObject As Components.XLine In Me.m_displayedPointLines
            lineObject.Y1 = currentTop
            lineObject.Y2 = currentTop + Me.m_displayedPointLineLength
        Next
        'set the top of the answer point lines half-way between the displayed lines so they
        'will be centered
        'the answer lines are half(?) the size of the displayed point lines
        Dim adTop As Integer = CInt((Me.m_displayedPointLineLength - Me.m_answerPointLineLength) * 0.5)
        For Each lineObject As Components.XLine In Me.m_answerPointLines
            lineObject.Y1 = currentTop + adTop
            lineObject.Y2 = currentTop + Me.m_answerPointLineLength + adTop
        Next


        'increment the top to leave room for the answer line
        currentTop += Me.m_displayedPointLineLength + m_verticalSpacing2
        'answer points
        For Each fractionLabel As Components.XFractionLabel In Me.m_answerPointLabels
            If fractionLabel.Numerator.Text = "#" Then
                fractionLabel.SetLocationTop(currentTop + CInt(Me.m_fractionFontHeight / 2))
            Else
                fractionLabel.SetLocationTop(currentTop)
            End If
        Next

        'answer lines
        For z As Integer = 0 To Me.m_answerLines.Count - 1
            Me.m_answerLines.Item(z).Y1 = currentTop + Me.m_answerLabelsHeight
            Me.m_answerLines.Item(z).Y2 = currentTop + Me.m_answerLabelsHeight
        Next

    End Sub

    ''' <summary>
    ''' m_lineTop is not changed here because Draw takes the main line's X values from Me.Left.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
        For Each labelObject As Components.XFractionLabel In Me.m_placementPointLabels
            labelObject.AdjustLocationLeft(leftAdjustment)
        Next
        For Each lineObject As Components.XLine In Me.m_displayedPointLines
            lineObject.AdjustLocationLeft(leftAdjustment)
        Next
        For Each lineObject As Components.XLine In Me.m_answerPointLines
            lineObject.AdjustLocationLeft(leftAdjustment)
        Next
        For Each labelObject As Components.XLabel In Me.m_displayedPointLabels
            labelObject.Left = labelObject.Left + leftAdjustment

        Next
        For Each labelObject As Components.XFractionLabel In Me.m_answerPointLabels
            labelObject.AdjustLocationLeft(leftAdjustment)
        Next
        For Each lineObject As Components.XLine In Me.m_answerLines
            lineObject.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
        ' The main line is drawn from m_lineTop and not from a line object, so it has to move with
        ' the ticks and labels.
        Me.m_lineTop += topAdjustment
        For Each labelObject As Components.XFractionLabel In Me.m_placementPointLabels
            labelObject.AdjustLocationTop(topAdjustment)
        Next

        For Each lineObject As Components.XLine In Me.m_displayedPointLines
            lineObject.AdjustLocationTop(topAdjustment)
        Next

        For Each lineObject As Components.XLine In Me.m_answerPointLines
            lineObject.AdjustLocationTop(topAdjustment)
        Next

        For Each labelObject As Components.XLabel In Me.m_displayedPointLabels
            labelObject.Top = labelObject.Top + topAdjustment
        Next

        For Each labelObject As Components.XFractionLabel In Me.m_answerPointLabels
            labelObject.AdjustLocationTop(topAdjustment)
        Next

        For Each lineObject As Components.XLine In Me.m_answerLines
            lineObject.AdjustLocationTop(topAdjustment)
        Next
    End Sub
    Public Sub Draw(
            ByVal myGraphics As Graphics,
            ByVal offsetLeft As Integer,
            ByVal offsetTop As Integer,
            ByVal zoom As Single,
            ByVal myStringFormat As StringFormat,
            ByVal drawKey As Boolean,
            ByVal toPrinter As Boolean)

        'check parameters
        If (myGraphics Is Nothing) Then Throw New ArgumentNullException("graphics")
        If (myStringFormat Is Nothing) Then Throw New ArgumentNullException("stringFormat")

        ' These start as Nothing so that Finally can dispose only what was created.
        Dim myLinePen As Pen = Nothing
        Dim arrowCapPath As Drawing2D.AdjustableArrowCap = Nothing
        Try
            'calculate the top and bottom coordinates of the line
            Dim lineWidth As Single = Me.m_lineWidth * zoom
            ' Integer assignment rounds half to even. A width of 1 gives 0 and a width of 3 gives
            ' 2, so only some widths get their half-width back.
            Dim lineWidthAdjust As Integer = Me.m_lineWidth / 2
            Dim x1 As Single = Me.Left * zoom - offsetLeft
            Dim x2 As Single = ((Me.Left + Me.Width) * zoom) - offsetLeft
            Dim y1 As Single = (Me.m_lineTop + lineWidthAdjust) * zoom - offsetTop
            Dim y2 As Single = (Me.m_lineTop + lineWidthAdjust) * zoom - offsetTop
            myLinePen = New Pen(Me.m_lineColor, lineWidth)

            'add the arrow head as a custom line cap
            arrowCapPath = NumberLineUtilities.GetAdjustableArrowHeadCap(m_lineWidth, toPrinter, zoom)
            ' The same cap is set on both ends, so the line gets an arrow head at each end.
            myLinePen.CustomEndCap = arrowCapPath
            myLinePen.CustomStartCap = arrowCapPath

            'draw the number line
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            myGraphics.DrawLine(myLinePen, x1, y1, x2, y2)
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None

            'draw the displayed point lines
            For Each lineObject As Components.XLine In Me.m_displayedPointLines
                lineObject.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next

            'draw the answer point lines
            If drawKey OrElse (Me.m_showPlacementPoints) Then
                For Each lineObject As Components.XLine In Me.m_answerPointLines
                    lineObject.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

            'draw placement point labels
            'NOTE: Placement point labels are the height of the answers rather than the height
            'of the points. This may display bad if the answers are shorter. This can be
            'corrected by using two different panels.
            If m_placementPointLabelsAreVisible Then
                For Each labelObject As Components.XFractionLabel In Me.m_placementPointLabels
                    labelObject.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
            End If

            'draw displayed labels
            For Each labelObject As Components.XLabel In Me.m_displayedPointLabels
                labelObject.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            'draw answer point labels
            If drawKey Then
                ' Answer fraction labels appear only in the key.
                For Each labelObject As Components.XFractionLabel In Me.m_answerPointLabels
                    labelObject.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
            End If

            'draw answer lines
            If Me.m_showPlacementPoints Then
                For Each lineObject As Components.XLine In Me.m_answerLines
                    lineObject.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

        Finally
            'release resources from the pen classes
            If (Not (myLinePen) Is Nothing) Then myLinePen.Dispose()
            If (Not (arrowCapPath) Is Nothing) Then arrowCapPath.Dispose()
        End Try
    End Sub

#Region " Copy Functions "

    ''' <summary>
    ''' MemberwiseClone copies the scalar fields. Each collection is then cloned so the copy does
    ''' not share the list objects with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Clone the current instance by using the MemberwiseClone
        Dim myNewNumberLine As NumberLinesFractionsNumberLine = Me.MemberwiseClone

        'Create a deep copy for the focal collections and arraylists
        'Create a new fractionLabelCollection instance using the existing fractionLabelCollectionObject
        myNewNumberLine.m_placementPointLabels = CType(m_placementPointLabels.Clone, MyCollections.TCollection(Of Components.XFractionLabel))

        'Create a new lineCollection instance using the existing lineCollectionObject
        myNewNumberLine.m_displayedPointLines = CType(m_displayedPointLines.Clone, Components.XLineCollection)
        myNewNumberLine.m_answerPointLines = CType(m_answerPointLines.Clone, Components.XLineCollection)

        'Create a new labelCollection instance using the existing labelCollectionObject
        myNewNumberLine.m_displayedPointLabels = CType(m_displayedPointLabels.Clone, Components.XLabelCollection)
        'Fraction Labels
        myNewNumberLine.m_answerPointLabels = CType(m_answerPointLabels.Clone, MyCollections.TCollection(Of Components.XFractionLabel))
        ' The answer lines are cloned too, so moving the copy's blanks does not move the
        ' original's.
        myNewNumberLine.m_answerLines = CType(m_answerLines.Clone, Components.XLineCollection)

        Return myNewNumberLine

    End Function

#End Region

#End Region

End Class
End Namespace
