''' <summary>
''' Lays out and draws an exercise that lists some numbers next to a key that holds the same value
''' set's ordered numbers, with an answer line at each key position. CreateStructure builds the
''' labels and lines, and RefreshStructureFormat fills and measures them. A caller reads
''' GetMaxLabelWidth and passes a common width back through SetMaxLabelWidth, which
''' CalculateDimensions and every placement method then use as the column width. The left placement
''' reads InnerWidth, so sizes must be calculated before positions, and the orientation stored by
''' CreateStructure picks the vertical or horizontal path in each step.
''' </summary>
Public Class OrderingNumbersExercise
    Inherits Items.Exercise

#Region "Constructors"

    ''' <summary>
    ''' Keeps the given value set as is; the field's own New instance is replaced here.
    ''' </summary>
    Public Sub New(ByVal valueSet As OrderingNumbersValueSet)
        m_valueSet = valueSet
    End Sub

#End Region


#Region "Variables"

    ''' <summary>
    ''' Holds all "unordered" labels first and then all "ordered" labels, because CreateStructure
    ''' adds them in that order; the loops below rely on the key, not the position, to tell them
    ''' apart.
    ''' </summary>
    Private m_labels As New Components.XLabelCollection
    Private m_valueSet As New OrderingNumbersValueSet
    ''' <summary>
    ''' One line per ordered number, matched to the ordered labels by a running index j in the
    ''' placement loops.
    ''' </summary>
    Private m_answerLines As New Components.XLineCollection
    ''' <summary>
    ''' Shared column width written by SetMaxLabelWidth; it is zero until that call, which collapses
    ''' every width and step below to the fixed 6-pixel gaps.
    ''' </summary>
    Private m_exerciseSetMaxLabelWidth As Integer
    ''' <summary>
    ''' Saved so that the answer-block layout can call the base placement with the same column width
    ''' the last normal layout used.
    ''' </summary>
    Private m_currentColumnWidth As Integer

#End Region

#Region "CreateStructure"

    ''' <summary>
    ''' Stores the orientation read by CalculateDimensions and the SetLocation methods, then
    ''' rebuilds the labels and lines from the current number counts; run it again after Edit
    ''' changes how many numbers there are.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)

        Me.Orientation = orientation

        'Reset the collections
        m_labels.Clear()
        m_answerLines.Clear()

        Dim label As Components.XLabel
        Dim line As Components.XLine

        'Add the labels
        For i As Integer = 0 To m_valueSet.Numbers.Count - 1
            label = New Components.XLabel
            label.Alignment = StringAlignment.Center
            m_labels.Add(label, "unordered")
        Next
        For i As Integer = 0 To m_valueSet.OrderedNumbers.Count - 1
            label = New Components.XLabel
            label.Alignment = StringAlignment.Center
            m_labels.Add(label, "ordered")
        Next

        'Add the answer lines
        For i As Integer = 0 To m_valueSet.OrderedNumbers.Count - 1
            line = New Components.XLine
            m_answerLines.Add(line, "answerLine")
        Next

    End Sub

    ''' <summary>
    ''' The counter j walks Numbers and OrderedNumbers in step with the labels of each key, so the
    ''' label counts must still match the value set or the indexing runs past the end. Mixed
    ''' grouping uses culture formatting; otherwise DecimalPlaces fixes the digits shown.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        'Labels - Main
        Dim j As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                If m_valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_valueSet.Numbers(j))
                Else
                    label.Text = MyMath.Utilities.FormatNumber(m_valueSet.Numbers(j), m_valueSet.DecimalPlaces, True)
                End If
                label.Font = font
                label.Color = color
                label.CalculateDimensions()
                j = j + 1
            End If
        Next

        'Labels - Key
        j = 0
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                'Setting text redundantly to handle correctly all cases where number of final/reset decimal digits is changed
                If m_valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_valueSet.OrderedNumbers(j))
                Else
                    label.Text = MyMath.Utilities.FormatNumber(m_valueSet.OrderedNumbers(j), m_valueSet.DecimalPlaces, True)
                End If
                label.Font = font
                label.Color = keyColor
                label.CalculateDimensions()
                j = j + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the widest key label, or 0 when there are no ordered labels; only measured widths
    ''' from RefreshStructureFormat give a meaningful result.
    ''' </summary>
    Public Function GetMaxLabelWidth() As Integer

        Dim maxLabelWidth As Integer

        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                If label.Width > maxLabelWidth Then
                    maxLabelWidth = label.Width
                End If
            End If
        Next

        Return maxLabelWidth

    End Function

    ''' <summary>
    ''' Overwrites the width of every label, both keys, so the columns line up at the common width.
    ''' </summary>
    Public Sub SetMaxLabelWidth(ByVal exerciseSetMaxLabelWidth As Integer)
        m_exerciseSetMaxLabelWidth = exerciseSetMaxLabelWidth
        For Each label As Components.XLabel In m_labels
            label.Width = m_exerciseSetMaxLabelWidth
        Next
    End Sub

