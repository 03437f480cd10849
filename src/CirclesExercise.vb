' Builds, sizes, places and draws a circle exercise: a circle labelled with a radius or diameter
' value, and below it one or two answer labels, each with an underline, for the circumference, the
' area or both. The structure must be created first, then filled from the CirclesValueSet and
' measured, then sized, then placed; each later step reads what the earlier one produced, such as
' label heights and line widths. Every answer item is looked up by a fixed string key. The value
' set holds the numbers and solution text, and Edit changes it through a dialog.
Imports ZallaLor.MathResourceStudio7.Components
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Properties.Common

Public Class CirclesExercise
    Inherits Items.Exercise

    ''' <summary>
    '''  hold items that make up the exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection

    ''' <summary>
    ''' Created only by CreateStructure, so every method that reads the circle needs CreateStructure
    ''' to have run first.
    ''' </summary>
    Private m_circle As Circle

    ''' <summary>
    ''' Replaced by the instance passed to the second constructor; the exercise reads and edits that
    ''' same object rather than a copy.
    ''' </summary>
    Private m_valueSet As New CirclesValueSet

#Region "Constructor"

    Public Sub New()
    End Sub

    Public Sub New(ByVal valueSet As CirclesValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

#Region "Public Methods to build the Exercise"

    ''' <summary>
    '''   In virtual class, to create new structure of the exercise
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure()
        ' Clearing first lets a rebuild start from empty collections instead of adding a second
        ' pair of items under the same keys.
        m_labels.Clear()
        m_lines.Clear()

        m_circle = New Circle

        ' The keys "answer1", "answer2", "answerLine1" and "answerLine2" are the names every other
        ' method uses to look these items up.
        Dim answerLabel As New XLabel
        answerLabel.Alignment = StringAlignment.Near
        m_labels.Add(answerLabel, "answer1")

        answerLabel = New XLabel
        answerLabel.Alignment = StringAlignment.Near
        m_labels.Add(answerLabel, "answer2")

        Dim answerLine As New XLine
        m_lines.Add(answerLine, "answerLine1")

        answerLine = New XLine
        m_lines.Add(answerLine, "answerLine2")
    End Sub

    ''' <summary>
    '''   In virtual class, to initialize all related uniform formats in the structure
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal circleSize As Integer)
        m_circle.Height = circleSize
        m_circle.Width = circleSize

        ' The circle shows DisplayValue followed by a space and the unit, so a radius of 5 shown
        ' as a diameter in cm reads as the formatted 10 plus " cm"; SetDisplayValue must have
        ' filled DisplayValue beforehand.
        m_circle.DisplayedValue = m_valueSet.DisplayedValue

        m_circle.Value = m_valueSet.DisplayValue & " " & m_valueSet.MeasurementUnit

        m_circle.Font = font
        m_circle.Color = color

        ' For a single task only the first label gets text, and the second line is made inactive
        ' so that Draw skips it; the height calculation leaves out the second row in the same
        ' cases.
        Select Case m_valueSet.Task
            Case CirclesTaskEnumeration.Circumference
                m_labels.Item("answer1").Text = m_valueSet.SolutionCircumference
                m_labels.Item("answer2").Text = String.Empty
                m_lines.Item("answerLine2").Active = False
            Case CirclesTaskEnumeration.Area
                m_labels.Item("answer1").Text = m_valueSet.SolutionArea
                m_labels.Item("answer2").Text = String.Empty
                m_lines.Item("answerLine2").Active = False
            Case CirclesTaskEnumeration.CircumferenceAndArea
                m_labels.Item("answer1").Text = m_valueSet.SolutionCircumference
                m_labels.Item("answer2").Text = m_valueSet.SolutionArea
                m_lines.Item("answerLine2").Active = True
        End Select

        m_labels.Item("answer1").Font = font
        m_labels.Item("answer1").Color = keyColor
        ' Measuring here fixes the label heights that CalculateInnerHeightHorizontal and
        ' SetLocationTop read, so it must follow the Text and Font assignments.
        m_labels.Item("answer1").CalculateDimensions()
        m_labels.Item("answer2").Font = font
        m_labels.Item("answer2").Color = keyColor
        m_labels.Item("answer2").CalculateDimensions()

        m_lines.Item("answerLine1").Color = color
        m_lines.Item("answerLine2").Color = color
    End Sub

    ''' <summary>
    '''   In virtual class, to calculate the InnerWidth and OuterWidth in the structure
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim newWidth As Integer
        ' The inner width is the circle's width alone; the answer label widths are reported
        ' separately through AcquireAnswerLabelWidth. For example, a circle of 100 with a
        ' numbering area of 30 gives InnerWidth 100 and OuterWidth 130.
        newWidth += m_circle.Width
        InnerWidth = newWidth
        OuterWidth = newWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        If m_valueSet.Task = CirclesTaskEnumeration.CircumferenceAndArea Then
            ' The line widths count as vertical space, matching SetLocationTop. For example, a
            ' circle of 100, label heights of 20 and line widths of 1 give 100+2+20+1+20+1 = 144
            ' here, or 123 for a single task.
            InnerHeight = m_circle.Height + 2 + m_labels.Item("answer1").Height + m_lines.Item("answerLine1").Width + m_labels.Item("answer2").Height + m_lines.Item("answerLine2").Width
        Else
            InnerHeight = (m_circle.Height + 2) + m_labels.Item("answer1").Height + m_lines.Item("answerLine1").Width
        End If
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' On equal widths the second label's width is returned, which is the same number.
        If m_labels.Item("answer1").Width > m_labels.Item("answer2").Width Then
            Return m_labels.Item("answer1").Width
        Else
            Return m_labels.Item("answer2").Width
        End If
    End Function

    ''' <summary>
    '''   In virtual class, to put the structure to the designated left location
    ''' </summary>
    ''' <param name="left"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The circle and both labels share one left edge just past the numbering area, and each
        ' underline spans the circle's width from there. With left 10, a numbering width of 30 and
        ' a circle of 100, everything starts at 40 and the lines run from 40 to 140.
        m_circle.Left = left + ExerciseNumberingAreaWidth
        m_labels.Item("answer1").Left = left + ExerciseNumberingAreaWidth
        m_labels.Item("answer2").Left = left + ExerciseNumberingAreaWidth

        m_lines.Item("answerLine1").X1 = m_labels.Item("answer1").Left
        m_lines.Item("answerLine1").X2 = m_labels.Item("answer1").Left + m_circle.Width

        m_lines.Item("answerLine2").X1 = m_labels.Item("answer2").Left
        m_lines.Item("answerLine2").X2 = m_labels.Item("answer2").Left + m_circle.Width
    End Sub

    ''' <summary>
    '''   In virtual class, to put the structure to the designated top location
    ''' </summary>
    ''' <param name="top"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_circle.Top = top
        ' The first answer sits 2 units below the circle and its underline lies on that label's
        ' bottom edge; the second answer starts below the first line's width, the same stacking
        ' that CalculateInnerHeightHorizontal adds up.
        m_labels.Item("answer1").Top = top + m_circle.Height + 2
        m_lines.Item("answerLine1").Y1 = m_labels.Item("answer1").Top + m_labels.Item("answer1").Height
        m_lines.Item("answerLine1").Y2 = m_labels.Item("answer1").Top + m_labels.Item("answer1").Height
        m_labels.Item("answer2").Top = m_labels.Item("answer1").Top + m_labels.Item("answer1").Height + m_lines.Item("answerLine1").Width
        m_lines.Item("answerLine2").Y1 = m_labels.Item("answer2").Top + m_labels.Item("answer2").Height
        m_lines.Item("answerLine2").Y2 = m_labels.Item("answer2").Top + m_labels.Item("answer2").Height
    End Sub

