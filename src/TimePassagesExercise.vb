''' <summary>
''' Builds a clock exercise that shows a starting time on one analog clock and the answer time on a
''' second clock beside it, with the question text below both. The value set supplies the times and
''' the question. CreateStructure builds the clocks, RefreshStructureFormat styles them and fills
''' the label, SetClockDiameter and CalculateDimensions size the block, and the SetLocation methods
''' place it, so each step expects the earlier ones to have run. Edit writes changed times back into
''' the value set and recomputes the answer clock. The same layout is reused, without the exercise
''' number area, to render an answer-block image.
''' </summary>
Public Class TimePassagesExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Starting-time clock. It is marked active and is always drawn with the key flag off, so it
    ''' looks the same on the exercise and on the key.
    ''' </summary>
    Private m_analogClock1 As AnalogClock
    ''' <summary>
    ''' Answer clock. It is the only part that receives the key flag and key color changes.
    ''' </summary>
    Private m_analogClock2 As AnalogClock

    ''' <summary>
    ''' Question text, laid out under the clocks across their combined width.
    ''' </summary>
    Private m_questionLabel As New Components.XLabel

    Private m_valueSet As New TimePassagesValueSet
    ''' <summary>
    ''' Remembered from the last RefreshStructureFormat call so that Edit can recompute the solution
    ''' with the same seconds setting.
    ''' </summary>
    Private m_showSeconds As Boolean
    ''' <summary>
    ''' Column width from the last SetLocationLeft call, reused when laying out for the answer
    ''' block. It stays 0 until SetLocationLeft runs.
    ''' </summary>
    Private m_currentColumnWidth As Integer

#Region " Constructor "

    Public Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' The parameterless constructor keeps the freshly created value set from the field
    ''' initializer. This one replaces it with the caller's instance, which is not copied.
    ''' </summary>
    Public Sub New(ByVal valueSet As TimePassagesValueSet)

        MyBase.New()

        m_valueSet = valueSet

    End Sub

#End Region

#Region " Create Structure "

    ''' <summary>
    ''' Must run before every other layout, edit or draw method, because they all dereference the
    ''' two clocks created here.
    ''' </summary>
    Public Overloads Overrides Sub CreateStructure()

        'add the new analog clocks
        m_analogClock1 = New AnalogClock(m_valueSet.CurrentMinutes, _
                                         m_valueSet.CurrentHours, _
                                         m_valueSet.CurrentSeconds)
        m_analogClock2 = New AnalogClock(m_valueSet.ResultMinutes, _
                                         m_valueSet.ResultHours, _
                                         m_valueSet.ResultSeconds)

    End Sub

    ''' <summary>
    ''' Applies one shared font and color to both clocks and the label.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, _
                                      ByVal color As Color, _
                                      ByVal keyColor As Color, _
                                      ByVal showSeconds As Boolean)

        m_showSeconds = showSeconds

        ' A missing font falls back to a 12-point sans-serif font so the label and clocks can
        ' still be measured.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End If

        'refresh the existing analog clocks
        m_analogClock1.Font = font
        m_analogClock1.Color = color
        m_analogClock1.KeyColor = keyColor
        m_analogClock1.ClockType = TimeClockEnumeration.Hour12
        m_analogClock1.ClockFace = m_valueSet.ClockFace
        ' Only the first clock is flagged active and the second is not. Both use the 12-hour type
        ' and the value set's clock face.
        m_analogClock1.Active = True
        m_analogClock1.ShowSeconds = showSeconds
        m_analogClock1.Refresh()

        m_analogClock2.Font = font
        m_analogClock2.Color = color
        m_analogClock2.KeyColor = keyColor
        m_analogClock2.ClockType = TimeClockEnumeration.Hour12
        m_analogClock2.ClockFace = m_valueSet.ClockFace
        m_analogClock2.Active = False
        m_analogClock2.ShowSeconds = showSeconds
        m_analogClock2.Refresh()

        m_questionLabel.Alignment = StringAlignment.Near
        m_questionLabel.Text = m_valueSet.Question
        m_questionLabel.Font = font
        ' The label is measured only after its text and font are set, so the measurement matches
        ' what will be drawn.
        m_questionLabel.CalculateDimensions()

        m_questionLabel.Color = color

    End Sub

#End Region

#Region " Calculate Dimensions "

    ''' <summary>
    ''' Call after SetClockDiameter, since every width and height here comes from the clock
    ''' diameters.
    ''' </summary>
    Public Overloads Overrides Sub CalculateDimensions()

        'determine the width of the question label
        m_questionLabel.Width = m_analogClock1.Diameter + 2 + m_analogClock2.Diameter
        ' The label wraps to the width of the two clocks (diameter + 2 + diameter), so its height
        ' depends on that width.
        m_questionLabel.CalculateHeight()

        'now calculate the width and height of the main section
        Me.CalculateInnerWidth()
        Me.CalculateInnerHeight()

    End Sub

    Private Sub CalculateInnerWidth()

        Dim intInnerWidth As Integer = 0

        ' The clocks sit side by side with a 4-pixel gap. With both diameters at 100 this gives
        ' 204, unless the label is wider.
        intInnerWidth += (m_analogClock1.Diameter + 4 + m_analogClock2.Diameter)

        If intInnerWidth < m_questionLabel.Width Then
            intInnerWidth = m_questionLabel.Width
        End If

        InnerWidth = intInnerWidth
        ' The outer width adds room for the exercise number drawn to the left of the clocks.
        OuterWidth = intInnerWidth + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeight()

        ' Height is one clock row, a 4-pixel gap, then the label. Only the first diameter is used,
        ' because both clocks get the same diameter from SetClockDiameter.
        InnerHeight = _
            m_analogClock1.Diameter + 4 + _
            m_questionLabel.Height

    End Sub

    ''' <summary>
    ''' Sets both clocks to the same size, which the layout math depends on.
    ''' </summary>
    Public Sub SetClockDiameter(ByVal diameter As Integer)

        m_analogClock1.Diameter = diameter
        m_analogClock2.Diameter = diameter

    End Sub

