' Two exercise kinds wrap a MultipleOperationsExpression and add answer lines (XLine) drawn under
' parts of it. FindOperatorsExercise builds one answer line per hidden operator when the
' expression is in find-operators format, and otherwise a single line under the solution.
' MultipleOperationsExercise always has exactly one line, created in its constructor. For layout,
' CalculateDimensions sizes the exercise; SetLocationLeft and SetLocationTop then place the
' expression first and read its component or solution coordinates back to place the lines, and the
' Adjust methods shift the expression and lines by the same delta. Edit refills the expression
' from an editor dialog and reprocesses it.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace AdvancedOps
    ''' <summary>
    ''' Exercise whose answer lines mark hidden operators, or the solution when the expression is
    ''' not in find-operators format.
    ''' </summary>
    Public Class FindOperatorsExercise
        Inherits Exercise
        ''' <summary>
        ''' Answer lines, all keyed "answerLine"; in find-operators format the position-based loops
        ''' assume they match, in order, the hidden operators in Expression.DisplayComponents.
        ''' </summary>
        Private m_lines As New XLineCollection
        ''' <summary>
        ''' Remembered from the last SetLocationLeft so SetLocationLeftForAnswerBlock can pass the
        ''' base class the same column width.
        ''' </summary>
        Private m_currentColumnWidth As Integer

        Public Property Expression As MultipleOperationsExpression

        Public Sub New(expression As MultipleOperationsExpression)
            Me.Expression = expression
        End Sub

        Public Overrides Sub CreateStructure()
            ' Clearing first keeps repeated calls, such as the one after Edit, from piling up
            ' lines.
            m_lines.Clear()
            Dim line As XLine
            If Expression.IsFindOperatorsFormat Then
                'there will be 1 answer line per lefthand operator that is hidden
                For Each displaycomponent As DisplayComponent In Expression.DisplayComponents
                    ' Only True adds a line, so visible components are skipped and the line count
                    ' equals the number of hidden operators.
                    Select Case displaycomponent.IsHiddenOperator
                        Case True
                            line = New XLine
                            m_lines.Add(line, "answerLine")
                    End Select
                Next
            Else
                'there should be 1 answer line for the answer
                line = New XLine
                m_lines.Add(line, "answerLine")
            End If
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return Expression.AcquireSolutionWidth
        End Function

        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
            For Each line As XLine In m_lines
                Select Case line.Key
                    Case "answerLine"
                        ' Every line carries the "answerLine" key, so these options reach all of
                        ' them.
                        line.Visible = answerLineOptions.MyAnswerLineVisibility
                        line.Color = answerLineOptions.MyAnswerLineColor
                        line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                        line.Width = answerLineOptions.MyAnswerLineWidth
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Lines take the plain color, not keyColor, overwriting any color set by
        ''' SetAnswerLineOptions.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
            Expression.Refresh(font, color, keyColor)

            Dim line As XLine
            For Each line In m_lines
                line.Color = color
            Next
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Expression.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Sub CalculateDimensions()
            InnerWidth = Expression.CalculateWidth
            ' OuterWidth adds the numbering area that sits to the left of the expression.
            OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
            InnerHeight = Expression.CalculateHeight
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            m_currentColumnWidth = columnWidth

            ' The expression is placed 3 pixels past the numbering area, and it must be placed
            ' before the lines because their X values are read from its components.
            Expression.SetLocationLeft(left + ExerciseNumberingAreaWidth + 3)

            If Expression.IsFindOperatorsFormat Then
                Dim i As Integer
                For Each displaycomponent As DisplayComponent In Expression.DisplayComponents
                    If displaycomponent.IsHiddenOperator Then
                        ' Each line runs from 5 pixels left of its hidden operator to 3 pixels
                        ' past its right edge; an operator at Left 100 and Width 10 gives X1 95
                        ' and X2 113.
                        m_lines(i).X1 = displaycomponent.Left - 5
                        m_lines(i).X2 = displaycomponent.Left + displaycomponent.Width + 3
                        i += 1
                    End If
                Next
            Else
                ' The single line starts at the solution's left edge and runs to the column's
                ' right edge; left 20 and columnWidth 200 give X2 220.
                Dim x As Decimal = Expression.AcquireSolutionLeft()
                m_lines("answerLine").X1 = x
                m_lines("answerLine").X2 = left + columnWidth
            End If
        End Sub

        ''' <summary>
        ''' Places the expression for the answer block at the given left with no numbering offset,
        ''' and leaves the answer lines where they are.
        ''' </summary>
        Public Sub SetLocationLeftForAnswerBlock(left As Integer)
            MyBase.SetLocationLeft(left, m_currentColumnWidth)
            Expression.SetLocationLeft(left)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)

            ' The expression is placed first because the line Y values come from its components or
            ' its solution.
            Expression.SetLocationTop(top)

            If Expression.IsFindOperatorsFormat Then
                Dim i As Integer
                For Each displaycomponent As DisplayComponent In Expression.DisplayComponents
                    If displaycomponent.IsHiddenOperator Then
                        ' Y1 equals Y2, so each line is horizontal and sits on the bottom edge of
                        ' its hidden operator.
                        m_lines(i).Y1 = displaycomponent.Top + displaycomponent.Height
                        m_lines(i).Y2 = displaycomponent.Top + displaycomponent.Height
                        i += 1
                    End If
                Next
            Else
                Dim y As Decimal = Expression.AcquireSolutionBottom()
                m_lines("answerLine").Y1 = y
                m_lines("answerLine").Y2 = y
            End If
        End Sub

        ''' <summary>
        ''' Top counterpart of SetLocationLeftForAnswerBlock; the answer lines keep their positions.
        ''' </summary>
        Public Sub SetLocationTopForAnswerBlock(top As Integer)
            MyBase.SetLocationTop(top)
            Expression.SetLocationTop(top)
        End Sub

        ''' <summary>
        ''' Shifting every part by the same delta keeps the lines aligned under the expression
        ''' without recomputing them from the components.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Expression.AdjustLocationLeft(leftAdjustment)
            For Each line As XLine In m_lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Expression.AdjustLocationTop(topAdjustment)
            For Each line As XLine In m_lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub

        Public Overrides Sub CalculateSolution()
            Expression.CalculateSolution()
        End Sub

        ''' <summary>
        ''' Places the expression at the origin for image output; the size relies on InnerWidth and
        ''' InnerHeight from an earlier CalculateDimensions, and the width gains 4 pixels of margin.
        ''' </summary>
        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            SetLocationLeftForAnswerBlock(0)
            SetLocationTopForAnswerBlock(0)

            Dim width As Integer = innerWidth + 4
            Dim height As Integer = innerHeight
            Dim sizingInfo As New CumulativeAnswerBlockSizingInfo(width, height, False, CInt(innerWidth * 0.9), False)
            Return sizingInfo

        End Function

        ''' <summary>
        ''' The answer image holds the expression drawn with the key at zoom 1, without the exercise
        ''' number or answer lines.
        ''' </summary>
        Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
            Using myStringFormat As New StringFormat
                DrawForAnswerBlock(myGraphics, 0, 0, 1, myStringFormat, True, False)
            End Using
        End Sub

        Public Sub DrawForAnswerBlock(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub

        ''' <summary>
        ''' Drawing order is number, then expression, then visible lines, so the lines appear on top
        ''' of the expression.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            For Each line As XLine In m_lines
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub

        ''' <summary>
        ''' A Nothing writer is returned unchanged with nothing written; otherwise the expression's
        ''' find-operators output is wrapped in an Exercise element.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("Exercise")

                writer = Expression.WriteXmlForFindOperators(writer)

                writer.WriteEndElement()
            End If

            Return writer

        End Function

        ''' <summary>
        ''' Prefills the editor by joining each parse component's Value in order, putting "^" before
        ''' exponent values; returns True only when the dialog ends with OK.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New FindOperatorsEditor
            With editor
                .GroupBox1.Text = MyBase.ExerciseNumber.Text
                For Each parsecomponent As ParseComponent In Expression.ParseComponents
                    Select Case parsecomponent.ParseType
                        Case AdvancedOpsComponentTypeEnumeration.Exponent
                            .TextBox1.Text &= "^"
                            .TextBox1.Text &= parsecomponent.Value
                        Case Else
                            .TextBox1.Text &= parsecomponent.Value
                    End Select
                Next
                Dim result As DialogResult = .ShowDialog
                If result = DialogResult.OK Then
                    ' Subtraction signs are reclassified before the expression takes the
                    ' components, unlike MultipleOperationsExercise.Edit.
                    Dim newparsecomponents As TCollection(Of ParseComponent) = GetModifiedParseComponents(editor.ParseComponents)
                    Expression.AddParseComponents(newparsecomponents)
                    Expression.Process()
                    Expression.SetDisplayValueExtended()
                    ' The answer lines are rebuilt to match the new hidden operators, and they get
                    ' no coordinates until SetLocationLeft and SetLocationTop run again.
                    CreateStructure()
                    Return True
                Else
                    Return False
                End If
            End With
            End Using
        End Function

        ''' <summary>
        ''' Walks the components from last to first and decides, for each SymbolSubtraction, whether
        ''' it stays an operator or becomes None. It becomes None when it is first, or when the
        ''' previous component is an exponent, an opening bracket of any kind, or an arithmetic
        ''' symbol; after ExpSymbol, RightParenthesis or any unlisted type it stays. In 4*-2 the
        ''' minus follows SymbolMultiply and so becomes None. The same component objects are changed
        ''' and returned, so the editor's collection is altered too.
        ''' </summary>
        Private Function GetModifiedParseComponents(parsecomponents As TCollection(Of ParseComponent)) As TCollection(Of ParseComponent)
            Dim parsecomponent As ParseComponent = Nothing

            Dim filteredParseComponents1 As New TCollection(Of ParseComponent)
            Dim filteredParseComponents2 As New TCollection(Of ParseComponent)

            For x As Integer = parsecomponents.Count - 1 To 0 Step -1
                parsecomponent = parsecomponents.Item(x)

                Select Case parsecomponent.ParseType
                    Case AdvancedOpsComponentTypeEnumeration.SymbolSubtraction
                        If x = 0 Then
                            parsecomponent.ParseType = AdvancedOpsComponentTypeEnumeration.None
                        Else
                            If (x - 1) > -1 Then
                                Select Case parsecomponents.Item((x - 1)).ParseType
                                    Case AdvancedOpsComponentTypeEnumeration.Exponent,
                                        AdvancedOpsComponentTypeEnumeration.LeftParenthesis,
                                        AdvancedOpsComponentTypeEnumeration.SymbolMultiply,
                                        AdvancedOpsComponentTypeEnumeration.SymbolDivision,
                                        AdvancedOpsComponentTypeEnumeration.SymbolAddition,
                                        AdvancedOpsComponentTypeEnumeration.SymbolSubtraction,
                                        AdvancedOpsComponentTypeEnumeration.LeftBracket,
                                        AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                                        'removes sign change
                                        parsecomponent.ParseType = AdvancedOpsComponentTypeEnumeration.None
                                    Case AdvancedOpsComponentTypeEnumeration.ExpSymbol
                                        'keep sign change
                                    Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
                                        'keep sign change
                                End Select
                            Else
                                'KEEP THE SIGN
                            End If
                        End If
                    Case Else
                        'MULTIPLE OPERATIONS EXPRESSIONS HAS OTHER CONTEXTS
                        'KEEP THE SIGN
                End Select
                ' Every component is kept whatever its type, but in reverse order because of the
                ' backward loop.
                filteredParseComponents1.Add(parsecomponent)
            Next

            ' A second backward pass restores the input order: A,B,C became C,B,A and comes back
            ' as A,B,C.
            Dim recount As Integer = filteredParseComponents1.Count - 1
            For x As Integer = recount To 0 Step -1
                parsecomponent = filteredParseComponents1.Item(x)
                filteredParseComponents2.Add(parsecomponent)
            Next

            Return filteredParseComponents2
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares references, so the expression, lines and number label are
            ' replaced with their own clones and editing the copy leaves the original untouched.
            Dim clonedExercise As FindOperatorsExercise = DirectCast(MyBase.MemberwiseClone, FindOperatorsExercise)
            clonedExercise.Expression = DirectCast(Expression.Clone, MultipleOperationsExpression)
            clonedExercise.m_lines = DirectCast(Me.m_lines.Clone, XLineCollection)
            clonedExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
            Return clonedExercise
        End Function
    End Class

    ''' <summary>
    ''' Exercise with a single answer line placed under the expression's solution.
    ''' </summary>
    Public Class MultipleOperationsExercise
        Inherits Exercise

        Private _lines As New XLineCollection
        Public Property Expression As MultipleOperationsExpression

        Public Sub New(expression As MultipleOperationsExpression)
            Me.Expression = expression

            'set the answer line
            _lines.Clear()
            Dim line As New XLine()
            ' The one line is made here rather than in CreateStructure, so the line and its
            ' options survive later CreateStructure calls.
            _lines.Add(line, "answerLine")
        End Sub

        ''' <summary>
        ''' Left empty so calls from the base workflow do not rebuild or clear the line made in the
        ''' constructor.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            'this is done in the constructor
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return Expression.AcquireSolutionWidth
        End Function

        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
            For Each line As XLine In _lines
                Select Case line.Key
                    Case "answerLine"
                        line.Visible = answerLineOptions.MyAnswerLineVisibility
                        line.Color = answerLineOptions.MyAnswerLineColor
                        line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                        line.Width = answerLineOptions.MyAnswerLineWidth
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The line takes the plain color, overwriting the color set by SetAnswerLineOptions.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
            Expression.Refresh(font, color, keyColor)

            Dim line As XLine
            For Each line In _lines
                line.Color = color
            Next
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Expression.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Sub CalculateDimensions()
            InnerWidth = Expression.CalculateWidth
            OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
            InnerHeight = Expression.CalculateHeight
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            ' The expression is placed before the line because the line's start is read from the
            ' solution's left edge.
            Expression.SetLocationLeft(left + ExerciseNumberingAreaWidth + 3)

            ' The line spans from the solution's left edge to the column's right edge, left plus
            ' columnWidth.
            Dim x As Decimal = Expression.AcquireSolutionLeft()
            _lines("answerLine").X1 = x
            _lines("answerLine").X2 = left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            Expression.SetLocationTop(top)
            ' The line is horizontal at the bottom of the solution.
            Dim y As Decimal = Expression.AcquireSolutionBottom()
            _lines("answerLine").Y1 = y
            _lines("answerLine").Y2 = y
        End Sub

        ''' <summary>
        ''' The line moves with the expression so it stays under the solution.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Expression.AdjustLocationLeft(leftAdjustment)
            For Each line As XLine In _lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Expression.AdjustLocationTop(topAdjustment)
            For Each line As XLine In _lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub

        Public Overrides Sub CalculateSolution()
            Expression.CalculateSolution()
        End Sub

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            For Each line As XLine In _lines
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub

        ''' <summary>
        ''' A Nothing writer is returned unchanged; otherwise the expression's multiple-operations
        ''' output is wrapped in an Exercise element.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("Exercise")

                writer = Expression.WriteXmlForMultipleOperations(writer)

                writer.WriteEndElement()
            End If

            Return writer

        End Function

        ''' <summary>
        ''' Of the two exercise classes, only this one returns the expression's Solution text here.
        ''' </summary>
        Public Overrides Function AcquireStringSolution() As String
            Return Expression.Solution
        End Function

        ''' <summary>
        ''' Prefills the editor the same way as FindOperatorsExercise.Edit and returns True only on
        ''' OK.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New MultipleOperationsEditor
            With editor
                .GroupBox1.Text = MyBase.ExerciseNumber.Text
                For Each parsecomponent As ParseComponent In Expression.ParseComponents
                    Select Case parsecomponent.ParseType
                        Case AdvancedOpsComponentTypeEnumeration.Exponent
                            .TextBox1.Text &= "^"
                            .TextBox1.Text &= parsecomponent.Value
                        Case Else
                            .TextBox1.Text &= parsecomponent.Value
                    End Select
                Next
                Dim result As DialogResult = .ShowDialog
                If result = DialogResult.OK Then
                    ' Components go to the expression unfiltered, with no subtraction-sign
                    ' reclassification, and the display value is set with SetDisplayValue rather
                    ' than the extended form.
                    Expression.AddParseComponents(editor.ParseComponents)
                    Expression.Process()
                    Expression.SetDisplayValue()
                    Return True
                Else
                    Return False
                End If
            End With
            End Using
        End Function

        Public Overrides Function Clone() As Object
            ' The expression, line collection and number label are cloned separately so the copy
            ' shares none of them with the original.
            Dim clonedExercise As MultipleOperationsExercise = DirectCast(MyBase.MemberwiseClone, MultipleOperationsExercise)
            clonedExercise.Expression = DirectCast(Expression.Clone, MultipleOperationsExpression)
            clonedExercise._lines = DirectCast(Me._lines.Clone, XLineCollection)
            clonedExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)
            Return clonedExercise
        End Function
    End Class

End Namespace
