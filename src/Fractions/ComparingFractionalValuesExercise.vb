' Builds an exercise that shows three values from a FractionGroup, one as a fraction, one as a
' decimal and one as a percent, in random order, with a key that lists them in ascending order
' separated by < signs. The first three fractions of the group feed two label sets: the question
' row is laid out by m_unorderedValues and the answer row by m_orderedValues. The code relies on a
' call order. UpdateValues must run before CalculateSolution, which reads the answer labels' text.
' CreateStructure and RefreshStructureFormat must run before CalculateDimensions, and
' CalculateSolution and CalculateDimensions must run before SetLocationLeft. XML keeps the display
' order, the solution text and the group.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace Fractions
''' <summary>
''' Every method treats Fractions(0) as the fraction, Fractions(1) as the decimal and Fractions(2)
''' as the percent, matching the f, d and p letters of the order codes.
''' </summary>
Public Class ComparingFractionalValuesExercise
    Inherits Exercise

    ''' <summary>
    ''' Ascending order of the three values as a code such as "f-d-p" (fraction &lt; decimal &lt;
    ''' percent); set only by CalculateSolution and read by SetLocationLeft to place the answer row.
    ''' </summary>
    Private m_orderedValues As String = String.Empty
    ''' <summary>
    ''' Left-to-right order of the question row in the same code form; picked at random by the
    ''' parameterized constructor and restored by ReadXml, but left empty by the parameterless
    ''' constructor, in which case SetLocationLeft places none of the question labels.
    ''' </summary>
    Private m_unorderedValues As String = String.Empty

    ''' <summary>
    ''' Two dot separators between the three question values and two &lt; signs between the three
    ''' answer slots; CreateStructure fills both collections.
    ''' </summary>
    Private m_bulletLabels As XLabelCollection = New XLabelCollection()
    Private m_chevronLabels As XLabelCollection = New XLabelCollection()
    ''' <summary>
    ''' Three answer lines, one under each answer slot.
    ''' </summary>
    Private m_lines As XLineCollection = New XLineCollection()

    ''' <summary>
    ''' Width of the slot that holds one bullet, 8 units wider than the bullet label itself.
    ''' </summary>
    Private m_bulletWidth As Integer
    ''' <summary>
    ''' Width of every answer slot, taken from the percent answer label plus 8, so all three slots
    ''' are equally wide.
    ''' </summary>
    Private m_answerWidth As Integer
    ''' <summary>
    ''' Gap between answer slots, the &lt; label width plus 4; each chevron is centered in one gap.
    ''' </summary>
    Private m_answerSpacing As Integer

    Private DecimalLabel As XLabel = New XLabel()
    Private PercentLabel As XLabel = New XLabel()
    Private FractionLabel As XFractionLabel = New XFractionLabel()

    ''' <summary>
    ''' Answer copies of the three values, given the same text as the question labels but colored
    ''' with the key color and drawn only with the key.
    ''' </summary>
    Private DecimalAnswerLabel As XLabel = New XLabel()
    Private PercentAnswerLabel As XLabel = New XLabel()
    Private FractionAnswerLabel As XFractionLabel = New XFractionLabel()

    ''' <summary>
    ''' Key text: the answer labels' text in ascending order joined by " &lt; "; built by
    ''' CalculateSolution and saved as an XML attribute.
    ''' </summary>
    Public Property Solution As String = String.Empty

    Public Property FractionValueGroup As FractionGroup = New FractionGroup()

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the group and picks one of six display orders from a random integer; m_orderedValues
    ''' and Solution stay empty until CalculateSolution runs.
    ''' </summary>
    Public Sub New(fractionValueGroup As FractionGroup)
        Me.FractionValueGroup = fractionValueGroup
        Select Case Utilities.GetRandomInteger(0, 6)
            Case 0
                m_unorderedValues = "f-d-p"
            Case 1
                m_unorderedValues = "f-p-d"
            Case 2
                m_unorderedValues = "d-f-p"
            Case 3
                m_unorderedValues = "d-p-f"
            Case 4
                m_unorderedValues = "p-f-d"
            Case 5
                m_unorderedValues = "p-d-f"
        End Select
    End Sub

    ''' <summary>
    ''' Fills the question labels and the answer labels with the same values, so both rows always
    ''' show identical text.
    ''' </summary>
    Public Sub UpdateValues()

        Dim x As Long = Me.FractionValueGroup.Fractions(0).Numerator
        Dim y As Long = Me.FractionValueGroup.Fractions(0).Denominator
        Dim i As Long = Me.FractionValueGroup.Fractions(0).CardinalNumber

        Me.FractionLabel.SetValues(x, y, i)

        ' The # placeholders drop trailing zeros and allow up to three decimals, so 0.5 prints as
        ' "0.5" and a third as "0.333".
        Me.DecimalLabel.Text = Me.FractionValueGroup.Fractions(1).ToDecimal().ToString("0.###")
        ' One optional decimal place: a percent value of 37.5 gives "37.5%" and 25 gives "25%".
        Me.PercentLabel.Text = Me.FractionValueGroup.Fractions(2).ToPercent().ToString("0.#") + "%"

        Me.FractionAnswerLabel.SetValues(x, y, i)

        Me.DecimalAnswerLabel.Text = Me.FractionValueGroup.Fractions(1).ToDecimal().ToString("0.###")
        Me.PercentAnswerLabel.Text = Me.FractionValueGroup.Fractions(2).ToPercent().ToString("0.#") + "%"

    End Sub

    ''' <summary>
    ''' Rebuilds the separators and lines from scratch; clearing first stops repeated calls from
    ''' piling up items, and later code indexes item 0 of the bullet and chevron collections.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        Me.m_bulletLabels.Clear()
        Me.m_chevronLabels.Clear()
        Me.m_lines.Clear()

        Dim myLabel As XLabel
        Dim myLine As XLine

        For i = 0 To 1
            myLabel = New XLabel()
            m_bulletLabels.Add(myLabel)
        Next

        For i = 0 To 1
            myLabel = New XLabel()
            m_chevronLabels.Add(myLabel)
        Next

        For i = 0 To 2
            myLine = New XLine()
            m_lines.Add(myLine)
        Next

    End Sub

    ''' <summary>
    ''' Question labels use myColor and answer labels use keyColor, with the fraction answer marked
    ''' IsKey before its Update. The bullets get their "·" text and the chevrons their "&lt;" text
    ''' here, so their measured widths mean something only after this runs.
    ''' </summary>
    Public Sub RefreshStructureFormat(myFont As Font, reducedFont As Font, myColor As Color, keyColor As Color)

        Me.FractionLabel.Update(myFont, reducedFont, myColor, keyColor)
        Me.DecimalLabel.RefreshFormat(myFont, myColor)
        Me.PercentLabel.RefreshFormat(myFont, myColor)

        Me.FractionAnswerLabel.IsKey = True
        Me.FractionAnswerLabel.Update(myFont, reducedFont, myColor, keyColor)
        Me.DecimalAnswerLabel.RefreshFormat(myFont, keyColor)
        Me.PercentAnswerLabel.RefreshFormat(myFont, keyColor)

        For Each myLabel As XLabel In m_bulletLabels
            myLabel.Text = "·"
            myLabel.Font = myFont
            myLabel.Color = myColor
            myLabel.Alignment = StringAlignment.Center
        Next

        For Each myLabel As XLabel In m_chevronLabels
            myLabel.Text = "<"
            myLabel.Font = myFont
            myLabel.Color = myColor
            myLabel.Alignment = StringAlignment.Center
        Next

        For Each myLine As XLine In m_lines
            myLine.Color = myColor
        Next

    End Sub

    ''' <summary>
    ''' Works out the ascending order with strict &lt; comparisons and encodes it. It first tests
    ''' whether f1 is smallest, then whether f2 is, and otherwise treats f3 as smallest. Example: f1
    ''' = 1/2, f2 = 0.25 and f3 = 60% make f2 smallest, and f1 &lt; f3 then gives "d-f-p". Equal
    ''' values fail both strict tests and fall through to a later branch.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        Dim myOrderedValues As String = String.Empty

        Dim f1 As Fraction = Me.FractionValueGroup.Fractions(0)
        Dim f2 As Fraction = Me.FractionValueGroup.Fractions(1)
        Dim f3 As Fraction = Me.FractionValueGroup.Fractions(2)

        If f1 < f2 AndAlso f1 < f3 Then
            If f2 < f3 Then
                myOrderedValues = "f-d-p" 'so f < d < p
            Else
                myOrderedValues = "f-p-d" 'so f < p < d
            End If
        ElseIf f2 < f1 AndAlso f2 < f3 Then
            If f1 < f3 Then
                myOrderedValues = "d-f-p" 'so d < f < p
            Else
                myOrderedValues = "d-p-f" 'so d < p < f
            End If
        Else
            If f1 < f2 Then
                myOrderedValues = "p-f-d" 'so p < f < d
            Else
                myOrderedValues = "p-d-f" 'so p < d < f
            End If
        End If

        Me.m_orderedValues = myOrderedValues

        'with ordered values now stored....let's create the solution
        Dim mySolution As String = String.Empty
        ' Joins the answer labels' text rather than the fractions, so the key reads exactly as
        ' UpdateValues formatted it.
        Select Case Me.m_orderedValues
            Case "f-d-p"
                mySolution = mySolution + FractionAnswerLabel.ToString() + " < "
                mySolution = mySolution + DecimalAnswerLabel.Text + " < "
                mySolution = mySolution + PercentAnswerLabel.Text
            Case "f-p-d"
                mySolution = mySolution + FractionAnswerLabel.ToString() + " < "
                mySolution = mySolution + PercentAnswerLabel.Text + " < "
                mySolution = mySolution + DecimalAnswerLabel.Text
            Case "d-f-p"
                mySolution = mySolution + DecimalAnswerLabel.Text + " < "
                mySolution = mySolution + FractionAnswerLabel.ToString() + " < "
                mySolution = mySolution + PercentAnswerLabel.Text
            Case "d-p-f"
                mySolution = mySolution + DecimalAnswerLabel.Text + " < "
                mySolution = mySolution + PercentAnswerLabel.Text + " < "
                mySolution = mySolution + FractionAnswerLabel.ToString()
            Case "p-f-d"
                mySolution = mySolution + PercentAnswerLabel.Text + " < "
                mySolution = mySolution + FractionAnswerLabel.ToString() + " < "
                mySolution = mySolution + DecimalAnswerLabel.Text
            Case "p-d-f"
                mySolution = mySolution + PercentAnswerLabel.Text + " < "
                mySolution = mySolution + DecimalAnswerLabel.Text + " < "
                mySolution = mySolution + FractionAnswerLabel.ToString()
        End Select

        Me.Solution = mySolution

    End Sub

    ''' <summary>
    ''' Measures every label, then derives the three layout widths that SetLocationLeft and the
    ''' inner size share; indexing item 0 needs CreateStructure to have run.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Me.FractionLabel.CalculateDimensions()
        Me.DecimalLabel.CalculateDimensions()
        Me.PercentLabel.CalculateDimensions()

        Me.FractionAnswerLabel.CalculateDimensions()
        Me.DecimalAnswerLabel.CalculateDimensions()
        Me.PercentAnswerLabel.CalculateDimensions()

        For Each myLabel As XLabel In m_bulletLabels
            myLabel.CalculateDimensions()
        Next
        For Each myLabel As XLabel In m_chevronLabels
            myLabel.CalculateDimensions()
        Next

        Me.m_bulletWidth = m_bulletLabels(0).Width + 8
        ' Only the percent answer sets the slot width; a wider fraction or decimal answer is still
        ' centered in a slot of this width.
        Me.m_answerWidth = Me.PercentAnswerLabel.Width + 8
        Me.m_answerSpacing = m_chevronLabels(0).Width + 4

        'OK, we've established our basic measurements....now let's work on the calculations....

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Three answer slots plus two gaps. Example: answerWidth 50 and answerSpacing 14 give 150 + 28
    ''' = 178, and OuterWidth adds ExerciseNumberingAreaWidth. The question row's width is not part
    ''' of this sum.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim myWidth As Integer

        'Approach 3 answers
        myWidth = Me.m_answerWidth * 3
        myWidth = myWidth + (Me.m_answerSpacing * 2)

        Me.InnerWidth = myWidth

        Me.OuterWidth = myWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Two rows: the question row takes the fraction label's height and the answer row the fraction
    ''' answer label's height, matching the offsets SetLocationTop uses.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        Me.InnerHeight = Me.FractionLabel.Height + Me.FractionAnswerLabel.Height

    End Sub

    ''' <summary>
    ''' Lays out four passes, each starting at left + ExerciseNumberingAreaWidth. The question row
    ''' goes left to right in m_unorderedValues order, the answers are centered in slots in
    ''' m_orderedValues order, and then the lines and chevrons are placed.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim x, y As Integer

        'let's set our values and our bullet separators first
        Dim bulletOffset As Integer
        ' Centers a bullet in its slot with integer division. Example: a bullet label width of 6
        ' gives m_bulletWidth 14 and an offset of 7 - 3 = 4.
        bulletOffset = Me.m_bulletWidth \ 2 - Me.m_bulletLabels(0).Width \ 2
        x = left + Me.ExerciseNumberingAreaWidth

        Select Case m_unorderedValues
            Case "f-d-p"
                Me.FractionLabel.SetHorizontalLeft(x)
                ' The fraction gets 2 extra units before the next bullet slot, which the decimal
                ' and percent labels do not get.
                x = x + (Me.FractionLabel.Width + 2)
                Me.m_bulletLabels(0).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.DecimalLabel.Left = x
                x = x + Me.DecimalLabel.Width
                Me.m_bulletLabels(1).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.PercentLabel.Left = x
            Case "f-p-d"
                Me.FractionLabel.SetHorizontalLeft(x)
                x = x + (Me.FractionLabel.Width + 2)
                Me.m_bulletLabels(0).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.PercentLabel.Left = x
                x = x + Me.PercentLabel.Width
                Me.m_bulletLabels(1).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.DecimalLabel.Left = x
            Case "d-f-p"
                Me.DecimalLabel.Left = x
                x = x + Me.DecimalLabel.Width
                Me.m_bulletLabels(0).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.FractionLabel.SetHorizontalLeft(x)
                x = x + (Me.FractionLabel.Width + 2)
                Me.m_bulletLabels(1).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.PercentLabel.Left = x
            Case "d-p-f"
                Me.DecimalLabel.Left = x
                x = x + Me.DecimalLabel.Width
                Me.m_bulletLabels(0).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.PercentLabel.Left = x
                x = x + Me.PercentLabel.Width
                Me.m_bulletLabels(1).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.FractionLabel.SetHorizontalLeft(x)
            Case "p-f-d"
                Me.PercentLabel.Left = x
                x = x + Me.PercentLabel.Width
                Me.m_bulletLabels(0).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.FractionLabel.SetHorizontalLeft(x)
                x = x + (Me.FractionLabel.Width + 2)
                Me.m_bulletLabels(1).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.DecimalLabel.Left = x
            Case "p-d-f"
                Me.PercentLabel.Left = x
                x = x + Me.PercentLabel.Width
                Me.m_bulletLabels(0).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.DecimalLabel.Left = x
                x = x + Me.DecimalLabel.Width
                Me.m_bulletLabels(1).Left = x + bulletOffset
                x = x + Me.m_bulletWidth
                Me.FractionLabel.SetHorizontalLeft(x)
        End Select

        'now we have the fraction values set, let's do our answer line/label (with <'s) spacing

        x = left + Me.ExerciseNumberingAreaWidth
        ' y is the center of the first answer slot. Each answer's left is that center minus half
        ' the answer's width, and the center then steps by one slot plus one gap. With a start of
        ' 100, width 50 and spacing 14, the centers are 125, 189 and 253.
        y = x + (Me.m_answerWidth \ 2)

        'ordered values are ascending, so f-d-p is fraction < decimal < percent
        Select Case m_orderedValues
            ' If m_orderedValues is still empty no case matches, and the answer labels keep their
            ' previous positions.
            Case "f-d-p"
                Me.FractionAnswerLabel.SetHorizontalLeft(y - Me.FractionAnswerLabel.Width \ 2)
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.DecimalAnswerLabel.Left = y - Me.DecimalAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.PercentAnswerLabel.Left = y - Me.PercentAnswerLabel.Width \ 2
            Case "f-p-d"
                Me.FractionAnswerLabel.SetHorizontalLeft(y - Me.FractionAnswerLabel.Width \ 2)
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.PercentAnswerLabel.Left = y - Me.PercentAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.DecimalAnswerLabel.Left = y - Me.DecimalAnswerLabel.Width \ 2
            Case "d-f-p"
                Me.DecimalAnswerLabel.Left = y - Me.DecimalAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.FractionAnswerLabel.SetHorizontalLeft(y - Me.FractionAnswerLabel.Width \ 2)
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.PercentAnswerLabel.Left = y - Me.PercentAnswerLabel.Width \ 2
            Case "d-p-f"
                Me.DecimalAnswerLabel.Left = y - Me.DecimalAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.PercentAnswerLabel.Left = y - Me.PercentAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.FractionAnswerLabel.SetHorizontalLeft(y - Me.FractionAnswerLabel.Width \ 2)
            Case "p-f-d"
                Me.PercentAnswerLabel.Left = y - Me.PercentAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.FractionAnswerLabel.SetHorizontalLeft(y - Me.FractionAnswerLabel.Width \ 2)
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.DecimalAnswerLabel.Left = y - Me.DecimalAnswerLabel.Width \ 2
            Case "p-d-f"
                Me.PercentAnswerLabel.Left = y - Me.PercentAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.DecimalAnswerLabel.Left = y - Me.DecimalAnswerLabel.Width \ 2
                y = y + (Me.m_answerWidth + Me.m_answerSpacing)
                Me.FractionAnswerLabel.SetHorizontalLeft(y - Me.FractionAnswerLabel.Width \ 2)
        End Select

        'let's do the lines next (they sit in between the chevrons...being as they hold the answers)
        'they simply embrace the answer area...so we just need to draw them from the answer's left location.

        x = left + Me.ExerciseNumberingAreaWidth

        ' Each line spans one answer slot; with a start of 100, width 50 and spacing 14, the lines
        ' cover 100-150, 164-214 and 228-278.
        For Each myLine As XLine In Me.m_lines
            myLine.X1 = x
            x = x + Me.m_answerWidth
            myLine.X2 = x
            x = x + Me.m_answerSpacing 'gives us the spacing between lines
        Next

        'then chevrons ( <, < ), centered in the spacing between the lines.

        x = left + Me.ExerciseNumberingAreaWidth
        ' \ binds tighter than +, so this is the end of the first slot plus half the gap: 100 + 50
        ' + 7 = 157, midway between the line ends at 150 and 164. The second chevron lands at 221.
        y = x + Me.m_answerWidth + Me.m_answerSpacing \ 2

        For Each myLabel As XLabel In Me.m_chevronLabels
            myLabel.Left = y - myLabel.Width \ 2
            y = y + (Me.m_answerWidth + Me.m_answerSpacing)
        Next

    End Sub

    ''' <summary>
    ''' Puts the question row at top and the answer row directly beneath it at top +
    ''' FractionLabel.Height, with the answer lines one FractionAnswerLabel height lower so they
    ''' underline the answers.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)

        MyBase.SetLocationTop(top)

        Me.DecimalLabel.Top = top
        Me.PercentLabel.Top = top

        Dim x, y As Integer

        'the 3 values for comparison are set at the top of the exercise,
        'then the 3 answers below them describe those values in ascending order.

        For Each myLabel As XLabel In Me.m_bulletLabels
            myLabel.Top = top
        Next

        'the fraction label is centered against the decimal label on the first line;
        'the answer line is anchored below the fraction label and its fraction is centered the same way.

        y = top + CInt(Me.DecimalLabel.Height / 2) - CInt(Me.FractionLabel.Height / 2)
        ' Centers the taller fraction on the decimal label's midline. Example: a decimal height of
        ' 20 and a fraction height of 44 give top + 10 - 22 = top - 12. CInt on / rounds halves to
        ' even, unlike the \ used for horizontal centering.
        Me.FractionLabel.SetLocationTop(y)

        ' The answer row starts where the fraction label ends, matching
        ' CalculateInnerHeightHorizontal.
        y = top + Me.FractionLabel.Height

        Me.DecimalAnswerLabel.Top = y
        Me.PercentAnswerLabel.Top = y

        x = y + CInt(Me.DecimalAnswerLabel.Height / 2) - CInt(Me.FractionAnswerLabel.Height / 2)
        ' The answer fraction is centered on the decimal answer the same way, while the chevrons
        ' use the row top y, not this centered value.
        Me.FractionAnswerLabel.SetLocationTop(x)

        For Each myLabel As XLabel In Me.m_chevronLabels

            myLabel.Top = y

        Next

        y = y + Me.FractionAnswerLabel.Height

        For Each myLine As XLine In Me.m_lines

            myLine.Y1 = y
            myLine.Y2 = y

        Next

    End Sub

    ''' <summary>
    ''' Shifts every placed element by the same amount; the fraction labels move through their own
    ''' method, the rest through Left or X1 and X2.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.FractionLabel.AdjustLocationLeft(leftAdjustment)
        Me.DecimalLabel.Left += leftAdjustment
        Me.PercentLabel.Left += leftAdjustment

        Me.FractionAnswerLabel.AdjustLocationLeft(leftAdjustment)
        Me.DecimalAnswerLabel.Left += leftAdjustment
        Me.PercentAnswerLabel.Left += leftAdjustment

        For Each myLabel As XLabel In Me.m_bulletLabels
            myLabel.Left += leftAdjustment
        Next

        For Each myLabel As XLabel In Me.m_chevronLabels
            myLabel.Left += leftAdjustment
        Next

        For Each myLine As XLine In Me.m_lines
            myLine.X1 += leftAdjustment
            myLine.X2 += leftAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Same as the horizontal shift, applied to Top, Y1 and Y2.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        Me.FractionLabel.AdjustLocationTop(topAdjustment)
        Me.DecimalLabel.Top += topAdjustment
        Me.PercentLabel.Top += topAdjustment

        Me.FractionAnswerLabel.AdjustLocationTop(topAdjustment)
        Me.DecimalAnswerLabel.Top += topAdjustment
        Me.PercentAnswerLabel.Top += topAdjustment

        For Each myLabel As XLabel In Me.m_bulletLabels
            myLabel.Top += topAdjustment
        Next

        For Each myLabel As XLabel In Me.m_chevronLabels
            myLabel.Top += topAdjustment
        Next

        For Each myLine As XLine In Me.m_lines
            myLine.Y1 += topAdjustment
            myLine.Y2 += topAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Returns 0; the answer slots are already counted in InnerWidth by
    ''' CalculateInnerWidthHorizontal.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return 0

    End Function

    ''' <summary>
    ''' Gives all three lines the same visibility, color, dash style and width; if called after
    ''' RefreshStructureFormat, this color replaces myColor.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)

        For Each myLine As XLine In m_lines

            myLine.Visible = answerLineOptions.MyAnswerLineVisibility
            myLine.Color = answerLineOptions.MyAnswerLineColor
            myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            myLine.Width = answerLineOptions.MyAnswerLineWidth

        Next

    End Sub

    ''' <summary>
    ''' Recolors only the answer labels; the fraction answer takes the color through KeyColor rather
    ''' than Color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)

        Me.DecimalAnswerLabel.Color = keyColor
        Me.PercentAnswerLabel.Color = keyColor
        Me.FractionAnswerLabel.KeyColor = keyColor

    End Sub

    ''' <summary>
    ''' The question row, bullets, chevrons and lines draw every time, but the answer labels draw
    ''' only when drawKey is True, so without the key the lines appear empty.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Me.FractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.DecimalLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.PercentLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each myLabel As XLabel In Me.m_bulletLabels
            myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        For Each myLabel As XLabel In Me.m_chevronLabels
            myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        For Each myLine As XLine In Me.m_lines
            myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        If drawKey Then
            Me.FractionAnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me.DecimalAnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me.PercentAnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

    End Sub

    Public Overrides Function AcquireStringSolution() As String

        Return Me.Solution

    End Function

    ''' <summary>
    ''' Writes unorderedValues first and solution second, then the group's XML as child content;
    ''' ReadXml depends on that attribute order. Nothing is written when myWriter is Nothing, and
    ''' the writer is returned either way.
    ''' </summary>
    Public Overrides Function WriteXml(myWriter As XmlWriter) As XmlWriter

        If myWriter IsNot Nothing Then

            myWriter.WriteStartElement("Exercise")
            myWriter.WriteAttributeString("unorderedValues", m_unorderedValues)
            myWriter.WriteAttributeString("solution", Me.Solution)
            myWriter = FractionValueGroup.WriteXml(myWriter)
            myWriter.WriteEndElement()

        End If

        Return myWriter

    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name: the first becomes m_unorderedValues and the next
    ''' becomes Solution. Each child element then goes to FractionValueGroup.ReadXml.
    ''' m_orderedValues and the label texts are not read, so UpdateValues and CalculateSolution must
    ''' run before layout.
    ''' </summary>
    Public Overrides Sub ReadXml(myIterator As XPathNodeIterator)

        If myIterator IsNot Nothing Then

            myIterator.Current.MoveToFirstAttribute()

            m_unorderedValues = myIterator.Current.Value

            myIterator.Current.MoveToNextAttribute()
            Me.Solution = myIterator.Current.Value

            ' Moves from the attribute back to its element so that SelectChildren finds the child
            ' elements.
            myIterator.Current.MoveToParent()
            Dim myChildIterator As XPathNodeIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
            While myChildIterator.MoveNext()

                FractionValueGroup.ReadXml(myChildIterator)

            End While

        End If

    End Sub

    ''' <summary>
    ''' Shows the editor for the current group. On OK it swaps in the edited group, refreshes the
    ''' labels and then Solution in that order, and returns True. The Using block disposes the
    ''' dialog on both paths, and sizes and positions are not recomputed here.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using myDialog As ComparingFractionalValuesEditor = New ComparingFractionalValuesEditor()

        myDialog.GroupBox1.Text = Me.ExerciseNumber.Text
        myDialog.Setup(Me.FractionValueGroup)

        Dim myResult As DialogResult
        myResult = myDialog.ShowDialog()

        If myResult = Windows.Forms.DialogResult.OK Then

            Me.FractionValueGroup = myDialog.AcquireEditedValues()
            Me.UpdateValues()
            Me.CalculateSolution()
            Return True

        Else
            Return False
        End If
        End Using

    End Function

    ''' <summary>
    ''' MemberwiseClone copies the strings and integers, and strings are immutable, so sharing them
    ''' is harmless. The group, every label, both label collections, the lines and ExerciseNumber
    ''' are then replaced with the results of their own Clone calls.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim myReturnItem As ComparingFractionalValuesExercise = CType(MyBase.MemberwiseClone(), ComparingFractionalValuesExercise)

        myReturnItem.FractionValueGroup = CType(Me.FractionValueGroup.Clone(), FractionGroup)
        myReturnItem.FractionLabel = CType(Me.FractionLabel.Clone(), XFractionLabel)
        myReturnItem.DecimalLabel = CType(Me.DecimalLabel.Clone(), XLabel)
        myReturnItem.PercentLabel = CType(Me.PercentLabel.Clone(), XLabel)
        myReturnItem.FractionAnswerLabel = CType(Me.FractionAnswerLabel.Clone(), XFractionLabel)
        myReturnItem.DecimalAnswerLabel = CType(Me.DecimalAnswerLabel.Clone(), XLabel)
        myReturnItem.PercentAnswerLabel = CType(Me.PercentAnswerLabel.Clone(), XLabel)

        myReturnItem.m_bulletLabels = CType(m_bulletLabels.Clone(), XLabelCollection)
        myReturnItem.m_chevronLabels = CType(m_chevronLabels.Clone(), XLabelCollection)
        myReturnItem.m_lines = CType(m_lines.Clone(), XLineCollection)

        myReturnItem.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

        Return myReturnItem

    End Function

End Class
End Namespace
