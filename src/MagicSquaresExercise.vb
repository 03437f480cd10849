' Lays out and draws one magic-square exercise: a grid filled from a MagicSquaresValueSet, a label
' under it with caller-supplied text, and an answer label beside that label holding the set's
' magic number. CreateStructure must run first so the grid's cells exist. RefreshStructureFormat
' then fills and formats the cells and labels, and CalculateDimensions and the SetLocation methods
' read the measured sizes. The answer-block path calls AcquireImageSolutionSize to lay everything
' out at the origin without the numbering area, and AcquireImageSolution then draws it with the
' key.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Public Class MagicSquaresExercise
    Inherits Exercise

    Dim MyFlexTable As New FlexTable
    Dim MagicNumberLabel As New XLabel
    Dim AnswerLabel As New XLabel
    ''' <summary>
    ''' Last column width passed to SetLocationLeft, reused by SetLocationLeftNoNumberingArea; it
    ''' stays 0 until SetLocationLeft runs.
    ''' </summary>
    Dim m_currentColumnWidth As Integer

    Friend Property ValueSet As MagicSquaresValueSet

    Public Sub New(valueSet As MagicSquaresValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' A size other than the two handled cases leaves the grid unbuilt.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Select Case ValueSet.SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                MyFlexTable.Build(3, 3)
            Case MagicSquaresSizeEnumeration.FourXFour
                MyFlexTable.Build(4, 4)
        End Select
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color,
                                      cellSize As Integer, magicNumberLabelText As String)
        ' Replaces only the local parameter, so the grid and both labels share the 12-size
        ' fallback font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        ' Loops over the value set's count, so the grid needs at least as many cells as there are
        ' numbers.
        For i = 0 To ValueSet.Numbers.Count - 1
            MyFlexTable.Cells(i).Text = ValueSet.Numbers(i).Value
        Next
        ' Copies each number's hint flag onto its cell's Answer flag before the table is
        ' refreshed.
        ApplyHints()
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
        MagicNumberLabel.Text = magicNumberLabelText
        MagicNumberLabel.Font = font
        ' Runs after Text and Font are set; CalculateDimensions and the SetLocation methods later
        ' read this label's Width and Height.
        MagicNumberLabel.CalculateDimensions()
        MagicNumberLabel.Color = color
        MagicNumberLabel.Alignment = StringAlignment.Near

        ' Uses keyColor and is drawn only with the key, so the sum appears only on answer copies.
        AnswerLabel.Text = ValueSet.MagicNumber
        AnswerLabel.Font = font
        AnswerLabel.CalculateDimensions()
        AnswerLabel.Color = keyColor
        AnswerLabel.Alignment = StringAlignment.Near
    End Sub

    ''' <summary>
    ''' Hint cells become non-answers and all others become answers. The column loop is the outer
    ''' one, so cellIndex moves down each column first; in a 3x3 grid, row 0 column 1 reads
    ''' Numbers(3).
    ''' </summary>
    Private Sub ApplyHints()
        Dim x As Integer
        Dim y As Integer
        Dim cellIndex As Integer
        For x = 0 To MyFlexTable.Columns.Count - 1
            For y = 0 To MyFlexTable.Rows.Count - 1
                If ValueSet.Numbers(cellIndex).IsHint Then
                    MyFlexTable.Rows(y).Cells(x).Answer = False
                Else
                    MyFlexTable.Rows(y).Cells(x).Answer = True
                End If
                cellIndex = cellIndex + 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Width is the larger of the two labels side by side and the grid. For example, labels 80 + 30
    ''' = 110 against a 150-wide grid gives 150, and the outer width adds the numbering area. Height
    ''' is the grid, a 2-unit gap and the label.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Dim my_innerWidth As Integer = MagicNumberLabel.Width + AnswerLabel.Width
        If my_innerWidth < MyFlexTable.Width Then my_innerWidth = MyFlexTable.Width
        InnerWidth = my_innerWidth
        OuterWidth = my_innerWidth + ExerciseNumberingAreaWidth
        InnerHeight = MyFlexTable.Height + 2 + MagicNumberLabel.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        m_currentColumnWidth = columnWidth

        MyFlexTable.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        MagicNumberLabel.Left = left + ExerciseNumberingAreaWidth
        ' Placed right after the magic-number label, so that label must already be measured.
        AnswerLabel.Left = left + ExerciseNumberingAreaWidth + MagicNumberLabel.Width
    End Sub

    ''' <summary>
    ''' Same layout shifted left by the numbering area, for answer blocks. It passes the stored
    ''' column width to the base class.
    ''' </summary>
    Public Sub SetLocationLeftNoNumberingArea(left As Integer)
        MyBase.SetLocationLeft(left, m_currentColumnWidth)

        MyFlexTable.SetLocationLeft(left)
        MagicNumberLabel.Left = left
        AnswerLabel.Left = left + MagicNumberLabel.Width
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        ' Me.Top is read after the base class has set it.
        MyFlexTable.SetLocationTop(Me.Top)

        ' The 2-unit gap matches the one added in CalculateDimensions.
        MagicNumberLabel.Top = top + MyFlexTable.Height + 2
        AnswerLabel.Top = top + MyFlexTable.Height + 2
    End Sub

    ''' <summary>
    ''' Only the grid and the answer label use the key color; the magic-number label keeps its
    ''' normal color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
        MyFlexTable.RefreshKeyColor(keyColor)
        AnswerLabel.Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' Returns no text solution; the answer block relies on the image methods instead.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Return Nothing
    End Function

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        MyFlexTable.AdjustLocationLeft(leftAdjustment)
        MagicNumberLabel.Left += leftAdjustment
        AnswerLabel.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        MyFlexTable.AdjustLocationTop(topAdjustment)
        MagicNumberLabel.Top += topAdjustment
        AnswerLabel.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' Moves the layout to 0,0 without the numbering area before measuring, so the image's
    ''' coordinates start at the origin. The width gets 6 extra units.
    ''' </summary>
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        SetLocationLeftNoNumberingArea(0)
        SetLocationTop(0)
        Dim width As Integer = InnerWidth + 6
        Dim height As Integer = InnerHeight
        Dim temp As New CumulativeAnswerBlockSizingInfo(width, height, True, 0, False)
        Return temp
    End Function

    Public Overrides Sub AcquireImageSolution(myGraphics As System.Drawing.Graphics)
        ' Draws at zoom 1 with the key and not for a printer; the StringFormat is disposed once
        ' drawing ends.
        Using myStringFormat As New StringFormat
            DrawForAnswerBlock(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so each drawable member and ValueSet are cloned again
        ' to keep the copy's layout independent. ValueSet.Clone is itself shallow, so both copies
        ' still share the same Numbers.
        Dim temp As MagicSquaresExercise = DirectCast(MemberwiseClone(), MagicSquaresExercise)
        temp.ValueSet = DirectCast(ValueSet.Clone, MagicSquaresValueSet)
        temp.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        temp.MyFlexTable = DirectCast(MyFlexTable.Clone, FlexTable)
        temp.MagicNumberLabel = DirectCast(MagicNumberLabel.Clone, XLabel)
        temp.AnswerLabel = DirectCast(AnswerLabel.Clone, XLabel)
        Return temp
    End Function

    ''' <summary>
    ''' The exercise number is drawn along with the grid and label; the answer only appears when
    ''' drawKey is True.
    ''' </summary>
    Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        MagicNumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If drawKey Then AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    ''' <summary>
    ''' Same as Draw but leaves out the exercise number, matching the layout from
    ''' SetLocationLeftNoNumberingArea.
    ''' </summary>
    Public Sub DrawForAnswerBlock(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        MagicNumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If drawKey Then AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function


End Class
