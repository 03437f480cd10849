' Builds, lays out and draws one perimeter/area exercise: a square cell table with answer labels
' and an answer line, all placed to the right of the exercise numbering area. CreateStructure
' builds the table first. RefreshStructureFormat then sets and measures the label text, and
' CalculateDimensions reads those measured widths, so it must run after the refresh.
' SetLocationLeft and SetLocationTop place every child, the Adjust methods shift them, and Draw
' renders them. The value set's Task decides which labels are measured, placed and drawn, and what
' the solution string holds.
Imports System.Drawing.Drawing2D
Namespace Geometry
    Public Class AreaShapesExercise
        Inherits Items.Exercise

        ''' <summary>
        ''' The given value set replaces the instance made by the field initializer and is held by
        ''' reference, so later changes to it show up in the labels and the solution.
        ''' </summary>
        Public Sub New(ByVal valueSet As AreaShapesValueSet)
            m_valueSet = valueSet
        End Sub

#Region " Built Constants and Variables "

        Private m_labelArea As New Components.XLabel
        Private m_labelPerimeter As New Components.XLabel
        Private m_lineAnswer As New Components.XLine
        Private m_valueSet As New AreaShapesValueSet
        Private m_areaTable As New AreaTable
        Private disposedValue As Boolean
#End Region

#Region " Build Related "
        Public Overrides Sub CreateStructure()
            ' AreaSize is passed for both dimensions, so the table always has as many rows as
            ' columns.
            m_areaTable.Build(m_valueSet.AreaSize, m_valueSet.AreaSize, m_valueSet.VisibleCells, m_valueSet.EnclosedCells)
            ' Near alignment keeps each label's text starting at the Left value set in
            ' SetLocationLeft.
            m_labelArea.Alignment = StringAlignment.Near
            m_labelPerimeter.Alignment = StringAlignment.Near
        End Sub

#End Region

#Region " Refresh Related "
        Public Sub RefreshStructureFormat(myFont As Font, cellColor As Color, borderColor As Color, keyColor As Color, ByVal cellSize As Integer)
            Dim backgroundCellColor As String = String.Empty
            m_areaTable.Refresh(myFont, cellColor, borderColor, keyColor, cellSize, backgroundCellColor)
            ' ChrW(&HB2) appends a superscript 2, so area reads in square units.
            m_labelArea.Text = "A = " & m_valueSet.Area & " " & m_valueSet.MeasurementUnit & ChrW(&HB2)
            ' Each label gets its own new Font built from the given name, size and style rather
            ' than sharing myFont.
            m_labelArea.Font = New Font(myFont.Name, myFont.Size, myFont.Style)
            m_labelArea.Color = keyColor
            ' Measuring must follow the Text and Font assignments, because CalculateInnerWidth and
            ' SetLocationLeft read the resulting Width.
            m_labelArea.CalculateDimensions()
            m_labelPerimeter.Text = "P = " & CType(m_valueSet.Perimeter, String) & " " & m_valueSet.MeasurementUnit
            m_labelPerimeter.Font = New Font(myFont.Name, myFont.Size, myFont.Style)
            m_labelPerimeter.Color = keyColor
            m_labelPerimeter.CalculateDimensions()
            m_lineAnswer.Color = Color
        End Sub
#End Region

#Region " Locating Related "
        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub

        Private Sub CalculateInnerWidth()
            Dim tmpTextWidth As Integer
            ' For PerimeterArea the labels sit side by side with a 6-unit gap, so a 40-wide
            ' perimeter label and a 50-wide area label need 96.
            Select Case m_valueSet.Task
                Case PerimeterAreaTaskEnumeration.Perimeter
                    tmpTextWidth = m_labelPerimeter.Width
                Case PerimeterAreaTaskEnumeration.Area
                    tmpTextWidth = m_labelArea.Width
                Case PerimeterAreaTaskEnumeration.PerimeterArea
                    tmpTextWidth = m_labelPerimeter.Width + 6 + m_labelArea.Width
            End Select

            Dim tmpInnerWidth As Integer
            ' The inner width is the larger of the table and the text. A 120-wide table against 96
            ' of text gives 120, and OuterWidth then adds the numbering area.
            If m_areaTable.Width > tmpTextWidth Then
                tmpInnerWidth = m_areaTable.Width
            Else
                tmpInnerWidth = tmpTextWidth
            End If
            InnerWidth = tmpInnerWidth
            OuterWidth = tmpInnerWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeight()
            ' Both labels share one row 2 units below the table, so only the area label's height
            ' is added, plus the answer line's stroke width.
            InnerHeight = m_areaTable.Height + 2 + m_labelArea.Height + m_lineAnswer.Width
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            ' Sums both label widths, with no gap, whatever the Task is.
            Return m_labelArea.Width + m_labelPerimeter.Width
        End Function

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Table and labels start after the numbering area, which occupies the left part of the
            ' column.
            m_areaTable.SetLocationLeft(left + ExerciseNumberingAreaWidth)

            Dim tmpLeft As Integer = left + ExerciseNumberingAreaWidth
            Select Case m_valueSet.Task
                Case PerimeterAreaTaskEnumeration.Perimeter
                    m_labelPerimeter.Left = tmpLeft
                Case PerimeterAreaTaskEnumeration.Area
                    m_labelArea.Left = tmpLeft
                ' Perimeter comes first, then area after the same 6-unit gap that
                ' CalculateInnerWidth counts.
                Case PerimeterAreaTaskEnumeration.PerimeterArea
                    m_labelPerimeter.Left = tmpLeft
                    tmpLeft += m_labelPerimeter.Width + 6
                    m_labelArea.Left = tmpLeft
            End Select
            ' The answer line runs from the content start to the column's right edge, so it can be
            ' wider than InnerWidth.
            m_lineAnswer.X1 = left + ExerciseNumberingAreaWidth
            m_lineAnswer.X2 = left + columnWidth
        End Sub

        Public Overloads Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            m_areaTable.SetLocationTop(top)

            ' Labels go 2 below the table's bottom, matching the gap in CalculateInnerHeight. The
            ' line's equal Y values make it horizontal, just under the area label.
            top += m_areaTable.Height
            m_labelArea.Top = top + 2
            m_labelPerimeter.Top = top + 2
            m_lineAnswer.Y1 = m_labelArea.Top + m_labelArea.Height
            m_lineAnswer.Y2 = m_labelArea.Top + m_labelArea.Height
        End Sub