#End Region

#Region "CalculateDimensions"

    Public Overrides Sub CalculateDimensions()

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Two columns, each the common width plus a 6-pixel gap: with a width of 40 the inner width is
    ''' 40 + 6 + 40 + 6 = 92, plus the numbering area for the outer width.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        InnerWidth = m_exerciseSetMaxLabelWidth + 6 + m_exerciseSetMaxLabelWidth + 6
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' One column per number, each the common width plus 6: five numbers at width 40 give 230.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim innerWidth As Integer

        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                innerWidth = innerWidth + m_exerciseSetMaxLabelWidth
                innerWidth = innerWidth + 6
            End If
        Next

        Me.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Adds a label height once for each unordered label, matching the vertical placement that
    ''' stacks the numbers one height apart.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim j As Integer
        Dim maxUnorderedLabelHeight As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                maxUnorderedLabelHeight = maxUnorderedLabelHeight + m_labels.Item(j).Height
            End If
        Next
        Me.InnerHeight = maxUnorderedLabelHeight
    End Sub

    ''' <summary>
    ''' Two rows: the numbers above, the key below, each as tall as the label looked up by its key.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim newInnerHeight As Integer
        newInnerHeight = m_labels.Item("unordered").Height
        newInnerHeight = newInnerHeight + m_labels.Item("ordered").Height
        Me.InnerHeight = newInnerHeight
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

#End Region

