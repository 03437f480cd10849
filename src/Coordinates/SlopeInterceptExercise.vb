' Shows one exercise made of an equation row built from labels ("y", "= ", an optional fraction,
' "x" and a signed intercept) placed above a coordinate grid, all taken from a
' SlopeInterceptValueSet. CreateStructure picks each label's text and visibility from the slope
' and intercept. RefreshStructureFormat then applies fonts and colours and measures every label.
' CalculateDimensions and the two SetLocation methods build the exercise size and positions from
' those measurements, so the calls must run in that order before Draw. The answer-block path lays
' everything out from the origin without the numbering column and draws without the exercise
' number.
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Coordinates
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Coordinates

Public Class SlopeInterceptExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' The four plain labels and the fraction label make up the equation row; they are laid out
    ''' left to right in the order Y, Equals, fraction, X, Intercept.
    ''' </summary>
    Private m_slopeInterceptEquationLabelY As New XLabel
    Private m_slopeInterceptEquationLabelX As New XLabel
    Private m_slopeInterceptEquationLabelEquals As New XLabel
    Private m_slopeInterceptEquationLabelIntercept As New XLabel
    Private m_slopeFractionLabel As New XFractionLabel

    ''' <summary>
    ''' The grid is filled from the value set in CreateStructure and sits below the equation row,
    ''' sharing its left edge.
    ''' </summary>
    Private m_coordinatesGrid As New SlopeInterceptGrid
    Private m_valueSet As New SlopeInterceptValueSet

    ''' <summary>
    ''' Holds the column width from the last SetLocationLeft so SetLocationLeftForAnswerBlock can
    ''' pass it to the base class; it stays 0 if SetLocationLeft has not been called.
    ''' </summary>
    Private m_currentColumnWidth As Integer


    ''' <summary>
    ''' Only stores the value set; nothing is built until CreateStructure runs.
    ''' </summary>
    Public Sub New(ByVal valueSet As SlopeInterceptValueSet)
        m_valueSet = valueSet
    End Sub


    ''' <summary>
    ''' Must run before RefreshStructureFormat, because that method measures each label from the
    ''' text set here. Slope 1 and -1 print as "x" and "-x" with no coefficient; any other slope
    ''' other than 0 goes through the fraction label.
    ''' </summary>
    Public Sub CreateStructure()
        m_coordinatesGrid.Build(m_valueSet)

        m_slopeInterceptEquationLabelY.Text = "y"
        m_slopeInterceptEquationLabelEquals.Text = "= "

        ' With a slope of 10 the row becomes "x = " followed by the bare intercept, with no sign
        ' prefix and both the x label and the fraction hidden.
        If m_valueSet.Slope = 10 Then
            m_slopeInterceptEquationLabelY.Text = "x"
            m_slopeInterceptEquationLabelX.Visible = False
            m_slopeInterceptEquationLabelIntercept.Text = CStr(m_valueSet.Intercept)
            m_slopeFractionLabel.Visible = False
        Else
            ' A zero slope hides both the coefficient and the x term, so with intercept 4 the row
            ' reads "y = + 4".
            If m_valueSet.Slope = 0 Then
                m_slopeFractionLabel.Visible = False
                m_slopeInterceptEquationLabelX.Text = String.Empty
                m_slopeInterceptEquationLabelX.Visible = False
            Else
                If m_valueSet.Slope = 1 Then
                    m_slopeFractionLabel.Visible = False
                    m_slopeInterceptEquationLabelX.Text = "x"
                Else
                    If m_valueSet.Slope = -1 Then
                        m_slopeFractionLabel.Visible = False
                        m_slopeInterceptEquationLabelX.Text = "-x"
                    Else
                        ' The slope is turned into an improper fraction in lowest terms before it
                        ' reaches the label, so the printed coefficient is never a mixed number.
                        Dim f As New Fraction(CDec(m_valueSet.Slope), False)
                        f.ToImproperFraction()
                        f.ToLowestTerms()

                        m_slopeFractionLabel.SetValues(f)
                        m_slopeFractionLabel.Visible = True
                        m_slopeInterceptEquationLabelX.Text = "x"
                    End If
                End If
            End If

            If m_valueSet.Slope <> 10 Then
                ' A zero intercept hides its label. Otherwise the sign becomes a separate
                ' operator, e.g. slope 1 and intercept -3 give "y = x - 3".
                If m_valueSet.Intercept = 0 Then
                    m_slopeInterceptEquationLabelIntercept.Text = String.Empty
                    m_slopeInterceptEquationLabelIntercept.Visible = False
                Else
                    If m_valueSet.Intercept > 0 Then
                        m_slopeInterceptEquationLabelIntercept.Text = "+ " & CStr(m_valueSet.Intercept)
                    Else
                        m_slopeInterceptEquationLabelIntercept.Text = "- " & CStr(Math.Abs(m_valueSet.Intercept))
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sets fonts and colours, then re-measures every label, so it has to run after the texts
    ''' change and before CalculateDimensions and the SetLocation methods. The grid is styled with
    ''' pointLabelFont, not myFont.
    ''' </summary>
    Public Sub RefreshStructureFormat(
        ByVal myFont As Font,
        ByVal myColor As Color,
        ByVal keyColor As Color,
        ByVal gridSize As Integer,
        ByVal showAxes As Boolean,
        ByVal pointLabelFont As Font,
        ByVal gridLineColor As Color,
        ByVal axesLineColor As Color,
        ByVal gridFontColor As Color,
        ByVal showAxesLabels As Boolean)

        ' With no font given, a 12-point sans-serif font is used. The letters y and x get an
        ' italic serif font of the same size, while "=" and the intercept keep the plain font.
        If myFont Is Nothing Then myFont = FontUtilities.GetFullStyleSansSerifFont(12)
        Dim mySerifItalicFont As Font = FontUtilities.GetFullStyleSerifFont(myFont.Size, FontStyle.Italic)

        m_coordinatesGrid.Refresh(pointLabelFont, myColor, keyColor, gridSize, showAxes, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)

        m_slopeInterceptEquationLabelY.Font = mySerifItalicFont
        m_slopeInterceptEquationLabelY.Color = myColor
        m_slopeInterceptEquationLabelY.DrawInRectangle = False
        m_slopeInterceptEquationLabelY.Alignment = StringAlignment.Near
        m_slopeInterceptEquationLabelY.CalculateDimensions()

        m_slopeInterceptEquationLabelEquals.Font = myFont
        m_slopeInterceptEquationLabelEquals.Color = myColor
        m_slopeInterceptEquationLabelEquals.DrawInRectangle = False
        m_slopeInterceptEquationLabelEquals.Alignment = StringAlignment.Near
        m_slopeInterceptEquationLabelEquals.CalculateDimensions()

        m_slopeInterceptEquationLabelX.Font = mySerifItalicFont
        m_slopeInterceptEquationLabelX.Color = myColor
        m_slopeInterceptEquationLabelX.DrawInRectangle = False
        m_slopeInterceptEquationLabelX.Alignment = StringAlignment.Near
        m_slopeInterceptEquationLabelX.CalculateDimensions()

        m_slopeInterceptEquationLabelIntercept.Font = myFont
        m_slopeInterceptEquationLabelIntercept.Color = myColor
        m_slopeInterceptEquationLabelIntercept.DrawInRectangle = False
        m_slopeInterceptEquationLabelIntercept.Alignment = StringAlignment.Near
        m_slopeInterceptEquationLabelIntercept.CalculateDimensions()

        ' The fraction label gets both the base font and a copy at 70% of its size, e.g. 12 pt
        ' gives 8.4 pt.
        Dim smallerFontSize As Single = CSng(myFont.Size * 0.7)
        Dim smallerMyFont As New Font(myFont.FontFamily, smallerFontSize, myFont.Style)

        m_slopeFractionLabel.Update(myFont, smallerMyFont, myColor, keyColor)
        m_slopeFractionLabel.CalculateDimensions()
    End Sub


    Public Overrides Sub CalculateDimensions()
        ' OuterWidth adds the numbering column to the grid width, while InnerWidth is the grid
        ' width alone.
        MyBase.InnerWidth = m_coordinatesGrid.Width
        MyBase.OuterWidth = m_coordinatesGrid.Width + ExerciseNumberingAreaWidth
        ' Width comes from the grid alone, so the equation row never widens the exercise; height
        ' is the tallest label of the equation row, a 10-pixel gap and the grid.
        MyBase.InnerHeight = Math.Max(m_slopeInterceptEquationLabelY.Height, Math.Max(m_slopeFractionLabel.Height, m_slopeInterceptEquationLabelIntercept.Height)) + 10 + m_coordinatesGrid.Height
    End Sub

    ''' <summary>
    ''' Each label's left edge is the previous label's left plus its width, starting one pixel
    ''' inside the numbering column's right edge. The x label is pulled back one pixel so it sits
    ''' against the fraction.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        m_currentColumnWidth = columnWidth

        Dim myLeft As Integer = left + ExerciseNumberingAreaWidth

        m_slopeInterceptEquationLabelY.Left = myLeft + 1
        m_slopeInterceptEquationLabelEquals.Left = m_slopeInterceptEquationLabelY.Left + m_slopeInterceptEquationLabelY.Width
        m_slopeFractionLabel.SetHorizontalLeft(m_slopeInterceptEquationLabelEquals.Left + m_slopeInterceptEquationLabelEquals.Width)
        m_slopeInterceptEquationLabelX.Left = m_slopeFractionLabel.Left + m_slopeFractionLabel.Width - 1
        m_slopeInterceptEquationLabelIntercept.Left = m_slopeInterceptEquationLabelX.Left + m_slopeInterceptEquationLabelX.Width

        m_coordinatesGrid.SetLocationLeft(myLeft)
    End Sub

    ''' <summary>
    ''' Uses the same chain as SetLocationLeft but starts at the given left with no numbering
    ''' column, to match DrawForAnswerBlock, which skips the exercise number.
    ''' </summary>
    Public Sub SetLocationLeftForAnswerBlock(ByVal left As Integer)
        MyBase.SetLocationLeft(left, m_currentColumnWidth)
        Dim myLeft As Integer = left

        m_slopeInterceptEquationLabelY.Left = myLeft + 1
        m_slopeInterceptEquationLabelEquals.Left = m_slopeInterceptEquationLabelY.Left + m_slopeInterceptEquationLabelY.Width
        m_slopeFractionLabel.SetHorizontalLeft(m_slopeInterceptEquationLabelEquals.Left + m_slopeInterceptEquationLabelEquals.Width)
        m_slopeInterceptEquationLabelX.Left = m_slopeFractionLabel.Left + m_slopeFractionLabel.Width - 1
        m_slopeInterceptEquationLabelIntercept.Left = m_slopeInterceptEquationLabelX.Left + m_slopeInterceptEquationLabelX.Width

        m_coordinatesGrid.SetLocationLeft(myLeft)
    End Sub

    ''' <summary>
    ''' The row's centre line is half the height of the taller of the fraction and intercept labels,
    ''' and each label is centred on it with a one-pixel nudge. E.g. top 100, fraction height 40 and
    ''' intercept height 20 give a centre at 120; a y label 20 high then sits at 109, "=" at 111 and
    ''' the grid at 100 + 40 + 10 = 150.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim myTop As Integer = top
        Dim equationCenterTop As Integer
        If m_slopeFractionLabel.Height > m_slopeInterceptEquationLabelIntercept.Height Then
            equationCenterTop = myTop + (m_slopeFractionLabel.Height \ 2)
        Else
            equationCenterTop = myTop + (m_slopeInterceptEquationLabelIntercept.Height \ 2)
        End If

        m_slopeInterceptEquationLabelY.Top = equationCenterTop - (m_slopeInterceptEquationLabelY.Height \ 2) - 1
        m_slopeInterceptEquationLabelEquals.Top = equationCenterTop - (m_slopeInterceptEquationLabelEquals.Height \ 2) + 1
        m_slopeInterceptEquationLabelX.Top = equationCenterTop - (m_slopeInterceptEquationLabelX.Height \ 2) - 1
        m_slopeInterceptEquationLabelIntercept.Top = equationCenterTop - (m_slopeInterceptEquationLabelIntercept.Height \ 2)
        m_slopeFractionLabel.SetLocationTop(equationCenterTop - (m_slopeFractionLabel.Height \ 2))

        ' This 10-pixel gap below the equation row must match the one in CalculateDimensions, or the
        ' grid will overrun the reserved height.
        myTop = top + Math.Max(m_slopeInterceptEquationLabelY.Height, Math.Max(m_slopeFractionLabel.Height, m_slopeInterceptEquationLabelIntercept.Height)) + 10
        m_coordinatesGrid.SetLocationTop(myTop)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
    End Sub

    ''' <summary>
    ''' No editor exists for this exercise, so the user gets a message and False is returned.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
    End Sub

    ''' <summary>
    ''' Every part moves by the same amount, which keeps the relative layout without recomputing it;
    ''' the vertical version below does the same.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        m_slopeInterceptEquationLabelY.Left += leftAdjustment
        m_slopeInterceptEquationLabelEquals.Left += leftAdjustment
        m_slopeInterceptEquationLabelX.Left += leftAdjustment
        m_slopeInterceptEquationLabelIntercept.Left += leftAdjustment
        m_slopeFractionLabel.AdjustLocationLeft(leftAdjustment)

        m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        m_slopeInterceptEquationLabelY.Top += topAdjustment
        m_slopeInterceptEquationLabelEquals.Top += topAdjustment
        m_slopeInterceptEquationLabelX.Top += topAdjustment
        m_slopeInterceptEquationLabelIntercept.Top += topAdjustment
        m_slopeFractionLabel.AdjustLocationTop(topAdjustment)

        m_coordinatesGrid.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Lays out from (0, 0) without the numbering column, so the returned inner width and height
    ''' enclose exactly what AcquireImageSolution draws at that origin.
    ''' </summary>
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        SetLocationLeftForAnswerBlock(0)
        SetLocationTop(0)
        Dim sizingInfo As New CumulativeAnswerBlockSizingInfo(InnerWidth, InnerHeight, True, 0, False)
        Return (sizingInfo)
    End Function

    ''' <summary>
    ''' Draws at zoom 1 with the key shown, through a temporary StringFormat that is disposed once
    ''' drawing ends.
    ''' </summary>
    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As System.Drawing.Graphics)
        Using sf As New StringFormat
            DrawForAnswerBlock(myGraphics, 0, 0, 1.0F, sf, True, False)
        End Using
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references, so each label, the value set and the grid are replaced
    ''' with their own clones. Without that, moving or restyling the copy would also move the
    ''' original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim other As SlopeInterceptExercise = DirectCast(MemberwiseClone(), SlopeInterceptExercise)
        other.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        other.m_slopeInterceptEquationLabelY = CType(m_slopeInterceptEquationLabelY.Clone(), XLabel)
        other.m_slopeInterceptEquationLabelEquals = CType(m_slopeInterceptEquationLabelEquals.Clone(), XLabel)
        other.m_slopeInterceptEquationLabelX = CType(m_slopeInterceptEquationLabelX.Clone(), XLabel)
        other.m_slopeInterceptEquationLabelIntercept = CType(m_slopeInterceptEquationLabelIntercept.Clone(), XLabel)
        other.m_slopeFractionLabel = CType(m_slopeFractionLabel.Clone(), XFractionLabel)

        other.m_valueSet = CType(m_valueSet.Clone(), SlopeInterceptValueSet)
        other.m_coordinatesGrid = CType(m_coordinatesGrid.Clone(), SlopeInterceptGrid)
        Return other
    End Function

    ''' <summary>
    ''' Draws the exercise number first, then the equation row and the grid, all at their stored
    ''' positions shifted by the offsets.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        m_slopeInterceptEquationLabelY.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeInterceptEquationLabelEquals.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeFractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeInterceptEquationLabelX.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeInterceptEquationLabelIntercept.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    ''' <summary>
    ''' Same as Draw without the exercise number, to suit the layout made by
    ''' SetLocationLeftForAnswerBlock.
    ''' </summary>
    Public Sub DrawForAnswerBlock(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        m_slopeInterceptEquationLabelY.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeInterceptEquationLabelEquals.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeFractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeInterceptEquationLabelX.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_slopeInterceptEquationLabelIntercept.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As XmlWriter
        Return Nothing
    End Function
End Class

End Namespace