#End Region

#Region " Set Location "

    ''' <summary>
    ''' Shifts everything right by the numbering area width, leaving space for the exercise number.
    ''' </summary>
    Public Overloads Overrides Sub SetLocationLeft(ByVal left As Integer, _
                                                   ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)
        m_currentColumnWidth = columnWidth

        'set the analog clocks
        m_analogClock1.Left = left + ExerciseNumberingAreaWidth
        ' The second clock starts after the first clock's diameter plus the same 4-pixel gap used
        ' in CalculateInnerWidth.
        m_analogClock2.Left = left + ExerciseNumberingAreaWidth + 4 + m_analogClock1.Diameter

        'set the question label
        m_questionLabel.Left = left + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Same layout as SetLocationLeft but flush to the given left edge. It is used when the
    ''' exercise is rendered alone as an answer image.
    ''' </summary>
    Public Sub SetLocationLeftForAnswerBlock(ByVal left As Integer)

        'set left without any accommodation for the exercise number
        MyBase.SetLocationLeft(left, m_currentColumnWidth)

        'set the analog clocks
        m_analogClock1.Left = left
        m_analogClock2.Left = left + 4 + m_analogClock1.Diameter

        'set the question label
        m_questionLabel.Left = left

    End Sub

    ''' <summary>
    ''' Both clocks share the top edge. The label goes one diameter plus 4 pixels lower, which
    ''' matches CalculateInnerHeight.
    ''' </summary>
    Public Overloads Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        'set the analog clocks
        m_analogClock1.Top = top
        m_analogClock2.Top = top

        'set the question label
        m_questionLabel.Top = top + m_analogClock1.Diameter + 4

    End Sub

#End Region

#Region " Apply Key Color Change "

    ''' <summary>
    ''' Only the answer clock takes the key color, because the starting clock never draws a key.
    ''' </summary>
    Public Overloads Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        'change the key
        m_analogClock2.KeyColor = keyColor

    End Sub

#End Region

#Region " Edit "

    ''' <summary>
    ''' Returns True only when the dialog is accepted. Cancelling leaves the value set and clocks
    ''' unchanged.
    ''' </summary>
    Public Overloads Overrides Function Edit() As Boolean

        Using dlgEditor As New TimePassagesEditor

        'set existing values for the editor
        dlgEditor.GroupBox1.Text = ExerciseNumber.Text
        ' The editor is loaded with the current time and the elapsed hours and minutes. Seconds
        ' are not passed to or read from the dialog.
        dlgEditor.NumericUpDown1.Value = m_valueSet.CurrentHours
        dlgEditor.NumericUpDown2.Value = m_valueSet.CurrentMinutes
        dlgEditor.NumericUpDown4.Value = m_valueSet.NextHours
        dlgEditor.NumericUpDown5.Value = m_valueSet.NextMinutes

        'show the dialog
        Dim dr As System.Windows.Forms.DialogResult = dlgEditor.ShowDialog()

        'check result
        If dr = Windows.Forms.DialogResult.OK Then

            'return values to the valueset
            m_valueSet.CurrentHours = dlgEditor.NumericUpDown1.Value
            m_valueSet.CurrentMinutes = dlgEditor.NumericUpDown2.Value
            m_valueSet.NextHours = dlgEditor.NumericUpDown4.Value
            m_valueSet.NextMinutes = dlgEditor.NumericUpDown5.Value

            ' The new inputs must be stored before the solution is recomputed. The recomputed
            ' question and result then feed the clock updates below.
            m_valueSet.CalculateSolution(m_showSeconds)
            m_analogClock1.Update(m_valueSet.CurrentMinutes, m_valueSet.CurrentHours, m_valueSet.CurrentSeconds)
            m_analogClock2.Update(m_valueSet.ResultMinutes, m_valueSet.ResultHours, m_valueSet.ResultSeconds)

            Return True

        Else

            Return False

        End If

        End Using

    End Function

