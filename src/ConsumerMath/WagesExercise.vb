' Lays out and draws one wages word problem as a problem label, a solution label and an optional
' answer line, with text taken from a WagesValueSet. CreateStructure builds the two labels keyed
' "problem" and "solution", and every later lookup depends on those keys. RefreshStructureFormat
' copies the value set's texts into the labels and measures them. The Calculate methods derive the
' exercise's inner and outer size from the labels, and the SetLocation and AdjustLocation methods
' place or shift labels and line together so they stay aligned. Draw shows the solution only when
' the key is drawn, yet its height is always reserved.
Imports ZallaLor.MathResourceStudio7.Components

Namespace ConsumerMath
Public Class WagesExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Labels are fetched by the keys "problem" and "solution", so they can be used only after
    ''' CreateStructure has run.
    ''' </summary>
    Private m_labels As New MathResourceStudio7.Components.XLabelCollection
    Private m_answerLine As New Components.XLine
    Private m_valueSet As New WagesValueSet

    ''' <summary>
    ''' Keeps the caller's value set instance rather than a copy, replacing the one made by the
    ''' field initializer; its texts reach the labels only on the next RefreshStructureFormat.
    ''' </summary>
    Public Sub New(ByVal valueSet As WagesValueSet)
        m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first leaves exactly these two labels when the method is called again.
        m_labels.Clear()

        Dim newLabel As Components.XLabel
        newLabel = New Components.XLabel
        newLabel.Alignment = StringAlignment.Near
        m_labels.Add(newLabel, "solution")

        newLabel = New Components.XLabel
        newLabel.Alignment = StringAlignment.Near
        m_labels.Add(newLabel, "problem")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' A missing font falls back to a 12-point sans-serif face so the labels can still be
        ' measured.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText
        ' Each label is measured after its text and font are set, since both feed its size.
        For Each myLabel As Components.XLabel In m_labels
            myLabel.Font = font
            myLabel.CalculateDimensions()
            myLabel.Color = color
        Next
        ' Runs after the loop, which gave every label the plain color, so only the solution ends
        ' up in the key color.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' The problem label takes the given width less the numbering area, e.g. 300 with a
        ' 30-pixel area gives 270, and its height is recomputed for that width before the totals
        ' read it.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim problemWidth As Integer = m_labels("problem").Width
        InnerWidth = problemWidth
        OuterWidth = problemWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Height is the problem label, a 10-pixel gap, the solution label and, when shown, the answer
    ''' line's thickness; for example 40 + 10 + 16 + 2 gives 68. The gap must match the one
    ''' SetLocationTop uses.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = m_labels("problem").Height
        InnerHeight += 10
        InnerHeight += m_labels("solution").Height
        If m_answerLine.Visible Then
            InnerHeight += m_answerLine.Width
        End If
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Both labels are indented past the numbering area; the line's end works out to left +
        ' columnWidth, so it runs to the column's right edge.
        Dim newLeft As Integer = left + ExerciseNumberingAreaWidth
        m_labels("problem").Left = newLeft
        m_labels("solution").Left = newLeft
        m_answerLine.X1 = m_labels("solution").Left
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_labels("problem").Top = top
        ' The solution sits the same 10 pixels below the problem that the height calculation
        ' counts, and the line lies flat along the solution label's bottom edge.
        m_labels("solution").Top = top + m_labels("problem").Height + 10
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Shows the message and returns False in every case.
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As MathResourceStudio7.Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Every label and both line ends move by the same amount, so the spacing set by
    ''' SetLocationLeft is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each myLabel As MathResourceStudio7.Components.XLabel In m_labels
            myLabel.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        ' Same shift as AdjustLocationLeft, applied vertically to every label and both line ends.
        For Each myLabel As MathResourceStudio7.Components.XLabel In m_labels
            myLabel.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' Each reference field is then replaced by its own clone, so the copy shares no value set,
        ' labels, line or exercise number with this instance.
        Dim myCopy As WagesExercise = MemberwiseClone() 'Note that shallow copy is all i should need

        myCopy.m_valueSet = m_valueSet.Clone()
        myCopy.m_labels = m_labels.Clone()
        myCopy.m_answerLine = m_answerLine.Clone()
        myCopy.ExerciseNumber = ExerciseNumber.Clone()

        Return myCopy
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each myLabel As Components.XLabel In m_labels
            ' The solution label is the answer key and is drawn only when drawKey is set; every
            ' other label is always drawn.
            If myLabel.Key = "solution" Then
                If drawKey Then
                    myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function

End Class
End Namespace
