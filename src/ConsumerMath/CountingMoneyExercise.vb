Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio7.UI
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties

Namespace ConsumerMath
    Public Class CountingMoneyExercise
        Inherits Exercise

#Region "Declarations"
        ' dimensions as calculated (not adjusted for location)

        ''' <summary>
        ''' Holds solution label and equals sign
        ''' </summary>
        ''' <remarks></remarks>
        Private m_labels As New XLabelCollection
        ''' <summary>
        ''' Holds unit and answer lines
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lines As New XLineCollection
        ' lines
        Private m_showUnitLines As Boolean

        ' coin and note positions
        Private m_maxCurrencyUnitHeight As Integer ' Largest currency unit for this (column width limited) line, used to properly locate each unit for vertical alignment on the line
        Private m_maxCurrencyUnitsLeft As Integer ' right edge of a column of currency unit coins and notes
        Private m_currencyUnitsLeftAlign As Integer ' left edge of column of units for mult-line problems
        Friend Property ValueSet() As CountingMoneyValueSet = New CountingMoneyValueSet()
        Public Property CurrencyUnitsWidth() As Integer
        Public Property SolutionWidth() As Integer

#End Region

#Region "New"
        Public Sub New()
        End Sub

        Public Sub New(ByVal valueSet As CountingMoneyValueSet)
            Me.ValueSet = valueSet
        End Sub
#End Region

#Region "Construction"

        Public Overrides Sub CreateStructure()
            m_labels.Clear()
            m_lines.Clear()

            Dim localLabel As New XLabel
            localLabel.Alignment = StringAlignment.Far
            m_labels.Add(localLabel, "equals")

            localLabel = New XLabel
            localLabel.Alignment = StringAlignment.Far
            m_labels.Add(localLabel, "answer")

            Dim localLine As XLine
            ' One "unit" line per currency unit, in the same order and ahead of the "answer" line,
            ' so m_lines(i) matches CurrencyUnits(i) in the layout loops. This must run again
            ' whenever the unit count changes.
            For i = 0 To Me.ValueSet.CurrencyUnits.Count - 1
                localLine = New XLine
                m_lines.Add(localLine, "unit")
            Next

            localLine = New XLine
            m_lines.Add(localLine, "answer")
        End Sub

        ''' <summary>
        ''' Unit and label sizes must be set here before CalculateDimensions reads them. A null font
        ''' falls back to GetFullStyleSansSerifFont(12). The answer takes keyColor, and every line,
        ''' the answer line included, gets color until SetAnswerLineOptions sets its own.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal moneySize As Integer, ByVal showUnitLines As Boolean)
            If font Is Nothing Then
                font = GetFullStyleSansSerifFont(12)
            End If
            ' set options
            m_showUnitLines = showUnitLines

            ' now adjust items for current option set
            ' money format (smaller)
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits

                ' set dimensions (for current size)
                unit.SetDimensions(moneySize)
            Next

            ' define central equation
            m_labels("equals").Text = My.Resources.SymbolEquivalent
            m_labels("equals").Font = font
            m_labels("equals").Color = color
            m_labels("equals").CalculateDimensions()

            m_labels("answer").Text = Me.ValueSet.Solution
            m_labels("answer").Font = font
            m_labels("answer").Color = keyColor
            m_labels("answer").CalculateDimensions()

            ' With the 2-pixel gaps, an equals sign 10 wide and an answer 40 wide give 54.
            ' SetLocationLeft places the equals sign this far left of the column's right edge,
            ' which leaves the answer 2 pixels short of it.
            Me.SolutionWidth = 2 + m_labels("equals").Width + 2 + m_labels("answer").Width

            ' set dimensions of lines
            For Each localLine As XLine In m_lines
                localLine.Color = color
            Next
        End Sub

        Public Overrides Sub ReCalculateDimensions(ByVal newCurrencyUnitsWidth As Integer)
            ' used when solution panel is expanded from normal to one column width
            Me.CurrencyUnitsWidth = newCurrencyUnitsWidth
            ' Relies on m_maxCurrencyUnitHeight from CalculateInnerHeight, so CalculateDimensions
            ' must have run first.
            ReCalculateHeight(newCurrencyUnitsWidth)
        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub

        Private Sub CalculateInnerWidth()
            Dim lineLength As Integer
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                lineLength += unit.Width
                lineLength += 2 ' padding
            Next
            Me.CurrencyUnitsWidth = lineLength

            Dim width As Integer
            For i = 0 To m_labels.Count - 1
                width += m_labels.Item(i).Width
                width += 2 ' spaces
            Next

            ' Inner width assumes a single row. Units 30, 40 and 50 wide give 126, labels 10 and
            ' 40 give 54, for 180 in all.
            Me.InnerWidth = lineLength + width
            Me.OuterWidth = lineLength + width + Me.ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeight()
            Dim maxHeight As Integer
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                If unit.Height > maxHeight Then
                    maxHeight = unit.Height
                End If
            Next

            m_maxCurrencyUnitHeight = maxHeight

            If m_showUnitLines Then
                maxHeight = maxHeight + m_labels("answer").Height
            End If

            Me.InnerHeight = maxHeight
        End Sub

        Private Sub ReCalculateHeight(ByVal newCurrencyUnitsWidth As Integer)
            Dim lineHeight As Integer
            Dim lineLength As Integer
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                ' Uses the same wrap test as SetLocationLeft, with the 2-pixel padding counted in
                ' the running length, so the row count matches the placed rows. Each row adds the
                ' tallest unit, the answer label height when unit lines are shown, and 10. With
                ' height 50, label 20, lines shown and two rows, the result is 160.
                If lineLength + unit.Width > newCurrencyUnitsWidth Then
                    lineHeight += m_maxCurrencyUnitHeight
                    If m_showUnitLines Then
                        lineHeight += m_labels("answer").Height
                    End If
                    lineHeight += 10 ' padding between lines of currency units
                    lineLength = 0
                End If
                lineLength += unit.Width
                lineLength += 2 ' padding
            Next

            ' add last line
            lineHeight += m_maxCurrencyUnitHeight
            If m_showUnitLines Then
                lineHeight += m_labels("answer").Height
            End If
            lineHeight += 10 ' padding between lines of currency units
            Me.InnerHeight = lineHeight
        End Sub

