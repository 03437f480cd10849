Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

Namespace Fractions
''' <summary>
''' One exercise made of a fraction label, an equals sign and a divided rectangle. Their
''' left-to-right order depends on ValueSet.Task. Whichever part is the answer receives the key
''' colour.
''' </summary>
Public Class FractionRectanglesExercise
    Inherits Exercise

    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    Private m_fractionLabel As New XFractionLabel
    Private m_rectangle As New FractionRectangle

    Friend Property ValueSet As New FractionRectanglesValueSet

    Public Sub New(ByVal valueSet As FractionRectanglesValueSet)

        MyBase.New()

        ' UpdateValues reads ReducedFraction, so the value set must already have one. A Nothing
        ' value there raises ArgumentNullException.
        Me.ValueSet = valueSet

        'Initialize the values for the exercise
        UpdateValues(valueSet.ReducedFraction)

    End Sub

    ''' <summary>
    ''' The keys "equals" and "answerLine" are looked up by name throughout the class, so this must
    ''' run before any formatting, layout or drawing.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'Clear all prior components
        'in readiness to add the current ones.
        m_lines.Clear()
        m_labels.Clear()

        'Equals
        Dim label As New XLabel
        m_labels.Add(label, "equals")

        'Answer line
        Dim line As New XLine
        m_lines.Add(line, "answerLine")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font,
                                      ByVal reducedFont As Font,
                                      ByVal color As Color,
                                      ByVal keyColor As Color,
                                      ByVal shadingColor As Color)

        Select Case ValueSet.Task

            ' Here the label is the answer and is drawn only with the key, so both of its colours
            ' are the key colour.
            Case FractionRectanglesTaskEnumeration.IdentifyFraction

                m_fractionLabel.Update(font, reducedFont, keyColor, keyColor)

                'Rectangles
                m_rectangle.Create(ValueSet.Fraction, False, shadingColor, font.Size)

            ' Here the label is the prompt in the normal colour, and the shading is the answer in
            ' the key colour.
            Case FractionRectanglesTaskEnumeration.ShadeFraction

                m_fractionLabel.Update(font, reducedFont, color, keyColor)

                'Rectangles
                m_rectangle.Create(ValueSet.Fraction, True, keyColor, font.Size)

        End Select

        'equals
        m_labels("equals").Text = My.Resources.SymbolEquivalent
        m_labels("equals").Font = font
        m_labels("equals").Alignment = StringAlignment.Center
        m_labels("equals").Color = color

        'Answer line
        For Each line As XLine In m_lines
            line.Color = color
        Next

    End Sub

    Public Sub UpdateValues(ByVal fraction As Fraction)

        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        'Label
        m_fractionLabel.SetValues(fraction.Numerator,
                                  fraction.Denominator,
                                  fraction.CardinalNumber)

    End Sub

    'Calculate the dimensions of every component individually
    'so that it can be resized if need be.
    Public Overrides Sub CalculateDimensions()

        'Labels

        m_fractionLabel.CalculateDimensions()

        For Each label As XLabel In m_labels

            label.CalculateDimensions()

        Next

        '----------------
        'Calculate overall width and height last.
        '----------------

        CalculateInnerWidthHorizontal()

        CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Both tasks place the same parts with the same 2-pixel gaps, so a single width serves either
    ''' order. For example, label 30, equals 12 and rectangle 100 give 2+30+2+12+2+100 = 148.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer

        '2 pixel left margin
        width += 2

        'Fraction label, 2 pixels after it
        width += m_fractionLabel.Width
        width += 2

        'equals
        width += m_labels("equals").Width
        width += 2

        'Rectangles
        width += m_rectangle.Width
        InnerWidth = width

        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' The taller of the label and the rectangle sets the height. The equals label is not counted.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        If m_fractionLabel.Height > m_rectangle.Height Then
            InnerHeight = m_fractionLabel.Height
        Else
            InnerHeight = m_rectangle.Height
        End If

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        'Record the location.
        MyBase.SetLocationLeft(left, columnWidth)

        Dim incrementedLeft As Integer = left

        'Leave room for exercise number;
        'Position each component of the problem.
        incrementedLeft += ExerciseNumberingAreaWidth

        '2 pixel left margin
        incrementedLeft += 2

        Select Case ValueSet.Task

            Case FractionRectanglesTaskEnumeration.IdentifyFraction

                SetLocationLeftIdentifyFraction(incrementedLeft, columnWidth)

            Case FractionRectanglesTaskEnumeration.ShadeFraction

                SetLocationLeftShadeFraction(incrementedLeft, columnWidth)

        End Select

    End Sub

    Private Sub SetLocationLeftShadeFraction(ByVal incrementedLeft As Integer,
                                             ByVal columnWidth As Integer)

        'Label
        m_fractionLabel.SetHorizontalLeft(incrementedLeft)
        incrementedLeft += m_fractionLabel.Width + 2

        'equals
        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2

        'Rectangles
        m_rectangle.SetLocationLeft(incrementedLeft)

        'Answer line
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Left + columnWidth

    End Sub

    Private Sub SetLocationLeftIdentifyFraction(ByVal incrementedLeft As Integer,
                                                ByVal columnWidth As Integer)

        'Rectangles
        m_rectangle.SetLocationLeft(incrementedLeft)
        incrementedLeft += m_rectangle.Width + 2

        'equals
        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2

        'Label
        m_fractionLabel.SetHorizontalLeft(incrementedLeft)

        'Answer line
        m_lines("answerLine").X1 = incrementedLeft
        ' Left is the exercise's recorded left, so the line runs to the column's right edge.
        m_lines("answerLine").X2 = Left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        'Record the location.
        MyBase.SetLocationTop(top)

        'Label
        m_fractionLabel.SetLocationTop(top)

        'equals
        Dim equalsTop As Integer = top + m_fractionLabel.Height \ 2 - m_labels("equals").Height \ 2
        m_labels("equals").Top = equalsTop

        'Rectangles
        m_rectangle.SetLocationTop(top)

        'Answer line
        m_lines("answerLine").Y1 = m_fractionLabel.Top + m_fractionLabel.Height
        m_lines("answerLine").Y2 = m_fractionLabel.Top + m_fractionLabel.Height

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        'Adjust the location of the exercise number
        'in addition to adjusting the overall background.
        MyBase.AdjustLocationLeft(leftAdjustment)

        'Adjust the image and label locations
        'by the amount of the left adjustment.

        'Rectangles
        m_rectangle.AdjustLocationLeft(leftAdjustment)

        'Fraction
        m_fractionLabel.AdjustLocationLeft(leftAdjustment)

        'Descriptive labels
        For Each difficultLabel As XLabel In m_labels

            ' Every component must move by the same amount. A new component needs a matching step
            ' here and in AdjustLocationTop.
            difficultLabel.Left += leftAdjustment

        Next

        'Answer line
        For Each line As XLine In m_lines

            line.X1 += leftAdjustment
            line.X2 += leftAdjustment

        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        'Adjust the location of the exercise number
        'in addition to adjusting the overall background.
        MyBase.AdjustLocationTop(topAdjustment)

        'Adjust the image and label locations
        'by the amount of the top adjustment.

        'Rectangles
        m_rectangle.AdjustLocationTop(topAdjustment)

        'Fraction
        m_fractionLabel.AdjustLocationTop(topAdjustment)

        'Descriptive labels
        For Each difficultLabel As XLabel In m_labels

            difficultLabel.Top += topAdjustment

        Next

        'Answer line
        For Each line As XLine In m_lines

            line.Y1 += topAdjustment
            line.Y2 += topAdjustment

        Next

    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)

        'Answer line
        m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth

    End Sub

    ''' <summary>
    ''' Only the answer part takes the key colour: the label for IdentifyFraction, the shading for
    ''' ShadeFraction.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        Select Case ValueSet.Task

            Case FractionRectanglesTaskEnumeration.IdentifyFraction
                m_fractionLabel.SetColor(keyColor)

            Case FractionRectanglesTaskEnumeration.ShadeFraction
                m_rectangle.SetKeyColor(keyColor)

        End Select

    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics,
                              ByVal offsetLeft As Integer,
                              ByVal offsetTop As Integer,
                              ByVal zoom As Single,
                              ByVal myStringFormat As StringFormat,
                              ByVal drawKey As Boolean,
                              ByVal toPrinter As Boolean)

        '----------------
        'DRAW COMPONENTS
        '----------------

        'Draw the exercise number.
        ExerciseNumber.Draw(graphics,
                            offsetLeft,
                            offsetTop,
                            zoom,
                            myStringFormat,
                            drawKey,
                            toPrinter)

        Select Case ValueSet.Task

            Case FractionRectanglesTaskEnumeration.IdentifyFraction

                'Rectangle
                m_rectangle.Draw(graphics, offsetLeft,
                                 offsetTop, zoom,
                                 drawKey, toPrinter)

                'Fraction label
                If drawKey Then
                    ' The fraction is the answer for this task, so it appears only on the key.
                    m_fractionLabel.Draw(graphics,
                                         offsetLeft,
                                         offsetTop,
                                         zoom,
                                         myStringFormat,
                                         drawKey,
                                         toPrinter)
                End If

                'Answer line
                For Each line As XLine In m_lines
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                Next

            ' No answer line is drawn for this task, even though its position is still set.
            Case FractionRectanglesTaskEnumeration.ShadeFraction

                'Fraction label
                m_fractionLabel.Draw(graphics, offsetLeft,
                                     offsetTop, zoom, myStringFormat,
                                     drawKey, toPrinter)

                'Rectangle
                m_rectangle.Draw(graphics, offsetLeft,
                                 offsetTop, zoom,
                                 drawKey, toPrinter)

        End Select

        'Equals label
        m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom,
                                       myStringFormat, drawKey, toPrinter)

    End Sub

    Public Overrides Function AcquireStringSolution() As String

        AcquireStringSolution = ValueSet.AcquireFormattedSolution

    End Function

    Public Overrides Function Edit() As Boolean

        'Create an object variable for the editor dialog.
        Using editor As New FractionRectanglesEditor

        'Give the editor the name and text
        'of the exercise.
        editor.GroupBox1.Text = ExerciseNumber.Text

        'Set the numbers to be displayed in the editor.
        editor.Setup(ValueSet.Fraction)

        'Show the dialog with the values.
        Dim result As DialogResult = editor.ShowDialog()

        'Check to see what happened in the dialog.
        If result = DialogResult.OK Then

            'Make the user's changes permanent.
            ValueSet.Fraction = editor.AcquireEditedValues
            ValueSet.CalculateSolution()

            'Update the setup and answer with the changed values.
            UpdateValues(ValueSet.ReducedFraction)

            Return True

        Else

            Return False

        End If

        End Using

    End Function

    ''' <summary>
    ''' ValueSet is replaced with its own clone, so an edit to the clone leaves the original's value
    ''' set as it was.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'Clone the entire object
        'by using the default clone method.
        Dim myClone As FractionRectanglesExercise = DirectCast(Me.MemberwiseClone, FractionRectanglesExercise)

        '---------
        'Clone the components.
        '---------

        myClone.m_rectangle = DirectCast(m_rectangle.Clone, FractionRectangle)
        myClone.m_fractionLabel = DirectCast(m_fractionLabel.Clone, XFractionLabel)
        myClone.m_labels = DirectCast(m_labels.Clone, XLabelCollection)
        myClone.m_lines = DirectCast(m_lines.Clone, XLineCollection)
        myClone.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        myClone.ValueSet = DirectCast(ValueSet.Clone, FractionRectanglesValueSet)

        Return myClone

    End Function

    ''' <summary>
    ''' This returns Nothing rather than the writer, so callers cannot chain on the result.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter

        'This functionality has been moved to the problem set level.
        'For efficiency, all elements of a specific type are stored
        'at that level rather than serializing each individual problem.

        Return Nothing

    End Function

End Class
End Namespace
