' Lays out and draws one counting-patterns exercise: a table sized from the value set's
' NumberOfCounts, placed under an instruction label and shifted right by the exercise-numbering
' area. The value set is the same object held in the owning set's ValueSets, so Edit changes that
' set's data directly. The owner calls CreateStructure, then RefreshStructureFormat, then
' CalculateDimensions, and positioning then goes through SetLocationLeft and SetLocationTop. The
' label sits at the top, with the table 2 units below it.
Imports ZallaLor.MathResourceStudio7.Workspace
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Namespace Numeration
    Public Class CountingPatternsExercise
        Inherits Exercise

        Dim m_table As New CountingPatternsTable
        Dim m_label As New XLabel
        ''' <summary>
        ''' The constructor replaces this with the caller's value set, so the table and label show
        ''' that shared object's values.
        ''' </summary>
        Dim m_valueSet As New CountingPatternsValueSet

        Public Sub New(ByVal valueSet As CountingPatternsValueSet)
            m_valueSet = valueSet
        End Sub

        ''' <summary>
        ''' Builds the table from the count and applies the hints. Values and label text are filled
        ''' later, in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_table.Build(m_valueSet.NumberOfCounts, 1)
            m_table.ApplyHints(m_valueSet.Hints)
            m_label.Alignment = StringAlignment.Near
        End Sub

        ''' <summary>
        ''' Reapplies values and hints before formatting so changes from Edit or SetHints appear.
        ''' Label dimensions are computed here because CalculateDimensions and SetLocationTop read
        ''' its Height.
        ''' </summary>
        Public Overloads Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            m_table.ApplyValues(m_valueSet.Values)
            m_table.ApplyHints(m_valueSet.Hints)
            m_table.Refresh(font, color, keyColor, cellSize)
            m_label.Text = m_valueSet.Instructions
            m_label.Font = font
            m_label.Color = color
            m_label.CalculateDimensions()
        End Sub

        Public Overrides Sub CalculateDimensions()
            ' Height is the label, plus the table, plus the 2-unit gap used in SetLocationTop; for
            ' example, a 20-unit label and a 400-unit table give 422.
            InnerHeight = m_table.Height + m_label.Height + 2
            InnerWidth = m_table.Width
            OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
            m_label.Left = left + ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            m_label.Top = top
            m_table.SetLocationTop(top + m_label.Height + 2)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            m_table.RefreshKeyColor(keyColor)
        End Sub

        ''' <summary>
        ''' Shows the editor prefilled from the value set. On OK with a non-empty start value, it
        ''' writes the start, step and instructions back, recomputes the solution and returns True
        ''' so EditItem updates the answer bank.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editCP As New CountingPatternsEditor
            editCP.GroupBox1.Text = ExerciseNumber.Text
            editCP.TextBox1.Text = CStr(m_valueSet.CountFrom)
            editCP.TextBox2.Text = CStr(m_valueSet.CountBy)
            editCP.TextBox3.Text = m_valueSet.Instructions

            Dim result As DialogResult = editCP.ShowDialog
            If result = System.Windows.Forms.DialogResult.OK Then
                If editCP.TextBox1.Text <> String.Empty Then
                    m_valueSet.CountFrom = CInt(editCP.TextBox1.Text.Trim)
                    m_valueSet.CountBy = CInt(editCP.TextBox2.Text.Trim)
                    m_valueSet.Instructions = editCP.TextBox3.Text.Trim
                    m_valueSet.CalculateSolution()

                    Return True
                End If
            End If
            Return False
            End Using
        End Function

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_table.AdjustLocationLeft(leftAdjustment)
            m_label.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_table.AdjustLocationTop(topAdjustment)
            m_label.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Moves the table to the origin for the answer image and adds 2 to each dimension. For
        ''' example, a 200 by 400 table gives 202 by 402, with CInt(161.6) = 162 as the fourth
        ''' argument.
        ''' </summary>
        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            m_table.SetLocationLeftForAnswerBlock(0)
            m_table.SetLocationTop(0)

            Dim imageWidth As Integer = m_table.Width + 2
            Dim imageHeight As Integer = m_table.Height + 2
            Dim info As New CumulativeAnswerBlockSizingInfo(imageWidth, imageHeight, False, CInt(imageWidth * 0.8), False)
            Return info
        End Function


        Public Overrides Sub AcquireImageSolution(ByVal myGraphics As System.Drawing.Graphics)
            Using myStringFormat As StringFormat = New StringFormat()
                ' Draws only the table, at the origin set by AcquireImageSolutionSize, with zoom 1
                ' and drawKey True.
                Me.m_table.Draw(myGraphics, 0, 0, 1, myStringFormat, True, False)
            End Using
        End Sub

        ''' <summary>
        ''' Copies the value set, table and labels so the clone no longer shares the owner's value
        ''' set or drawing objects.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim local As CountingPatternsExercise = DirectCast(MemberwiseClone(), CountingPatternsExercise)

            local.m_valueSet = DirectCast(m_valueSet.Clone, CountingPatternsValueSet)
            local.m_table = DirectCast(m_table.Clone(), CountingPatternsTable)
            local.m_label = DirectCast(m_label.Clone(), XLabel)
            local.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)

            Return local
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me.m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me.m_label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter

            ' Exercise data is saved through the owning set's ValueSets element and rebuilt by
            ' CreateExercises after opening; this method writes nothing and returns Nothing.
            Return Nothing
        End Function
    End Class
End Namespace