#Region "SetLocation"

    ''' <summary>
    ''' Calls the base placement first and keeps the column width for later answer-block layouts.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        m_currentColumnWidth = columnWidth

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left, columnWidth)
        Else
            SetLocationLeftHorizontal(left)
        End If

    End Sub

    ''' <summary>
    ''' Right-aligns each number in the first column and each key label in the second. With left 0,
    ''' numbering width 20, common width 40 and inner width 92, a number sits at 20 + 92 - 40 - 6 -
    ''' 40 = 26 and a key label at 6 + 20 + 92 - 40 = 78; its line runs from 76 to 118, 2 pixels
    ''' wider on the left.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer, ByVal columnWidth As Integer)

        Dim j As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - m_exerciseSetMaxLabelWidth - 6 - label.Width
            End If
            If label.Key = "ordered" Then
                label.Left = left + 6 + ExerciseNumberingAreaWidth + InnerWidth - label.Width
                m_answerLines.Item(j).X1 = label.Left - 2
                m_answerLines.Item(j).X2 = m_answerLines.Item(j).X1 + label.Width + 2
                j = j + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Both rows start after the numbering area and step by the common width plus 6, so each key
    ''' label sits under the number in the same column; its answer line spans exactly the common
    ''' width.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer)

        'Problem Labels First
        Dim outerLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                label.Left = outerLeft
                outerLeft = outerLeft + (m_exerciseSetMaxLabelWidth + 6)
            End If
        Next

        'Key Labels Next
        outerLeft = left + ExerciseNumberingAreaWidth
        Dim j As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                label.Left = outerLeft
                outerLeft = outerLeft + (m_exerciseSetMaxLabelWidth + 6)
                m_answerLines.Item(j).X1 = label.Left
                m_answerLines.Item(j).X2 = label.Left + m_exerciseSetMaxLabelWidth
                j = j + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same layout as SetLocationLeft but measured from the given left with no numbering area, used
    ''' only when the exercise is drawn into an answer block.
    ''' </summary>
    Private Sub SetLocationLeftForAnswerBlock(ByVal left As Integer)

        MyBase.SetLocationLeft(left, m_currentColumnWidth)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVerticalForAnswerBlock(left)
        Else
            SetLocationLeftHorizontalForAnswerBlock(left)
        End If

    End Sub


    ''' <summary>
    ''' Mirrors SetLocationLeftVertical without the numbering-area offset.
    ''' </summary>
    Private Sub SetLocationLeftVerticalForAnswerBlock(ByVal left As Integer)

        Dim j As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                label.Left = left + InnerWidth - m_exerciseSetMaxLabelWidth - 6 - label.Width
            End If
            If label.Key = "ordered" Then
                label.Left = left + 6 + InnerWidth - label.Width
                m_answerLines.Item(j).X1 = label.Left - 2
                m_answerLines.Item(j).X2 = m_answerLines.Item(j).X1 + label.Width + 2
                j = j + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirrors SetLocationLeftHorizontal without the numbering-area offset.
    ''' </summary>
    Private Sub SetLocationLeftHorizontalForAnswerBlock(ByVal left As Integer)

        'Problem Labels First
        Dim outerLeft As Integer = left
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                label.Left = outerLeft
                outerLeft = outerLeft + (m_exerciseSetMaxLabelWidth + 6)
            End If
        Next

        'Key Labels Next
        outerLeft = left
        Dim j As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                label.Left = outerLeft
                outerLeft = outerLeft + (m_exerciseSetMaxLabelWidth + 6)
                m_answerLines.Item(j).X1 = label.Left
                m_answerLines.Item(j).X2 = label.Left + m_exerciseSetMaxLabelWidth
                j = j + 1
            End If
        Next

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If

    End Sub


    ''' <summary>
    ''' Stacks the numbers and the key labels from the same top, so row k of each column is level.
    ''' Each answer line sits 15 percent of the label height above that label's bottom: top 100 and
    ''' height 20 give a line at CInt(120 - 3) = 117.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        'Problem Labels First
        Dim outerTop As Integer = top
        Dim j As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                label.Top = outerTop
                outerTop = outerTop + label.Height
            End If
        Next
        outerTop = top
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                label.Top = outerTop
                outerTop = outerTop + label.Height
                m_answerLines.Item(j).Y1 = CInt(outerTop - (label.Height * 0.15))
                m_answerLines.Item(j).Y2 = CInt(outerTop - (label.Height * 0.15))
                j = j + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Puts every number on one row at top and every key label on the next row, one unordered label
    ''' height lower; each answer line lies along the bottom edge of its key label.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)

        'Problem Labels First
        Dim outerTop As Integer = top
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                label.Top = outerTop
            End If
        Next
        outerTop += m_labels.Item("unordered").Height
        Dim j As Integer
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                label.Top = outerTop
                m_answerLines.Item(j).Y1 = label.Top + label.Height
                m_answerLines.Item(j).Y2 = label.Top + label.Height
                j = j + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only key labels take the key color; the numbers keep the plain color from
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                label.KeyColor = keyColor
            End If
        Next
    End Sub

#End Region

#Region "SetAnswerLineOptions"

    ''' <summary>
    ''' Copies visibility, color, dash style and width from the shared options onto each answer
    ''' line.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each line As Components.XLine In m_answerLines
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

#End Region

#Region "Edit"

    ''' <summary>
    ''' Returns True only when the dialog is accepted; the caller is responsible for rebuilding the
    ''' structure, since the number count may have changed.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New OrderingNumbersEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        ' The dialog has one box per number for up to six numbers; an exercise with more is not
        ' edited, so none of its numbers is lost.
        If m_valueSet.Numbers.Count > editor.TextBoxArray.Length Then
            Utilities.ShowNoEditorMessage()
            Return False
        End If

        'Numbers
        For x As Integer = 0 To m_valueSet.Numbers.Count - 1
            ' Pre-fills one text box per current number.
            editor.TextBoxArray(x).Text = m_valueSet.Numbers(x)
            editor.TextBoxArray(x).Enabled = True
        Next

        ' The numbers stay untouched unless the dialog returns OK.
        Dim result As DialogResult = editor.ShowDialog

        If result = DialogResult.OK Then

            'Get numbers
            m_valueSet.Numbers.Clear()
            Dim newNumber As Decimal
            For x As Integer = 0 To editor.TextBoxArray.Length - 1
                ' Blank boxes are skipped, so the new count equals the number of filled boxes, and
                ' the order follows the boxes.
                If editor.TextBoxArray(x).Text <> String.Empty Then
                    newNumber = editor.TextBoxArray(x).Text
                    m_valueSet.Numbers.Add(newNumber)
                End If
            Next

            'Adjust main collection values according to modified parameters
            m_valueSet.CalculateSolution()

            Return True

        Else

            Return False

        End If
        End Using

    End Function