#End Region

#Region "Resize/Reformat"

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth) ' locate exercise number

            Dim currencyUnitLeft As Integer = left + Me.ExerciseNumberingAreaWidth
            ' these numbers give the left edge of the currency units
            m_maxCurrencyUnitsLeft = left + Me.ExerciseNumberingAreaWidth + Me.CurrencyUnitsWidth
            m_currencyUnitsLeftAlign = left + Me.ExerciseNumberingAreaWidth
            Dim m_unitsSpacing As Integer = 2 ' space between each value
            Dim unitCenter As Integer

            'first loop through, setting the left positions for the coins
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                ' Wraps to m_currencyUnitsLeftAlign when a unit would pass m_maxCurrencyUnitsLeft,
                ' which lies CurrencyUnitsWidth beyond the units' left edge. CurrencyUnitsWidth
                ' must already be set by CalculateDimensions or ReCalculateDimensions.
                If currencyUnitLeft + unit.Width > m_maxCurrencyUnitsLeft Then
                    currencyUnitLeft = m_currencyUnitsLeftAlign
                End If
                unit.SetLocationLeft(currencyUnitLeft)
                currencyUnitLeft += unit.Width
                currencyUnitLeft += m_unitsSpacing
            Next

            'second loop through sets the left positions for the lines
            For i = 0 To Me.ValueSet.CurrencyUnits.Count - 1
                ' Each unit line spans the middle 60 percent of its unit: a coin 50 wide at left
                ' 100 gives X1 110 and X2 140.
                unitCenter = Me.ValueSet.CurrencyUnits(i).Left + CInt(Me.ValueSet.CurrencyUnits(i).Width * 0.2)
                m_lines(i).X1 = unitCenter
                unitCenter = Me.ValueSet.CurrencyUnits(i).Left + CInt(Me.ValueSet.CurrencyUnits(i).Width * 0.8)
                m_lines(i).X2 = unitCenter
            Next

            ' now locate labels, and set X positions of answer line
            m_labels("equals").Left = left + columnWidth - Me.SolutionWidth
            m_labels("answer").Left = m_labels("equals").Left + m_labels("equals").Width + 2

            ' The answer line runs from the answer label's left edge to the column's right edge.
            m_lines("answer").X1 = m_labels("answer").Left
            m_lines("answer").X2 = left + columnWidth

        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            Dim currentTop As Integer = top ' this is the top for the next line
            Dim currencyUnitTop As Integer ' this is the top location for each individual unit
            Dim currentLeft As Integer ' to keep track of when we've reached a new line

            ' first set the tops for the coins and notes
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                ' A unit whose Left is not right of the previous one was wrapped to a new row by
                ' SetLocationLeft, so this must run after SetLocationLeft. Each row advances by
                ' the tallest unit plus 10, plus the answer label height when unit lines are
                ' shown, matching ReCalculateHeight.
                If unit.Left <= currentLeft Then
                    ' this is a new line
                    currentTop += m_maxCurrencyUnitHeight + 10
                    If m_showUnitLines Then
                        currentTop += m_labels("answer").Height
                    End If
                End If
                ' Units share a common bottom edge: with a tallest unit of 60, a 40-high coin goes
                ' 20 below the row top.
                currencyUnitTop = currentTop + m_maxCurrencyUnitHeight - unit.Height
                unit.SetLocationTop(currencyUnitTop)
                currentLeft = unit.Left
            Next

            ' now set the tops for the lines
            For i = 0 To Me.ValueSet.CurrencyUnits.Count - 1
                ' Unit lines sit one answer-label height below the bottom of their unit, the space
                ' CalculateInnerHeight reserves when unit lines are shown.
                m_lines(i).Y1 = Me.ValueSet.CurrencyUnits(i).Top + Me.ValueSet.CurrencyUnits(i).Height + m_labels("answer").Height
                m_lines(i).Y2 = Me.ValueSet.CurrencyUnits(i).Top + Me.ValueSet.CurrencyUnits(i).Height + m_labels("answer").Height
            Next

            ' now set the tops for the equals and answer labels
            For Each localLabel As XLabel In m_labels
                ' Labels are centred on the first row only, using integer halves, however many
                ' rows the units take.
                localLabel.Top = top + (m_maxCurrencyUnitHeight \ 2) - (localLabel.Height \ 2)
            Next

            ' now set Y positions of answer line
            m_lines("answer").Y1 = m_labels("answer").Top + m_labels("answer").Height
            m_lines("answer").Y2 = m_labels("answer").Top + m_labels("answer").Height
        End Sub