#End Region

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels.Item("answer1").Color = keyColor
        m_labels.Item("answer2").Color = keyColor
    End Sub

#Region "Public Methods specifically for this exercise"

    Public Overrides Function Edit() As Boolean
        ' The dialog shows the exercise number and the current radius; only OK with a non-empty
        ' entry changes anything.
        Using editor As New CirclesEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(m_valueSet.Radius)

        Dim result As DialogResult = editor.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                ' The trimmed text is converted with CDec under the current culture, and then the
                ' solutions and the displayed value are recomputed from the new radius.
                ' RefreshStructureFormat still has to run afterwards to show them.
                m_valueSet.Radius = CDec(editor.TextBox1.Text.Trim)
                m_valueSet.CalculateSolution()
                m_valueSet.SetDisplayValue()
                Return True
            End If
        End If
        End Using
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Gives the same text the answer labels show; for both tasks the circumference and the area
    ''' are joined by one space.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Dim s As String = String.Empty
        Select Case m_valueSet.Task
            Case CirclesTaskEnumeration.Circumference
                s = m_valueSet.SolutionCircumference
            Case CirclesTaskEnumeration.Area
                s = m_valueSet.SolutionArea
            Case CirclesTaskEnumeration.CircumferenceAndArea
                s = m_valueSet.SolutionCircumference & " " & m_valueSet.SolutionArea
        End Select
        Return s
    End Function

#Region "Properties"

    ''' <summary>
    ''' Both lines get identical settings. Their widths feed both the height and the vertical
    ''' spacing, so layout has to be recalculated after this call for a width change to take effect.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_lines.Item("answerLine1").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines.Item("answerLine1").Color = answerLineOptions.MyAnswerLineColor
        m_lines.Item("answerLine1").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines.Item("answerLine1").Width = answerLineOptions.MyAnswerLineWidth

        m_lines.Item("answerLine2").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines.Item("answerLine2").Color = answerLineOptions.MyAnswerLineColor
        m_lines.Item("answerLine2").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines.Item("answerLine2").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

