' Counting-sequence exercise that pairs a CountUpDownValueSet, which holds the counts, values,
' hints and start and step, with a CountUpDownTable that lays them out and draws them.
' RefreshStructureFormat must run before CalculateDimensions, because the exercise's sizes are
' read from the table it rebuilds. Layout and drawing calls go to the exercise base and then to
' the table, with the table shifted right by the numbering area. Edit changes the value set
' through CountUpDownEditor. The answer-key image comes from calling AcquireImageSolutionSize and
' then AcquireImageSolution.
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Namespace Numeration
Public Class CountUpDownExercise : Inherits Exercise

#Region " Variable Declarations "

    Private m_table As CountUpDownTable = New CountUpDownTable
    Private _valueSet As CountUpDownValueSet = New CountUpDownValueSet

#End Region

    Public Sub New(ByVal valueSet As CountUpDownValueSet)
        Me._valueSet = valueSet
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        ' Rebuilds the table from NumberOfCounts and 1, then fills values and hints before Refresh
        ' applies font, colours and cell size, so Refresh works on the final content.
        Me.m_table.Build(Me._valueSet.NumberOfCounts, 1)
        Me.m_table.ApplyValues(Me._valueSet.Values)
        Me.m_table.ApplyHints(Me._valueSet.Hints)
        Me.m_table.Refresh(font, color, keyColor, cellSize)
    End Sub

    Public Overrides Sub CalculateDimensions()
        Me.InnerHeight = Me.m_table.Height
        Me.InnerWidth = Me.m_table.Width
        ' Outer width adds the numbering area to the left of the table; for example, a 300-pixel
        ' table with a 40-pixel numbering area gives 340.
        Me.OuterWidth = Me.m_table.Width + Me.ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Me.m_table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me.m_table.SetLocationTop(top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.m_table.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New CountUpDownEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = _valueSet.CountFrom
        editor.TextBox2.Text = _valueSet.CountBy
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                ' CInt does not fail here, because the editor's FormClosing keeps an OK dialog
                ' open until both trimmed texts parse as Integer. The solution is then
                ' recalculated from the new CountFrom and CountBy.
                _valueSet.CountFrom = CInt(editor.TextBox1.Text.Trim)
                _valueSet.CountBy = CInt(editor.TextBox2.Text.Trim)
                _valueSet.CalculateSolution()

                Return True
            End If
        End If

        Return False
        End Using
    End Function

    ''' <param name="leftAdjustment">Left adjustment pixels</param>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Minorly adjust the placement of this exercise
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Minorly adjust the placement of the table
        Me.m_table.AdjustLocationLeft(leftAdjustment)
    End Sub

    ''' <param name="topAdjustment">Top adjustment pixels</param>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Minorly adjust the placement of this exercise
        MyBase.AdjustLocationTop(topAdjustment)

        ' Minorly adjust the placement of the table
        Me.m_table.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' Moves the table to the origin, overwriting the page position set by SetLocationLeft and
        ' SetLocationTop, so AcquireImageSolution can draw it at offset 0,0. Two pixels are added
        ' to the width and the height: a 200 by 40 table gives 202 by 42, and CInt(202 * 0.8)
        ' gives 162.
        Me.m_table.SetLocationLeftForAnswerBlock(0)
        Me.m_table.SetLocationTop(0)

        Dim width As Integer = Me.m_table.Width + 2
        Dim height As Integer = Me.m_table.Height + 2
        Dim originalSize As New CumulativeAnswerBlockSizingInfo(width, height, False, CInt(width * 0.8), False)
        Return originalSize
    End Function

    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
        Using myStringFormat As New StringFormat()
        ' Draws only the table, without the exercise number, at zoom 1 with the key shown and
        ' toPrinter False.
        Me.m_table.Draw(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub

#Region " Implementation of System.ICloneable "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the value set, table and number label are replaced
        ' with their own clones to keep the copy from holding the same instances as this exercise.
        Dim tmpCountUpDownExercise As CountUpDownExercise = DirectCast(MyBase.MemberwiseClone, CountUpDownExercise)
        tmpCountUpDownExercise._valueSet = DirectCast(Me._valueSet.Clone, CountUpDownValueSet)
        tmpCountUpDownExercise.m_table = DirectCast(Me.m_table.Clone, CountUpDownTable)
        tmpCountUpDownExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
        Return tmpCountUpDownExercise
    End Function

#End Region

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function

End Class
End Namespace