#End Region

#Region " Adjust Location "

    ''' <summary>
    ''' Moves every part by the same offset so their positions relative to each other stay
    ''' unchanged.
    ''' </summary>
    Public Overloads Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        'adjust everything in the structure
        m_analogClock1.Left += leftAdjustment
        m_analogClock2.Left += leftAdjustment
        m_questionLabel.Left += leftAdjustment

    End Sub

    Public Overloads Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        'adjust everything in the structure
        m_analogClock1.Top += topAdjustment
        m_analogClock2.Top += topAdjustment
        m_questionLabel.Top += topAdjustment

    End Sub

#End Region

#Region " Acquire Image Solution "

    ''' <summary>
    ''' Lays the structure out at the origin with no numbering area, then reports its size plus 2
    ''' pixels each way for the image border.
    ''' </summary>
    Public Overloads Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo

        'set the location of the exercise structure
        Me.SetLocationLeftForAnswerBlock(0)
        Me.SetLocationTop(0)

        'add 2 pixels to the width and height and account for the image border
        Dim intWidth As Integer = Me.InnerWidth + 2
        Dim intHeight As Integer = Me.InnerHeight + 2

        'determine if the image get saved as an encapsulated meta file
        Dim blnEnhancedMetaFile As Boolean = False

        'set the rotation
        Const RotationAngle As Integer = 180
        ' The answer image is requested rotated 180 degrees, not mirrored, and not saved as a
        ' metafile.
        Const FlipHorizontal As Boolean = False

        'create the sizing info
        Dim answerBlockSizing As New CumulativeAnswerBlockSizingInfo(intWidth, intHeight, blnEnhancedMetaFile, RotationAngle, FlipHorizontal)

        Return answerBlockSizing

    End Function

    ''' <summary>
    ''' Relies on the origin layout set by AcquireImageSolutionSize. Draws at zoom 1 with the key on
    ''' and not for a printer.
    ''' </summary>
    Public Overloads Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)

        Using myStringFormat As New StringFormat

            'draw the analog clocks and question
            Me.DrawForAnswerBlock(myGraphics, 0, 0, 1.0, myStringFormat, True, False)

        End Using

    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone copies the references, so each reference member is replaced with its own
    ''' clone and the copy shares no mutable parts with the original.
    ''' </summary>
    Public Overloads Overrides Function Clone() As Object

        Dim copy As TimePassagesExercise = DirectCast(Me.MemberwiseClone, TimePassagesExercise)

        copy.m_valueSet = DirectCast(m_valueSet.Clone(), TimePassagesValueSet)
        copy.m_analogClock1 = DirectCast(m_analogClock1.Clone(), AnalogClock)
        copy.m_analogClock2 = DirectCast(m_analogClock2.Clone(), AnalogClock)
        copy.m_questionLabel = DirectCast(m_questionLabel.Clone(), Components.XLabel)
        copy.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), Components.XLabel)

        Return copy

    End Function

#End Region

#Region " Draw "

    ''' <summary>
    ''' Draws the exercise number and then the structure. The starting clock always gets False for
    ''' the key flag, while the answer clock and the label get the caller's flag.
    ''' </summary>
    Public Overloads Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                                        ByVal offsetLeft As Integer, _
                                        ByVal offsetTop As Integer, _
                                        ByVal zoom As Single, _
                                        ByVal myStringFormat As System.Drawing.StringFormat, _
                                        ByVal drawKey As Boolean, _
                                        ByVal toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_analogClock1.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False, toPrinter)
        m_analogClock2.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)

        m_questionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

    ''' <summary>
    ''' Same as Draw but leaves out the exercise number, matching SetLocationLeftForAnswerBlock.
    ''' </summary>
    Public Sub DrawForAnswerBlock(ByVal graphics As System.Drawing.Graphics, _
                                  ByVal offsetLeft As Integer, _
                                  ByVal offsetTop As Integer, _
                                  ByVal zoom As Single, _
                                  ByVal myStringFormat As System.Drawing.StringFormat, _
                                  ByVal drawKey As Boolean, _
                                  ByVal toPrinter As Boolean)

        m_analogClock1.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False, toPrinter)
        m_analogClock2.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)

        m_questionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

#End Region

#Region " Xml "

    Public Overloads Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        Return Nothing

    End Function

#End Region

#Region " Dispose "

    ''' <summary>
    ''' Makes repeated Dispose calls release the clocks only once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' The Finally block makes sure the base class is disposed even if disposing a clock
        ' throws.
        Try

            If Not Me.disposedValue Then

                If disposing Then

                    'dispose the analog clocks
                    m_analogClock1.Dispose()
                    m_analogClock2.Dispose()

                End If

            End If

            Me.disposedValue = True

        Finally

            MyBase.Dispose(disposing)

        End Try

    End Sub

#End Region

End Class