#End Region

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Every label, both ends of every line and the circle move by the same amount, so their
        ' relative positions from SetLocationLeft are kept.
        For Each l As XLabel In m_labels
            l.Left += leftAdjustment
        Next

        For Each l As XLine In m_lines
            l.X1 += leftAdjustment
            l.X2 += leftAdjustment
        Next

        m_circle.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        ' Vertical counterpart of AdjustLocationLeft: every label, both line ends and the circle
        ' shift by topAdjustment.
        For Each l As XLabel In m_labels
            l.Top += topAdjustment
        Next

        For Each l As XLine In m_lines
            l.Y1 += topAdjustment
            l.Y2 += topAdjustment
        Next

        m_circle.Top += topAdjustment
    End Sub
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the value set, circle, collections and number
        ' label are each replaced with their own Clone; moving or editing the copy then doesn't
        ' act on the original's objects.
        Dim cloned As CirclesExercise = DirectCast(Me.MemberwiseClone(), CirclesExercise)
        cloned.m_valueSet = CType(Me.m_valueSet.Clone(), CirclesValueSet)
        cloned.m_circle = CType(Me.m_circle.Clone(), Circle)
        cloned.m_labels = CType(Me.m_labels.Clone(), XLabelCollection)
        cloned.m_lines = CType(Me.m_lines.Clone(), XLineCollection)
        cloned.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
        Return cloned
    End Function
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' The number label is drawn first, then the circle, then the labels and lines.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'exercise
        m_circle.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)

        For Each l As XLabel In m_labels
            ' Answer labels appear only when the key is being drawn, which gives the answer sheet;
            ' any label under another key would always be drawn.
            If l.Key = "answer1" Or l.Key = "answer2" Then
                If drawKey Then
                    l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each l As XLine In m_lines
            ' A line is drawn only if it is both visible (the user's answer-line option) and
            ' active (set by the task in RefreshStructureFormat).
            If l.Visible And l.Active Then
                l.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposedValue makes repeated calls dispose the circle at most once, and the Finally
            ' block lets the base class clean up even if disposing the circle throws.
            If Not disposedValue Then
                If disposing Then
                    m_circle.Dispose()
                End If
            End If
            disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub
#End Region

End Class