#End Region

#Region "AcquireStringSolution"

    Public Overrides Function AcquireStringSolution() As String
        Return String.Empty
    End Function

#End Region

#Region "Location Adjustments During RefreshLayout"

    ''' <summary>
    ''' Shifts every label and both ends of every answer line by the same amount, keeping the layout
    ''' intact during a relayout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As Components.XLabel In m_labels
            label.Left += leftAdjustment
        Next
        For Each line As Components.XLine In m_answerLines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, moving both line ends so the lines stay
    ''' horizontal.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In m_labels
            label.Top += topAdjustment
        Next
        For Each line As Components.XLine In m_answerLines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

#End Region

#Region "Answer Block Membership"

    ''' <summary>
    ''' Lays the labels out from the origin with no numbering area. This moves the real label
    ''' positions, so the exercise must be placed again before a normal Draw. The width is padded by
    ''' 4: an inner width of 92 gives 96 and CInt(96 * 0.8) = 77.
    ''' </summary>
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo

        'Position the elements
        SetLocationLeftForAnswerBlock(0)
        SetLocationTop(0)

        'Use an overly wide estimate
        Dim overlyWideWidth As Integer = InnerWidth + 4
        Dim sizing As New CumulativeAnswerBlockSizingInfo(overlyWideWidth, InnerHeight, False, CInt(overlyWideWidth * 0.8), False)
        Return sizing

    End Function

    ''' <summary>
    ''' Draws at zoom 1 with the key shown, so the numbers and the ordered key appear, but neither
    ''' the exercise number nor the answer lines do.
    ''' </summary>
    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)

        Using stringFormat As New StringFormat

        DrawForAnswerBlock(myGraphics, 0, 0, 1, stringFormat, True, False)
        End Using

    End Sub

#End Region

#Region "Clone"

    ''' <summary>
    ''' MemberwiseClone copies only references, so the value set, both collections and the exercise
    ''' number are replaced with their own Clone results rather than left shared with the source.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim clonedEx As OrderingNumbersExercise = CType(MemberwiseClone(), OrderingNumbersExercise)

        'Clone nonprimitive values/objects
        clonedEx.m_valueSet = CType(m_valueSet.Clone(), OrderingNumbersValueSet)
        clonedEx.m_labels = CType(m_labels.Clone(), Components.XLabelCollection)
        clonedEx.m_answerLines = CType(m_answerLines.Clone(), Components.XLineCollection)
        clonedEx.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)

        Return clonedEx

    End Function

#End Region

#Region "Draw"

    ''' <summary>
    ''' Answer lines are drawn whether or not the key is shown, so a student copy still has blanks
    ''' to write on.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        '**************************************************************************
        'Draws the Item on the graphics object that is passed. The graphics object 
        'could represent the screen or the printer. Since there are two potential 
        'display areas (i.e., the item number and the item itself), each such 
        'area is drawn as needed with the proper offset: the item number is 
        'aligned on its right edge; the item is drawn right after the item number.
        '
        '   graphics - A Graphics object to draw on
        '   offsetLeft - The x-location for drawing, specifically for the item area 
        '       (i.e., right after the item number) 
        '   offsetTop - The y-location for drawing, specifically for the item area 
        '       (i.e., right after the item number) 
        '   zoom - value to multiply all dimensions by to effect zooming
        '   myStringFormat - Contains text alignment and trimming options
        '   drawKey - True to draw key, False otherwise
        '   toPrinter - True if graphics represents the printer, False otherwise
        '**************************************************************************
        'Draw exercise number (in item number area)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'Labels
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        'Answer Lines
        For Each line As Components.XLine In m_answerLines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    ''' <summary>
    ''' Draws only the labels: the answer block has no exercise number and no answer lines, and the
    ''' key labels appear only when drawKey is True.
    ''' </summary>
    Public Sub DrawForAnswerBlock(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'Labels
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

    End Sub

#End Region

#Region "WriteXml"

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        Return Nothing

    End Function

#End Region

End Class