#End Region

#Region "Coloring"
        
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            ' Only the answer label takes the key colour; the lines and equals sign keep theirs.
            m_labels("answer").Color = keyColor
        End Sub

#End Region

#Region "Editing"

        Public Overrides Function Edit() As Boolean
            ' this is not implemented

            ShowNoEditorMessage()
            Return False
        End Function
#End Region

#Region "Options"

        Public Overrides Function AcquireStringSolution() As String
            Return Me.ValueSet.Solution
        End Function

        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            m_lines("answer").Visible = answerLineOptions.MyAnswerLineVisibility
            m_lines("answer").Color = answerLineOptions.MyAnswerLineColor
            m_lines("answer").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_lines("answer").Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        Public Sub SetUnitLineVisibility(ByVal visible As Boolean)
            For Each localLine As XLine In m_lines
                ' Only lines added under "unit" change, and the answer line keeps the visibility
                ' from SetAnswerLineOptions. m_showUnitLines is not touched, so the space below
                ' the units stays reserved.
                If localLine.Key = "unit" Then
                    localLine.Visible = visible
                End If
            Next
        End Sub
#End Region

#Region "Adjustments"
        ''' <summary>
        ''' Shifts every placed part by the same amount without running the layout again.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment) ' exercise number etc
            ' change the units
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                unit.AdjustLocationLeft(leftAdjustment)
            Next

            ' change equal sign and answer
            For Each localLabel As XLabel In m_labels
                localLabel.Left = localLabel.Left + leftAdjustment
            Next

            'change the unit lines and answer line
            For Each localLine As XLine In m_lines
                localLine.X1 = localLine.X1 + leftAdjustment
                localLine.X2 = localLine.X2 + leftAdjustment
            Next

        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment) ' exercise number etc
            ' change the units
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                unit.AdjustLocationTop(topAdjustment)
            Next

            ' change equal sign and answer
            For Each localLabel As XLabel In m_labels
                localLabel.Top = localLabel.Top + topAdjustment
            Next

            'change the unit lines and answer line
            For Each localLine As XLine In m_lines
                localLine.Y1 = localLine.Y1 + topAdjustment
                localLine.Y2 = localLine.Y2 + topAdjustment
            Next

        End Sub

        Public Overrides Function Clone() As Object
            Dim copy As CountingMoneyExercise = CType(Me.MemberwiseClone, CountingMoneyExercise)
            ' ValueSet is cloned because its units hold their own positions. Labels, lines and the
            ' exercise number are cloned for the same reason, while other fields stay shared
            ' through MemberwiseClone.
            copy.ValueSet = CType(Me.ValueSet.Clone, CountingMoneyValueSet)
            copy.m_labels = CType(Me.m_labels.Clone, XLabelCollection)
            copy.m_lines = CType(Me.m_lines.Clone, XLineCollection)
            copy.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
            Return copy
        End Function

#End Region

#Region "Draw"

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' first draw exercise number
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' now draw coins and notes
            For Each unit As CurrencyUnit In Me.ValueSet.CurrencyUnits
                unit.Draw(graphics, zoom, offsetLeft, offsetTop)
            Next

            'draw the equals sign
            m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' finally draw answer if necessary
            If drawKey Then
                m_labels("answer").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            ' and finally draw lines
            For Each localLine As XLine In m_lines
                ' Lines are drawn last and regardless of drawKey, so a visible answer line also
                ' appears on sheets drawn without the key.
                If localLine.Visible Then
                    localLine.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next

        End Sub
#End Region

#Region "XML"

        ''' <summary>
        ''' Returns Nothing rather than the writer, and the exercise adds nothing of its own to the
        ''' XML.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            ' nothing to write here
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
