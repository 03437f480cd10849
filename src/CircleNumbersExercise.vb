' Lays out and draws a "circle the numbers" exercise, with one centred label per number in the
' value set and one underline per label that is shown only in horizontal layout with enhanced
' readability. CreateStructure builds the labels and lines, RefreshStructureFormat fills in their
' text, fonts and circle flags, CalculateDimensions measures them, and the SetLocation methods
' place them, so each step depends on the one before it. The labels and lines are kept in matching
' order, one pair per number, and the horizontal code walks both collections with a shared index.
' A separate answer-block path places the same objects near a zero origin to render the solution
' image.
Option Strict On
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Components

Public Class CircleNumbersExercise
    Inherits ZallaLor.MathResourceStudio7.Items.Exercise

    ''' <summary>
    ''' Every label is added under the key "numbers", and RefreshStructureFormat matches only those
    ''' labels to Numbers, by position.
    ''' </summary>
    Private m_labels As New XLabelCollection ' cell -> numbers keys
    Private m_numberLines As New XLineCollection
    ''' <summary>
    ''' The constructor replaces this initial instance with the value set it is given.
    ''' </summary>
    Private m_valueSet As New CircleNumbersValueSet
    ''' <summary>
    ''' This gap in pixels follows every label in horizontal layout, including the last one.
    ''' </summary>
    Private m_horizontalSpacing As Integer = 8

    'enhance horizontal readibility feature
    Private m_enhanceHorizontalReadability As Boolean

    ''' <summary>
    ''' SetLocationLeft stores this so that SetLocationLeftForAnswerBlock can pass the same column
    ''' width to the base class.
    ''' </summary>
    Private m_currentColumnWidth As Integer

    ''' <summary>
    ''' Horizontal column header labels have only their left or right half drawn, depending upon whether they are the first or last in the row
    ''' </summary>
    Public Property HorizontalLabelWidth As Integer

    Public Sub New(valueSet As CircleNumbersValueSet)
        MyBase.New()

        m_valueSet = valueSet

    End Sub


    Public Overrides Sub CreateStructure()
        'Even the labels are in quite a different location for the two different orientations,
        'the formats are the same because the alignments do the accounting for us

        m_labels.Clear()
        ' Both collections are emptied first, so repeated calls rebuild one label and one line per
        ' current number instead of appending to the old ones.
        m_numberLines.Clear()

        Dim labelBeingConstructed As XLabel
        Dim numberLineBeingConstructed As XLine

        ' The labels and lines follow Numbers order, and an empty Numbers leaves both collections
        ' empty.
        For loopCounter = 0 To m_valueSet.Numbers.Count - 1
            labelBeingConstructed = New XLabel
            labelBeingConstructed.Alignment = StringAlignment.Center
            m_labels.Add(labelBeingConstructed, "numbers")

            numberLineBeingConstructed = New XLine
            ' The number lines are made visible (or not) later, based upon m_enhanceHorizontalReadability flag
            m_numberLines.Add(numberLineBeingConstructed)

        Next

    End Sub


    ''' <summary>
    ''' Formats the labels that CreateStructure built, so it must run after it with the same Numbers
    ''' count, because numberCounter indexes Numbers by label position. The readability flag is only
    ''' stored here; CalculateInnerWidthHorizontal and Draw act on it later.
    ''' </summary>
    Public Sub RefreshStructureFormat(
        font As Font, color As Color, keyColor As Color,
        orientation As Enumerations.OrientationEnumeration,
        enhanceHorizontalReadability As Boolean)

        Me.Orientation = orientation
        m_enhanceHorizontalReadability = enhanceHorizontalReadability

        Dim numberCounter As Integer
        For Each labelBeingFormatted As XLabel In m_labels
            If labelBeingFormatted.Key = "numbers" Then
                ' We are encoding the numbers so that we can tell later if want if type "mixed" or a pure decimal
                If m_valueSet.Grouping = CircleNumbersGroupingEnumeration.Mixed Then
                    labelBeingFormatted.Text = Utilities.NumberToCurrentCultureFormat(m_valueSet.Numbers(numberCounter))
                Else
                    ' Groupings other than Mixed are shown with the value set's DecimalPlaces.
                    labelBeingFormatted.Text = Utilities.FormatNumber(m_valueSet.Numbers(numberCounter), m_valueSet.DecimalPlaces, True)
                End If

                'Determine whether to draw a circle around the number
                labelBeingFormatted.DrawAnswerCircle = False
                ' A label is circled when its value equals any selected value, so duplicates are
                ' all circled: Numbers {3, 1, 4, 1} with SelectedNumbers {1} circles the second
                ' and fourth labels.
                For loopcounter As Integer = 0 To m_valueSet.SelectedNumbers.Count - 1
                    If m_valueSet.Numbers(numberCounter) = m_valueSet.SelectedNumbers(loopcounter) Then
                        labelBeingFormatted.DrawAnswerCircle = True
                    End If
                Next

                labelBeingFormatted.Font = font
                labelBeingFormatted.Color = color
                labelBeingFormatted.KeyColor = keyColor

                ' Each label is measured after its text and font are set, because the layout
                ' methods read its Width and Height.
                labelBeingFormatted.CalculateDimensions()

                numberCounter += 1
            End If
        Next

        ' The lines take the number colour, and Draw decides whether they are shown.
        For Each numberLine As XLine In m_numberLines
            numberLine.Color = color
        Next


    End Sub
    ''' <summary>
    ''' Must run after RefreshStructureFormat, which sets the label sizes summed here, and before
    ''' the SetLocation methods, which read InnerWidth.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()

        End If

    End Sub
    '*****************************************************************************************
    Private Sub CalculateInnerWidthVertical()
        'inner width is just the greatest width

        Dim running As Integer
        For Each labelBeingMeasured As XLabel In m_labels
            If labelBeingMeasured.Width > running Then
                running = labelBeingMeasured.Width
            End If
        Next

        Me.InnerWidth = running
        ' The outer width adds the numbering area, which sits to the left of the numbers.
        Me.OuterWidth = running + ExerciseNumberingAreaWidth

    End Sub
    Private Sub CalculateInnerHeightVertical()
        'inner height is the sum of the heights
        Dim running As Integer

        For Each labelBeingMeasured As XLabel In m_labels
            running += labelBeingMeasured.Height
        Next

        Me.InnerHeight = running
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        'inner width is the sum of the widths
        Dim running As Integer

        ' With enhancement on, every label is forced to HorizontalLabelWidth and right aligned.
        ' This overwrites the label widths that SetLocationLeft later uses.
        If m_enhanceHorizontalReadability Then
            For Each labelBeingMeasured As XLabel In m_labels
                labelBeingMeasured.Width = Me.HorizontalLabelWidth
                labelBeingMeasured.Alignment = StringAlignment.Far
                running = running + labelBeingMeasured.Width
                running = running + m_horizontalSpacing
            Next
        Else
            ' Label widths of 20, 30 and 25 give 20 + 8 + 30 + 8 + 25 + 8 = 99, with the trailing
            ' gap included.
            For Each labelBeingMeasured As XLabel In m_labels
                running = running + labelBeingMeasured.Width
                running = running + m_horizontalSpacing
            Next
        End If

        Me.InnerWidth = running
        Me.OuterWidth = running + ExerciseNumberingAreaWidth

    End Sub
    ''' <summary>
    ''' Takes the first label's height, so it needs at least one label and treats that height as the
    ''' row height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        'inner height is just the greatest height

        Me.InnerHeight = m_labels(0).Height

    End Sub
    ''' <summary>
    ''' Answers appear as circles on the number labels themselves, so no answer label width is
    ''' reserved.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function
    ''' <summary>
    ''' The function name serves as the return variable and starts at 0, so an empty collection
    ''' returns 0.
    ''' </summary>
    Public Function GetGreatestLabelWidth() As Integer
        Dim labelWidth As Integer
        For Each labelBeingChecked As XLabel In m_labels
            labelWidth = labelBeingChecked.Width
            If labelWidth > GetGreatestLabelWidth Then GetGreatestLabelWidth = labelWidth
        Next
    End Function
    ''' <summary>
    ''' Needs CalculateDimensions to have run first, because vertical placement uses InnerWidth and
    ''' horizontal placement uses the label widths.
    ''' </summary>
    Public Overloads Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        'the left x offset is established by the imposition of multiple columns
        'need to keep track of it as it effects the answer block and the circles
        MyBase.SetLocationLeft(left, columnWidth)
        m_currentColumnWidth = columnWidth

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            For Each labelBeingPositioned As XLabel In m_labels
                ' Vertical labels are right aligned within InnerWidth: with left 100, a numbering
                ' area of 20, InnerWidth 40 and a label 25 wide, Left is 100 + 20 + 40 - 25 = 135.
                labelBeingPositioned.Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - labelBeingPositioned.Width
            Next

        Else
            ' Horizontal labels run left to right, starting after the numbering area, and each is
            ' followed by the spacing gap.
            Dim runningX As Integer = left + ExerciseNumberingAreaWidth

            Dim loopCounter As Integer
            For Each label As XLabel In m_labels
                label.Left = runningX
                runningX = label.Left + label.Width + m_horizontalSpacing

                ' Number lines
                m_numberLines(loopCounter).X1 = label.Left + 2
                ' Each underline is inset 2 pixels from both ends of its label and is matched to
                ' it by index, so the line collection must hold one line per label.
                m_numberLines(loopCounter).X2 = label.Left + label.Width - 2

                loopCounter += 1
            Next

        End If
    End Sub
    ''' <summary>
    ''' Places the same labels for the solution image, with no numbering area, a 2 pixel left margin
    ''' and the column width saved by the last SetLocationLeft. The labels keep these coordinates
    ''' until SetLocationLeft runs again.
    ''' </summary>
    Public Sub SetLocationLeftForAnswerBlock(left As Integer)
        left = left + 2
        MyBase.SetLocationLeft(left, m_currentColumnWidth)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            For Each labelBeingPositioned As XLabel In m_labels
                labelBeingPositioned.Left = left + Me.InnerWidth - labelBeingPositioned.Width
            Next

        Else
            Dim runningX As Integer = left

            Dim loopCounter As Integer
            For Each label As XLabel In m_labels
                label.Left = runningX
                runningX = label.Left + label.Width + m_horizontalSpacing

                ' Number lines
                m_numberLines(loopCounter).X1 = label.Left
                ' In the answer block the underline spans the full label width, with no inset.
                m_numberLines(loopCounter).X2 = label.Left + label.Width

                loopCounter += 1
            Next

        End If
    End Sub
    ''' <summary>
    ''' Vertical labels stack downward from top, while horizontal labels all share the same top.
    ''' </summary>
    Public Overloads Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            Dim runningY As Integer = top

            For Each labelBeingPositioned As XLabel In m_labels
                labelBeingPositioned.Top = runningY
                runningY += labelBeingPositioned.Height
            Next

        Else

            Dim loopCounter As Integer
            For Each label As XLabel In m_labels
                label.Top = top

                ' Number lines
                m_numberLines(loopCounter).Y1 = top + label.Height
                ' The underline sits at the label's bottom edge: a top of 50 and a label 16 high
                ' put both ends at y 66.
                m_numberLines(loopCounter).Y2 = top + label.Height

                loopCounter += 1
            Next

        End If
    End Sub
    ''' <summary>
    ''' Leaves a 3 pixel margin above the first label in both orientations.
    ''' </summary>
    Public Sub SetLocationTopForAnswerBlock(top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            Dim runningY As Integer = top + 3

            For Each label As XLabel In m_labels
                label.Top = runningY
                runningY += label.Height
            Next

        Else
            Dim runningY As Integer = top + 3

            Dim loopCounter As Integer
            For Each label As XLabel In m_labels

                label.Top = runningY

                'Number lines
                m_numberLines(loopCounter).Y1 = runningY + label.Height
                m_numberLines(loopCounter).Y2 = runningY + label.Height

                loopCounter += 1
            Next

        End If
    End Sub
    ''' <summary>
    ''' Only the key colour changes here; sizes and positions are left as they are.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each label As XLabel In m_labels
            label.KeyColor = keyColor
        Next
    End Sub
    '*****************************************************************************************
    Public Overrides Function Edit() As Boolean
        ' Loads the numbers into the editor's boxes and, on OK, rebuilds Numbers from the
        ' non-empty boxes in order, so clearing a box removes that number, and then recomputes
        ' SelectedNumbers. The labels are not rebuilt here, so the label count matches the new
        ' Numbers only after CreateStructure runs again.
        Using dlg As New CircleNumbersEditor
        dlg.GroupBox1.Text = ExerciseNumber.Text

        Dim numberToAddToList As Decimal
        Dim userClickedOK As DialogResult

        ' The dialog has one box per number for up to six numbers; an exercise with more is not
        ' edited, so none of its numbers is lost.
        If m_valueSet.Numbers.Count > dlg.TextBoxArray.Length Then
            Utilities.ShowNoEditorMessage()
            Return False
        End If

        For loopCounter As Integer = 0 To m_valueSet.Numbers.Count - 1
            dlg.TextBoxArray(loopCounter).Text = CStr(m_valueSet.Numbers(loopCounter))
            ' Only the boxes that receive a number are enabled here.
            dlg.TextBoxArray(loopCounter).Enabled = True
        Next

        userClickedOK = dlg.ShowDialog()

        If userClickedOK = System.Windows.Forms.DialogResult.OK Then

            Me.m_valueSet.Numbers.Clear()

            For loopCounter As Integer = 0 To dlg.TextBoxArray.Length - 1
                If dlg.TextBoxArray(loopCounter).Text <> String.Empty Then
                    ' CDec converts the text using the current culture.
                    numberToAddToList = CDec(dlg.TextBoxArray(loopCounter).Text)
                    Me.m_valueSet.Numbers.Add(numberToAddToList)
                End If
            Next
            m_valueSet.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using

    End Function
    ''' <summary>
    ''' Labels and underlines are shifted by the same amount so that the lines stay under their
    ''' numbers.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        For Each number As XLine In m_numberLines
            number.X1 += leftAdjustment
            number.X2 += leftAdjustment
        Next

    End Sub
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        For Each number As XLine In m_numberLines
            number.Y1 += topAdjustment
            number.Y2 += topAdjustment
        Next

    End Sub
    ''' <summary>
    ''' Places everything at origin 0, so the labels start at (2, 3) after the answer-block margins,
    ''' and leaves them at those coordinates.
    ''' </summary>
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo

        ' Set the lines and labels to the left and top of the answer block region
        SetLocationLeftForAnswerBlock(0)
        SetLocationTopForAnswerBlock(0)

        ' Allow for 2 pixel grid around the block, 
        Dim woodsumSizeW As Integer = Me.InnerWidth + 4
        ' For example, InnerWidth 99 and InnerHeight 16 give a 103 by 24 block.
        Dim woodsumSizeH As Integer = Me.InnerHeight + 8

        ' CInt rounds the scaled width, so 103 * 0.8 = 82.4 becomes 82.
        Dim answerBlockSizingInfo As New CumulativeAnswerBlockSizingInfo(woodsumSizeW, woodsumSizeH, False, CInt(woodsumSizeW * 0.8), False)

        Return answerBlockSizingInfo

    End Function
    ''' <summary>
    ''' Draws at zoom 1 with no offset and the key shown, and relies on AcquireImageSolutionSize
    ''' having placed the labels first; the exercise number is not drawn.
    ''' </summary>
    Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
        Using myStringFormat As New StringFormat
            DrawForAnswerBlock(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub
    ''' <summary>
    ''' MemberwiseClone leaves reference fields shared, so the value set, both collections and the
    ''' exercise number label are each replaced by a clone; value fields such as the readability
    ''' flag and the spacing are copied directly.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExercise As CircleNumbersExercise

        newExercise = CType(Me.MemberwiseClone, CircleNumbersExercise)

        'ValueSet clone--Needs to be a CircleNumbersValueSet
        newExercise.m_valueSet = CType(Me.m_valueSet.Clone, CircleNumbersValueSet)

        'Other internals--need to be the appropriate class, rather than just an XLabel or XLine

        ' XLabelCollection
        newExercise.m_labels = CType(Me.m_labels.Clone, XLabelCollection)

        newExercise.m_numberLines = CType(Me.m_numberLines.Clone, XLineCollection)

        newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return newExercise
    End Function
    ''' <summary>
    ''' Draws the exercise number and every label; underlines appear only in horizontal layout with
    ''' enhanced readability, the same case in which the label widths were fixed.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each label As XLabel In m_labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal AndAlso m_enhanceHorizontalReadability Then
            For Each numberLine As XLine In m_numberLines
                numberLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same drawing as Draw but without the exercise number, for the solution image.
    ''' </summary>
    Public Sub DrawForAnswerBlock(
        graphics As Graphics,
        offsetLeft As Integer,
        offsetTop As Integer,
        zoom As Single,
        myStringFormat As StringFormat,
        drawKey As Boolean,
        toPrinter As Boolean)

        For Each label As XLabel In m_labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal AndAlso m_enhanceHorizontalReadability Then
            For Each numberLine As XLine In m_numberLines
                numberLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End If
    End Sub
    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        Return Nothing

    End Function

End Class