#End Region

#Region " Properties Related "

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            ' Both labels are recoloured even when the Task hides one, so switching Task later
            ' keeps the colours consistent.
            m_labelArea.Color = keyColor
            m_labelPerimeter.Color = keyColor
        End Sub

#End Region

#Region " Answer Related "
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function AcquireStringSolution() As String
            Dim stringSolution As String = String.Empty
            Select Case m_valueSet.Task
                Case PerimeterAreaTaskEnumeration.Perimeter
                    ' Perimeter and Area come straight from the value set. Perimeter 14 with Area
                    ' "12" gives "P=14  A=12" for PerimeterArea, with two spaces between the
                    ' parts.
                    stringSolution = "P=" & CType(m_valueSet.Perimeter, String)
                Case PerimeterAreaTaskEnumeration.Area
                    stringSolution = "A=" & m_valueSet.Area
                Case PerimeterAreaTaskEnumeration.PerimeterArea
                    stringSolution = "P=" & CType(m_valueSet.Perimeter, String) & "  A=" & m_valueSet.Area
            End Select
            Return stringSolution
        End Function

        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            m_lineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
            m_lineAnswer.Color = answerLineOptions.MyAnswerLineColor
            m_lineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            ' This Width is the line's stroke width, which CalculateInnerHeight also adds to the
            ' exercise height.
            m_lineAnswer.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

#End Region

#Region " Moving Related "
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Every positioned child moves by the same amount so the layout from SetLocationLeft
            ' is kept; a new child must be shifted here too.
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_areaTable.AdjustLocationLeft(leftAdjustment)
            m_labelPerimeter.Left += leftAdjustment
            m_labelArea.Left += leftAdjustment
            m_lineAnswer.X1 += leftAdjustment
            m_lineAnswer.X2 += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_areaTable.AdjustLocationTop(topAdjustment)
            m_labelPerimeter.Top += topAdjustment
            m_labelArea.Top += topAdjustment
            m_lineAnswer.Y1 += topAdjustment
            m_lineAnswer.Y2 += topAdjustment

        End Sub
#End Region

#Region "ICloneable Implementation"
        Public Overrides Function Clone() As Object
            ' Returns a new Exercise object with its own memory but with the same values.
            Dim tmpShapeExercise As AreaShapesExercise = CType(Me.MemberwiseClone, AreaShapesExercise)

            tmpShapeExercise.m_valueSet = CType(m_valueSet.Clone, AreaShapesValueSet)
            tmpShapeExercise.m_areaTable = CType(m_areaTable.Clone, AreaTable)
            tmpShapeExercise.m_labelArea = CType(m_labelArea.Clone, Components.XLabel)
            tmpShapeExercise.m_labelPerimeter = CType(m_labelPerimeter.Clone, Components.XLabel)
            tmpShapeExercise.m_lineAnswer = CType(m_lineAnswer.Clone, Components.XLine)
            ' ExerciseNumber belongs to the base class but is cloned here for the same reason.
            tmpShapeExercise.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
            Return tmpShapeExercise
        End Function

#End Region


        Public Overloads Overrides Sub Draw(ByVal graphics As Graphics,
                        ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                        ByVal myStringFormat As StringFormat,
                        ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_areaTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' Answers appear only when drawKey is set, and each label is drawn under the same Task
            ' rule used for layout.
            If drawKey Then
                If m_valueSet.Task = PerimeterAreaTaskEnumeration.Perimeter Or m_valueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then m_labelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                If m_valueSet.Task = PerimeterAreaTaskEnumeration.Area Or m_valueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then m_labelArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            ' The line is drawn only when it is both Visible and Active.
            If m_lineAnswer.Visible And m_lineAnswer.Active Then m_lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)

        End Sub

        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            Return Nothing
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' disposedValue stops a second Dispose call from disposing the children again.
            If Not Me.disposedValue Then
                If disposing Then
                    If Me.m_areaTable IsNot Nothing Then
                        Me.m_areaTable.Dispose()
                    End If

                    If Me.m_labelPerimeter IsNot Nothing Then
                        Me.m_labelPerimeter.Dispose()
                    End If

                    If Me.m_labelArea IsNot Nothing Then
                        Me.m_labelArea.Dispose()
                    End If

                    If Me.m_lineAnswer IsNot Nothing Then
                        Me.m_lineAnswer.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

    End Class
End Namespace
